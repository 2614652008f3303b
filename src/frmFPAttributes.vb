' Runs a dialog that collects attributes for a fire point, showing only the input boxes that its
' chosen subtype needs. Choosing a subtype in cmbSubType reads that subtype's rows from the
' FIMT_PointInput table, which decide the Got* flags and the point label. SetupInputFields then
' turns these flags into label Enabled states. ShowControls copies those states onto the wrappers
' in m_CtlCol and stacks the visible ones. OK and Cancel only set Cancelled and hide the form, so
' the caller can still read the properties and Got* flags afterwards. Option Compare Text makes
' every string "=" and Select Case below ignore case.
Option Compare Text
#Region "Imports"
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF
Imports stdole
#End Region

Public Class frmFPAttributes

#Region "Class Level Declarations"
    ''' <summary>
    ''' Flags for which inputs the current subtype uses, set only by SetupInputFields and exposed
    ''' through the GotPoint* properties; mbTime is always set together with mbDate.
    ''' </summary>
    Private mbTime As Boolean
    Private mbDate As Boolean
    Private mbName As Boolean
    Private mbAngle As Boolean
    Private mbSpeed As Boolean
    Private mUnitA As clsUnitAssignmentDH 'use to manage unit assignment to fire line
    Private mFireMetadata As clsFIMTMetadataNET 'use to manage metadata for feature
    ''' <summary>
    ''' False after Load and OK; True after Cancel or after the user closes the still-visible form.
    ''' </summary>
    Public Cancelled As Boolean
    ''' <summary>
    ''' Chosen by the caller; cmdAssignTo_Click passes it to the unit assignment object and uses it
    ''' to choose the new-feature or existing-feature path.
    ''' </summary>
    Public mCreateNewFeature As Boolean
    ''' <summary>
    ''' Holds the five label/input wrappers under keys "1" to "5", added in that order.
    ''' FindEnabledControls looks them up by integer position, so each wrapper's position must equal
    ''' the number in its label's name.
    ''' </summary>
    Private m_CtlCol As Collection
    ''' <summary>
    ''' Passed unchanged to every wrapper as its LblXOffset.
    ''' </summary>
    Private Const cLblXOffset As Integer = -80
    Private mpApp As IApplication
    Public mMXApp As ESRI.ArcGIS.ArcMapUI.IMxApplication

#End Region

#Region "Property Set Procedures"

    ''' <summary>
    ''' Stored for ShowInputBoxes, which hands it to QueryFPInputTable.
    ''' </summary>
    Public WriteOnly Property App() As ESRI.ArcGIS.Framework.IApplication
        Set(ByVal Value As ESRI.ArcGIS.Framework.IApplication)
            Try
                mpApp = Value
            Catch ex As Exception
                LogError(ex.ToString())
            End Try
        End Set
    End Property
#End Region

