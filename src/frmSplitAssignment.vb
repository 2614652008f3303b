''' <summary>
''' Shows two unit assignments, a green one and a blue one, that the caller supplies through
''' GreenAssignment and BlueAssignment before showing the form. Each Change button runs
''' DoUnitAssignForExistingFeature on its own assignment. OK and Cancel set bCancelled and hide the
''' form, and the caller then reads Cancelled.
''' </summary>
Friend Class frmSplitAssignment
	Inherits System.Windows.Forms.Form
	Public Sub New()
	    MyBase.New()
	    InitializeComponent()
	End Sub
	
	''' <summary>
	''' Defaults to False, so closing the form without either button reports not cancelled unless
	''' the caller set Cancelled beforehand.
	''' </summary>
	Private bCancelled As Boolean
    Private mGreenAssignment As clsUnitAssignmentDH
    Private mBlueAssignment As clsUnitAssignmentDH

    Friend Property GreenAssignment() As clsUnitAssignmentDH
        Get
            GreenAssignment = mGreenAssignment
        End Get
        Set(ByVal value As clsUnitAssignmentDH)
            mGreenAssignment = value
        End Set
    End Property
	
	Friend Property BlueAssignment() As clsUnitAssignmentDH
	    Get
	        BlueAssignment = mBlueAssignment
	        
	    End Get
	    Set(ByVal value As clsUnitAssignmentDH)
	        mBlueAssignment = value
	        
	    End Set
	End Property

   Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        bCancelled = True
        Me.Hide()
    End Sub
    Private Sub cmdChangeBlue_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChangeBlue.Click
        ' Requires BlueAssignment to have been set before the form is shown; if it is Nothing,
        ' this call throws.
        mBlueAssignment.DoUnitAssignForExistingFeature()
    End Sub
    Private Sub cmdChangeGreen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChangeGreen.Click
        ' Requires GreenAssignment to have been set first, as for the blue button.
        mGreenAssignment.DoUnitAssignForExistingFeature()
    End Sub
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        bCancelled = False
        ' Hiding keeps the form and both assignments alive, so the caller can read Cancelled and
        ' the assignments after the form is dismissed.
        Me.Hide()
    End Sub

    Friend Property Cancelled() As Boolean
        Get
            Cancelled = bCancelled
        End Get
        Set(ByVal Value As Boolean)
            bCancelled = Value
        End Set
    End Property
End Class
