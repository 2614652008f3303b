' Runs a dialog for choosing which fireline attributes to change (type, label, width and width
' units) and the new values for them. Each check box sets a public bChange flag and enables its
' matching input. The caller loads the type and unit combos from coded value domains through the
' write-only domain properties, may preset values, and shows the form. After the form hides, the
' caller reads Cancelled and the value properties. The form hides rather than closes, so its
' controls can still be read afterwards.
Option Compare Text
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Geodatabase
Friend Class frmChangeFirelines
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Set True on Load and by Cancel; only an accepted OK clears it.
	''' </summary>
	Private mCancelled As Boolean

	''' <summary>
	''' Holds what the modCom_CVDSupport calls return; the getters read the combos, not these
	''' fields.
	''' </summary>
	Private m_nFirelineType As Integer
	Private m_nUnitOfMeasure As Integer

	''' <summary>
	''' All four start True on Load, then follow their check box.
	''' </summary>
	Public bChangeType As Boolean
	Public bChangeLabel As Boolean
	Public bChangeWidth As Boolean
    Public bChangeUnits As Boolean
    Public mMxApp As ESRI.ArcGIS.ArcMapUI.IMxApplication
    ''' <summary>
    ''' Until Load has run, this returns the field default of False.
    ''' </summary>
    Public ReadOnly Property Cancelled() As Boolean
        Get
            On Error Resume Next
            Cancelled = mCancelled

        End Get
    End Property

	
	Public Property FirelineType() As Integer
		Get
            ' Reads the combo's current selection each time, so it reflects any user change made
            ' after a value was preset.
            FirelineType = modCom_CVDSupport.GetCodedValue(cmbType)

		End Get
		Set(ByVal Value As Integer)
            m_nFirelineType = modCom_CVDSupport.SetCodedValue(Value, cmbType)

		End Set
	End Property
    ''' <summary>
    ''' Fills cmbType from the domain; set this before FirelineType so there are entries to select.
    ''' </summary>
    Public WriteOnly Property FirelineTypes() As ICodedValueDomain
        Set(ByVal Value As ICodedValueDomain)
            m_nFirelineType = modCom_CVDSupport.LoadComboWithCVDomain(cmbType, Value)

        End Set
    End Property
    Public Property UnitOfMeasure() As Integer
        Get
            UnitOfMeasure = modCom_CVDSupport.GetCodedValue(cmbWidthUnits)
        End Get
        Set(ByVal value As Integer)
            m_nUnitOfMeasure = modCom_CVDSupport.SetCodedValue(value, cmbWidthUnits)
        End Set
    End Property
    ''' <summary>
    ''' Fills cmbWidthUnits from the domain; set this before UnitOfMeasure.
    ''' </summary>
    Public WriteOnly Property UnitsOfMeasure() As ICodedValueDomain
        Set(ByVal Value As ICodedValueDomain)
            m_nUnitOfMeasure = modCom_CVDSupport.LoadComboWithCVDomain(cmbWidthUnits, Value)
        End Set
    End Property
    Public Property Feature_Width() As String
        Get
            On Error Resume Next
            ' Width is trimmed on read but the label is not.
            Return Trim(txtWidth.Text)
        End Get
        Set(ByVal Value As String)
            On Error Resume Next
            txtWidth.Text = Value
        End Set
    End Property

    Public Property Feature_Label() As String
        Get
            On Error Resume Next
            Return txtLabel.Text
        End Get
        Set(ByVal Value As String)
            On Error Resume Next
            txtLabel.Text = Value
        End Set
    End Property

    Private Sub chkUnits_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkUnits.CheckStateChanged
        Try
            bChangeUnits = (chkUnits.CheckState = System.Windows.Forms.CheckState.Checked)
            Call EnableControls()
        Catch ex As Exception
            LogError(ex.ToString)
            Return
        End Try
    End Sub

    Private Sub chkWidth_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkWidth.CheckStateChanged
        Try
            bChangeWidth = (chkWidth.CheckState = System.Windows.Forms.CheckState.Checked)
            Call EnableControls()
        Catch ex As Exception
            LogError(ex.ToString)
            Return
        End Try
    End Sub
    Private Sub chkLabel_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkLabel.CheckStateChanged
        Try
            bChangeLabel = (chkLabel.CheckState = System.Windows.Forms.CheckState.Checked)
            Call EnableControls()
        Catch ex As Exception
            LogError(ex.ToString)
            Return
        End Try
    End Sub
    Private Sub chkType_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkType.CheckStateChanged
        Try
            bChangeType = (chkType.CheckState = System.Windows.Forms.CheckState.Checked)
            Call EnableControls()
        Catch ex As Exception
            LogError(ex.ToString)
            Return
        End Try
    End Sub
    ''' <summary>
    ''' Syncs each input's Enabled state with its flag. OK stays enabled while any flag is True. For
    ''' example, clearing all four check boxes disables OK, and ticking one enables it again.
    ''' </summary>
    Private Sub EnableControls()
        Try
            cmbType.Enabled = bChangeType
            txtLabel.Enabled = bChangeLabel
            txtWidth.Enabled = bChangeWidth
            cmbWidthUnits.Enabled = bChangeUnits
            cmdOK.Enabled = bChangeType Or bChangeLabel Or bChangeWidth Or bChangeUnits
        Catch ex As Exception
            LogError(ex.ToString)
            Return
        End Try
    End Sub
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Try
            ' Hides instead of closing, so the caller can still query the form.
            mCancelled = True
            Hide()
        Catch ex As Exception
            LogError(ex.ToString)
            Return
        End Try
    End Sub
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Try
            ' Checks the untrimmed text. "12.5" or an empty box is accepted. "abc" shows the
            ' message, and the form stays open with Cancelled unchanged.
            If IsNumeric(txtWidth.Text) Or txtWidth.Text = "" Then
                mCancelled = False
                Me.Hide()
                Return
            Else
                MsgBox("The value entered in the 'Width' field is not a " & vbCrLf & "numeric value." & vbCrLf & "This field will only accept numeric values.", MsgBoxStyle.Exclamation, "Fireline Line Width")
            End If

        Catch ex As Exception
            LogError(ex.ToString)
            Return
        End Try
    End Sub
    Private Sub frmChangeFireline_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            ' Assume cancellation until OK succeeds, so closing the form by any other route reads
            ' as cancelled.
            mCancelled = True
            m_nFirelineType = 0
            m_nUnitOfMeasure = 0
            bChangeType = True
            bChangeLabel = True
            bChangeWidth = True
            bChangeUnits = True
        Catch ex As Exception
            LogError(ex.ToString)
            Return
        End Try
    End Sub
End Class