#Region "Property Get and Let Procedures"

    Public Property FireMetadata() As clsFIMTMetadataNET
        Get
            Try
                FireMetadata = mFireMetadata
            Catch ex As Exception
                LogError(ex.ToString())
                FireMetadata = Nothing
            End Try
        End Get
        Set(ByVal Value As clsFIMTMetadataNET)
            Try
                mFireMetadata = Value
            Catch ex As Exception
                LogError(ex.ToString())
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Holds the title that SetupInputFields builds from LabelText, or whatever the user typed over
    ''' it; on error the getter returns "".
    ''' </summary>
    Public Property Label() As String
        Get
            Try
                Label = TextBox0_PointLabel.Text
            Catch ex As Exception
                Label = ""
                LogError(ex.ToString())
            End Try
        End Get
        Set(ByVal Value As String)
            Try
                TextBox0_PointLabel.Text = Value
            Catch ex As Exception
                LogError(ex.ToString())
            End Try
        End Set
    End Property

    Public Property PointName() As String
        Get
            PointName = TextBox1_PointName.Text
        End Get
        Set(ByVal Value As String)
            TextBox1_PointName.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Numeric text is converted with CShort, which rounds (e.g. "45.6" gives 46). Empty text gives
    ''' 0, and other non-numeric text also returns the default 0 because the getter assigns nothing.
    ''' </summary>
    Public Property PointAngle() As Short
        Get
            If IsNumeric(TextBox2_PointAngle.Text) Then
                PointAngle = CShort(TextBox2_PointAngle.Text)
            ElseIf TextBox2_PointAngle.Text = "" Then
                PointAngle = CShort("0")
            End If
        End Get
        Set(ByVal Value As Short)
            TextBox2_PointAngle.Text = CStr(Value)
        End Set
    End Property

    Public Property PointDate() As Date
        Get
            PointDate = dtDate.Value
        End Get
        Set(ByVal Value As Date)
            dtDate.Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Exchanges the time as a 24-hour "HHmm" string (e.g. 14:05 is "1405"). The setter needs at
    ''' least four digits, hours first, and fixes the calendar day, which the getter never reads
    ''' back.
    ''' </summary>
    Public Property PointTime() As String
        Get
            PointTime = dtTime.Value.ToString("HHmm")
        End Get
        Set(ByVal Value As String)
            Dim dte As Date
            dte = New Date(2099, 1, 1, CInt(Value.Substring(0, 2)), CInt(Value.Substring(2, 2)), 0)
            dtTime.Value = dte
        End Set
    End Property

    ''' <summary>
    ''' Any text that IsNumeric rejects, including empty, is returned as "0". Numeric text is
    ''' returned as typed, not normalised.
    ''' </summary>
    Public Property PointSpeed() As String
        Get
            If IsNumeric(TextBox3_PointSpeed.Text) Then
                PointSpeed = TextBox3_PointSpeed.Text
            Else
                PointSpeed = "0"
            End If
        End Get
        Set(ByVal Value As String)
            TextBox3_PointSpeed.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' The Got* properties reflect the most recent subtype chosen, so they are only meaningful
    ''' after ShowInputBoxes has run.
    ''' </summary>
    Public ReadOnly Property GotPointName() As Boolean
        Get
            GotPointName = mbName
        End Get
    End Property

    Public ReadOnly Property GotPointDate() As Boolean
        Get
            GotPointDate = mbDate
        End Get
    End Property

    Public ReadOnly Property GotPointTime() As Boolean
        Get
            GotPointTime = mbTime
        End Get
    End Property

    Public ReadOnly Property GotPointAngle() As Boolean
        Get
            GotPointAngle = mbAngle
        End Get
    End Property

    Public ReadOnly Property GotPointSpeed() As Boolean
        Get
            GotPointSpeed = mbSpeed
        End Get
    End Property

    ''' <summary>
    ''' Reads and writes the combo's selection as a coded value through the shared domain helpers.
    ''' </summary>
    Public Property FirepointType() As Integer
        Get
            Return GetCodedValue(Me.cmbSubType)
        End Get
        Set(ByVal value As Integer)
            Call SetCodedValue(value, Me.cmbSubType)
        End Set
    End Property

    ''' <summary>
    ''' Fills cmbSubType from the coded value domain; FirepointType can only map codes that this
    ''' list contains.
    ''' </summary>
    Public WriteOnly Property FirepointTypes() As ICodedValueDomain
        Set(ByVal value As ICodedValueDomain)
            Call LoadComboWithCVDomain(Me.cmbSubType, value)
        End Set
    End Property

    Public Property UnitA() As clsUnitAssignmentDH
        Get
            UnitA = mUnitA
        End Get
        Set(ByVal Value As clsUnitAssignmentDH)
            mUnitA = Value
        End Set
    End Property
#End Region

#Region "Form Control Event Procedures"
    ''' <summary>
    ''' Hides instead of closing so the caller can still read the entered values.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Cancelled = False
            Me.Hide()
        Catch ex As Exception
            LogError(ex.ToString())
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            Cancelled = True
            Me.Hide()
        Catch ex As Exception
            LogError(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the workspace on each click. If UnitA was never assigned, the resulting exception
    ''' is only logged.
    ''' </summary>
    Private Sub cmdAssignTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAssignTo.Click
        Try
            mUnitA.Workspace = GetFIMTWorkspace()
            mUnitA.m_bNewFeature = mCreateNewFeature

            If mCreateNewFeature Then
                mUnitA.DoUnitAssignForNewFeature()
            Else
                mUnitA.DoUnitAssignForExistingFeature()
            End If
        Catch ex As Exception
            LogError(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Relies on FireMetadata having been assigned; otherwise the error is only logged.
    ''' </summary>
    Private Sub cmdMetaData_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMetaData.Click
        Try
            mFireMetadata.GetUserMetadata()
        Catch ex As Exception
            LogError(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the input layout for subtype code lType. Type flags accumulate across all matching
    ''' rows. sTitle is overwritten by every row, so the last row's LabelText decides the title, and
    ''' a last row with empty LabelText blanks it.
    ''' </summary>
    Private Sub ShowInputBoxes(ByVal lType As Integer)
        Try
            Dim lCount As Integer
            Dim i As Short
            Dim fld As IField
            Dim flds As IFields
            Dim pRow As IRow
            Dim sType As String
            Dim sLblText As String
            Dim sTitle As String

            'training strings for enabling input dialogs
            sType = ""
            sLblText = ""
            sTitle = ""

            Dim bGotRecord As Boolean = False
            Dim sName As String
            Dim bGotPointName As Boolean
            Dim bGotAngle As Boolean
            Dim bGotDate As Boolean
            Dim bGotSpeed As Boolean

            'Manage the query of point input table based on point type selected in combo
            Using releaser As ComReleaser = New ComReleaser
                Dim pCursor As ICursor = Nothing
                pCursor = QueryFPInputTable(mpApp, lType)
                releaser.ManageLifetime(pCursor)

                'cycle through the rows and start acquiring input from user
                pRow = pCursor.NextRow
                lCount = 0

                bGotPointName = False
                bGotDate = False
                bGotAngle = False
                bGotSpeed = False

                If pRow Is Nothing = False Then
                    Do While pRow Is Nothing = False
                        ' Only the first row is registered with the releaser; each row is also
                        ' released explicitly at the end of its pass.
                        If bGotRecord = False Then
                            bGotRecord = True
                            releaser.ManageLifetime(pRow)
                        End If

                        flds = pRow.Fields
                        'OK, we have a row now, get the fields in the row field values
                        For i = 0 To flds.FieldCount - 1
                            fld = flds.Field(i)
                            ' Field names match case-insensitively under Option Compare Text;
                            ' fields other than these three are ignored.
                            Select Case fld.Name
                                Case "Type"
                                    sType = pRow.Value(i)
                                Case "Label"
                                    sName = pRow.Value(i)
                                Case "LabelText"
                                    If IsDBNull(pRow.Value(i)) Then
                                        sLblText = ""
                                    Else
                                        sLblText = pRow.Value(i)
                                    End If
                            End Select
                        Next i

                        'Now that the row has been evaluated, set the training strings
                        Select Case UCase(sType)
                            Case "NAME"
                                bGotPointName = True
                            Case "ANGLE"
                                bGotAngle = True
                            ' A DATE row enables both the date and time pickers (see
                            ' SetupInputFields).
                            Case "DATE"
                                bGotDate = True
                            Case "SPEED"
                                bGotSpeed = True
                        End Select

                        If IsDBNull(sLblText) Or sLblText = "" Then
                            sTitle = ""
                        Else
                            'Handle value for calculated Date/Time
                            If sLblText = "datetime" Then
                                sTitle = Now.ToString("yyyyMMdd") + ", " + Now.ToString("HHmm")
                            Else
                                sTitle = sLblText
                            End If
                        End If

                        ' Cleared so that a row lacking a Type or LabelText field does not inherit
                        ' the previous row's values.
                        sType = ""
                        sLblText = ""

                        lCount = lCount + 1

                        'release the record
                        ESRI.ArcGIS.ADF.ComReleaser.ReleaseCOMObject(pRow)

                        'move to the next row
                        pRow = pCursor.NextRow

                    Loop
                End If
            End Using

            'set the input dialog fields
            SetupInputFields(bGotPointName, bGotAngle, bGotDate, bGotSpeed, sTitle)
        Catch ex As Exception
            LogError(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Filters on the subtype code, e.g. code 3 gives "SubType=3", and returns only the Type, Label
    ''' and LabelText columns. On failure it returns Nothing; ShowInputBoxes then logs the resulting
    ''' error and leaves the layout unchanged.
    ''' </summary>
    Private Function QueryFPInputTable(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef lFirePointType As Integer) As ICursor
        Try
            Dim pIncidentInfo As IIncidentInfo
            Dim sqlString As String
            'Output fields to qualify the query
            Dim sOutFields As String

            pIncidentInfo = GetIncidentInfo()

            sqlString = "SubType=" & lFirePointType
            'Qualify the query
            sOutFields = "Type,Label,LabelText"
            Return QueryTable(pIncidentInfo.IncidentWorkspace, "FIMT_PointInput", sqlString, sOutFields)
        Catch ex As Exception
            LogError(ex.ToString())
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Clears all five flags first, so inputs from an earlier subtype do not carry over. The label
    ''' controls' Enabled state is how the result reaches FindEnabledControls.
    ''' </summary>
    Private Sub SetupInputFields(ByRef bGotPointName As Boolean, ByRef bGotAngle As Boolean, ByRef bGotDate As Boolean, ByRef bGotSpeed As Boolean, ByRef sLabelText As String)
        Try
            'default all controls to false
            mbTime = False
            mbDate = False
            mbName = False
            mbAngle = False
            mbSpeed = False

            'set point label
            TextBox0_PointLabel.Text = sLabelText

            'enable appropriate fields
            If bGotPointName Then
                mbName = True
            End If
            If bGotSpeed Then
                mbSpeed = True
            End If
            'Set defaults only for Angle here
            If bGotAngle Then
                mbAngle = True
                'Set Angle default value based on FP type
                '-- Spotfire = 45, otherwise = 0
                If cmbSubType.SelectedIndex > -1 Then
                    Dim item As clsCVDItem = cmbSubType.SelectedItem
                    If item.ToString() = "Spot Fire" Then
                        TextBox2_PointAngle.Text = "45"
                    Else
                        TextBox2_PointAngle.Text = "0"
                    End If
                Else
                    TextBox2_PointAngle.Text = "0"
                End If
            End If
            ' Date and time are always offered together.
            If bGotDate Then
                mbDate = True
                mbTime = True
            End If


            'Enable the label boxes tied to enabled input boxes
            Label_1_PointName.Enabled = mbName
            Label_2_PointAngle.Enabled = mbAngle
            Label_3_PointSpeed.Enabled = mbSpeed
            Label_4_PointDate.Enabled = mbDate
            Label_5_PointTime.Enabled = mbTime

            ShowControls()
        Catch ex As Exception
            LogError(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Searches only the form's top-level controls for the group box named "GroupBox2".
    ''' FindEnabledControls must run first so that ShowEnabledControlsList stacks current states.
    ''' </summary>
    Private Sub ShowControls()
        'cycle through the controls looking for group boxes
        Try
            For Each ctl As Control In Me.Controls
                If TypeOf ctl Is GroupBox Then
                    Dim grp As GroupBox = CType(ctl, GroupBox)
                    'Find the PointAttributes GroupBox
                    If grp.Name = "GroupBox2" Then
                        FindEnabledControls(grp)
                        ShowEnabledControlsList(grp)
                    End If
                End If
            Next ctl
        Catch ex As Exception
            LogError(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Stacks enabled wrappers in m_CtlCol order, starting at (85, 20) and 30 pixels apart, and
    ''' hides the rest. For example, with name, date and time enabled, they sit at Y 20, 50 and 80.
    ''' ctlLoc.Y ends at 110, the group becomes 120 high, and both buttons move to 10 pixels below
    ''' its bottom.
    ''' </summary>
    Private Sub ShowEnabledControlsList(ByRef pGrp As GroupBox)
        Dim lGrpControlHeight As Integer
        Try


            Dim ctlLoc As Drawing.Point
            Dim labTB As clsLabeledTextBox
            Dim labDT As clsLabeledDateTime

            ctlLoc = New Drawing.Point
            ctlLoc.Y = 20
            ctlLoc.X = 85
            'group box settings
            'Start Below
            For Each ctl As Object In m_CtlCol
                If TypeOf ctl Is clsLabeledTextBox Then
                    labTB = CType(ctl, clsLabeledTextBox)
                    If labTB.Enabled Then
                        labTB.Location = ctlLoc
                        ctlLoc.Y = ctlLoc.Y + 30
                        labTB.Show()
                    Else
                        labTB.Hide()
                    End If
                End If
                If TypeOf ctl Is clsLabeledDateTime Then
                    labDT = CType(ctl, clsLabeledDateTime)
                    If labDT.Enabled Then
                        labDT.Location = ctlLoc
                        ctlLoc.Y = ctlLoc.Y + 30
                        labDT.Show()
                    Else
                        labDT.Hide()
                    End If
                End If
            Next

            'Sets the Height of the group box to have all Labels and TextBoxes show up
            pGrp.Height = ctlLoc.Y + 10
            lGrpControlHeight = pGrp.Height + pGrp.Location.Y

            'set the position of the metadata button
            ctlLoc = cmdMetaData.Location
            ctlLoc.Y = lGrpControlHeight + 10
            cmdMetaData.Location = ctlLoc
            'set the position of the assign to button
            ctlLoc = cmdAssignTo.Location
            ctlLoc.Y = lGrpControlHeight + 10
            cmdAssignTo.Location = ctlLoc
        Catch ex As Exception
            LogError(ex.ToString())
        End Try
    End Sub


    ''' <summary>
    ''' Links each label to its wrapper through the number between the first two underscores of its
    ''' name. For example, "Label_2_PointAngle" gives 2, which is Item(2) by position. A label whose
    ''' name has no underscore throws here, and the catch then ends the loop, leaving later wrappers
    ''' unchanged.
    ''' </summary>
    Private Sub FindEnabledControls(ByVal pGrp As GroupBox)
        Try
            Dim lCtlIndex As Integer
            Dim ArrLbl
            Dim labTB As clsLabeledTextBox
            Dim labDT As clsLabeledDateTime
            For Each ctl As Object In pGrp.Controls
                If TypeOf ctl Is Label Then
                    Dim Lbl As Label
                    Lbl = CType(ctl, Label)
                    ArrLbl = Split(Lbl.Name, "_")
                    lCtlIndex = ArrLbl(1)
                    Dim obj As Object
                    obj = m_CtlCol.Item(lCtlIndex)
                    If TypeOf obj Is clsLabeledTextBox Then
                        labTB = CType(obj, clsLabeledTextBox)
                        labTB.Enabled = Lbl.Enabled
                    End If
                    If TypeOf obj Is clsLabeledDateTime Then
                        labDT = CType(obj, clsLabeledDateTime)
                        labDT.Enabled = Lbl.Enabled
                    End If
                End If
            Next
        Catch ex As Exception
            LogError(ex.ToString())
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Index -1 occurs when the combo is cleared; the selected item's coded value is the SubType
    ''' used in the query.
    ''' </summary>
    Private Sub cmbSubType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbSubType.SelectedIndexChanged
        If Me.cmbSubType.SelectedIndex = -1 Then Exit Sub
        Dim item As clsCVDItem = cmbSubType.SelectedItem
        If Not item Is Nothing Then
            ShowInputBoxes(item.CodedValue)
        End If
    End Sub

    Private Sub frmFPAttributes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Cancelled = False
    End Sub

    ''' <summary>
    ''' Mode 0 marks the dialog as cancelled; the Cancel argument is not used.
    ''' </summary>
    Private Sub FormQueryUnload(ByRef Cancel As Short, ByRef UnloadMode As Short)
        If UnloadMode = 0 Then
            Cancelled = True
        End If
    End Sub

    ''' <summary>
    ''' Only a user close while the form is visible counts as a cancel. Closing after OK or Cancel
    ''' has hidden the form keeps the earlier result.
    ''' </summary>
    Private Sub frmFPAttributes_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing AndAlso Me.Visible Then
            FormQueryUnload(0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Pairs each label with its input in a wrapper, seeded at the designer location. It then lays
    ''' the group out once using the labels' designer Enabled states, before any subtype is chosen.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the designer.
        Try
            InitializeComponent()
            m_CtlCol = New Collection
            Dim labTb As clsLabeledTextBox
            Dim labDT As clsLabeledDateTime

            labTb = New clsLabeledTextBox
            labTb.ID = 1
            labTb.Label = Label_1_PointName
            labTb.TextBox = TextBox1_PointName
            labTb.LblXOffset = cLblXOffset
            labTb.Location = TextBox1_PointName.Location
            ' Key and insertion position are both 1. The same holds for wrappers 2 to 5, as
            ' FindEnabledControls requires.
            m_CtlCol.Add(labTb, CStr(1))
            labTb = New clsLabeledTextBox
            labTb.ID = 2
            labTb.Label = Label_2_PointAngle
            labTb.TextBox = TextBox2_PointAngle
            labTb.LblXOffset = cLblXOffset
            labTb.Location = TextBox2_PointAngle.Location
            m_CtlCol.Add(labTb, CStr(2))
            labTb = New clsLabeledTextBox
            labTb.ID = 3
            labTb.Label = Label_3_PointSpeed
            labTb.TextBox = TextBox3_PointSpeed
            labTb.LblXOffset = cLblXOffset
            labTb.Location = TextBox3_PointSpeed.Location
            m_CtlCol.Add(labTb, CStr(3))


            labDT = New clsLabeledDateTime
            labDT.ID = 4
            labDT.Label = Label_4_PointDate
            labDT.DateTimePicker = dtDate
            labDT.LblXOffset = cLblXOffset
            labDT.Location = dtDate.Location
            m_CtlCol.Add(labDT, CStr(4))
            labDT = New clsLabeledDateTime
            labDT.ID = 5
            labDT.Label = Label_5_PointTime
            labDT.DateTimePicker = dtTime
            labDT.LblXOffset = cLblXOffset
            labDT.Location = dtTime.Location
            m_CtlCol.Add(labDT, CStr(5))

            ShowControls()
        Catch ex As Exception
            LogError(ex.ToString())
        End Try

    End Sub

End Class
