' Collects replacement values for several point fields at once, with each input gated by a
' checkbox whose state is mirrored into a public bChange flag. Results are read after the form
' hides, through the public properties, the bChange flags and Cancelled. Load marks the form
' cancelled, turns every flag on and enables all inputs. Each checkbox handler then updates its
' flag and reruns EnableControls. OK validates the flagged angle and speed values and clears the
' cancelled state, while Cancel leaves it set; both only hide the form, so its values stay
' readable.
Option Compare Text
Imports ESRI.ArcGIS.Geodatabase

'=================================================================================================================================================
' Change Point Information for multiple points at a time
' This form lets users enter new or changed point information for multiple FirePoint features
' and apply these changes to the features. 
' Since CheckState of the checkboxes can change when this form is initially loaded,
' we can't enable or disable the rest of the controls in the form_load event, or the CheckChanged()
' events. Therefore, the "CheckStateChanged()" event was used to enable and disable the controls.
'==================================================================================================================================================
Imports ESRI.ArcGIS

Public Class frmChangePoints

  '========= Primary Properties ===========================================================
  Public ReadOnly Property Cancelled() As Boolean
    Get
      On Error Resume Next
      ' Once loaded, this reads True unless OK passed validation, since Load and Cancel set
      ' mCancelled and only OK clears it.
      Cancelled = mCancelled
    End Get
  End Property
  Public Property FirepointType() As Integer
    Get
      FirepointType = GetCodedValue(Me.cmbSubType)
    End Get
    Set(ByVal Value As Integer)
      m_nPointType = SetCodedValue(Value, Me.cmbSubType)
    End Set
  End Property
  Public WriteOnly Property FirepointTypes() As  _
   ICodedValueDomain
    Set(ByVal Value As ICodedValueDomain)
      ' Fills cmbSubType with the domain's coded values, which FirepointType then reads and
      ' selects from, and keeps the returned integer in m_nPointType.
      m_nPointType = LoadComboWithCVDomain(Me.cmbSubType, Value)
    End Set
  End Property
  Public Property Label() As String
    Get
      Try
       Label=txtLabel.Text
      Catch ex As Exception
        Label = ""
        LogError(ex.ToString)
      End Try
    End Get
    Set(ByVal Value As String)
      Try
        txtLabel.Text = Value
      Catch ex As Exception
        LogError(ex.ToString)
      End Try
    End Set
  End Property
  Public Property PointName() As String
    Get
      PointName = Me.TextBox1_PointName.Text
    End Get
    Set(ByVal Value As String)
      TextBox1_PointName.Text = Value
    End Set
  End Property
  Public Property PointAngle() As Double
    Get
      On Error Resume Next
      If IsNumeric(Me.TextBox2_PointAngle.Text) Then
        ' Text that passes IsNumeric is converted implicitly to Double, so "12.5" gives 12.5,
        ' while blank or non-numeric text such as "abc" gives 0, the same as an entered 0.
        PointAngle = Me.TextBox2_PointAngle.Text
      Else
        PointAngle = 0
      End If
    End Get
    Set(ByVal Value As Double)
      TextBox2_PointAngle.Text = CStr(Value)
    End Set
  End Property
  Public Property PointSpeed() As Double
    Get
      On Error Resume Next
      If IsNumeric(Me.TextBox3_PointSpeed.Text) Then
        PointSpeed = Me.TextBox3_PointSpeed.Text
      Else
        PointSpeed = 0
      End If
    End Get
    Set(ByVal Value As Double)
      On Error Resume Next
      TextBox3_PointSpeed.Text = CStr(Value)
    End Set
  End Property
  Public Property PointDate() As Date
    Get
      Try
        PointDate = dtDate.Value
      Catch ex As Exception
        LogError(ex.ToString)
        ' Nothing for a Date is its default value, so a failed read returns Date.MinValue after
        ' logging.
        PointDate = Nothing
      End Try
    End Get
    Set(ByVal Value As Date)
      Try
        dtDate.Value = Value
      Catch ex As Exception
        LogError(ex.ToString)
      End Try
    End Set
  End Property
  Public Property PointTime() As String
    Get

      ' Returns 24-hour hours and minutes with no separator, so 2:05 PM becomes "1405".
      PointTime = dtTime.Value.ToString("HHmm")

    End Get
    Set(ByVal Value As String)
      Try
        Dim dt, nt As Date

        ' Only the first four characters count: "0930" and "093045" both set 9:30, while "12:3"
        ' fails the numeric test on ":3" and falls back to midnight. The fixed date only carries
        ' the time. A numeric but out-of-range value like "2561" makes the Date constructor throw,
        ' and the Catch logs it, leaving dtTime unchanged.
        If Value.Length >= 4 Then
          If (IsNumeric(Value.Substring(0, 2)) And IsNumeric(Value.Substring(2, 2))) Then
            dt = New Date(2099, 1, 1, Value.Substring(0, 2), Value.Substring(2, 2), 0)
            dtTime.Value = dt

          Else
            nt = New Date(2099, 1, 1, "00", "00", 0)
            dtTime.Value = nt
          End If
        Else
          ' Values shorter than four characters, such as "930", also reset the picker to midnight.
          nt = New Date(2099, 1, 1, "00", "00", 0)
          dtTime.Value = nt

        End If
      Catch ex As Exception
        LogError(ex.ToString)
      End Try
    End Set
  End Property
  '========= Copied Module-Level Variables, for convenience; not properties =========
  'Points
  Private mCancelled As Boolean
  Private m_nPointType As Integer
  ''' <summary>
  ''' One flag per editable field, each mirroring its checkbox and deciding whether that input is
  ''' enabled; OK validates angle and speed only when their flags are set.
  ''' </summary>
  Public bChangeType As Boolean
  Public bChangeLabel As Boolean
  Public bChangeName As Boolean
  Public bChangeAngle As Boolean
  Public bChangeSpeed As Boolean
  Public bChangeDate As Boolean
  Public bChangeTime As Boolean
  ' the MapDocument parent is needed for drop-down list properties
  Public mMXApp As ArcMapUI.IMxApplication
''' <summary>
''' The flag is True only for Checked, so an Indeterminate box counts as off; EnableControls then
''' reapplies all seven flags.
''' </summary>
Private Sub chkAngle_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkAngle.CheckStateChanged
On Error Resume Next
  bChangeAngle = Me.chkAngle.CheckState = System.Windows.Forms.CheckState.Checked
  EnableControls()
End Sub

Private Sub chkDate_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkDate.CheckStateChanged
On Error Resume Next
  bChangeDate = Me.chkDate.CheckState = System.Windows.Forms.CheckState.Checked
  EnableControls()
End Sub

Private Sub chkLabel_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkLabel.CheckStateChanged
On Error Resume Next
  bChangeLabel = Me.chkLabel.CheckState = System.Windows.Forms.CheckState.Checked
  EnableControls()
End Sub

Private Sub chkName_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkName.CheckStateChanged
On Error Resume Next
  bChangeName = Me.chkName.CheckState = System.Windows.Forms.CheckState.Checked
  EnableControls()
End Sub

Private Sub chkPointtype_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkPointtype.CheckStateChanged
On Error Resume Next
  bChangeType = Me.chkPointtype.CheckState = System.Windows.Forms.CheckState.Checked
  EnableControls()
End Sub

Private Sub chkSpeed_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSpeed.CheckStateChanged
On Error Resume Next
  bChangeSpeed = Me.chkSpeed.CheckState = System.Windows.Forms.CheckState.Checked
  EnableControls()
End Sub

Private Sub chkTime_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkTime.CheckStateChanged
On Error Resume Next
  bChangeTime = Me.chkTime.CheckState = System.Windows.Forms.CheckState.Checked
  EnableControls()
End Sub

Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
On Error Resume Next
  ' Hiding instead of closing keeps the entered values readable, with mCancelled marking the
  ' result as cancelled.
  mCancelled = True
  Me.Hide()
End Sub

Private Sub EnableControls()
On Error Resume Next
  ' Disabling an input does not clear it, so its property still returns what it holds; the bChange
  ' flags tell which values are meant to be applied.
  Me.cmbSubType.Enabled = bChangeType
  Me.txtLabel.Enabled = bChangeLabel
  Me.TextBox1_PointName.Enabled = bChangeName
  Me.TextBox2_PointAngle.Enabled = bChangeAngle
  Me.TextBox3_PointSpeed.Enabled = bChangeSpeed
  Me.dtDate.Enabled = bChangeDate
  Me.dtTime.Enabled = bChangeTime
End Sub
'=================================================================================================================================================
Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
  Try
    'input validation
    Dim bOK As Boolean = True
    ' Messages are appended, so a bad angle and a bad speed are reported together in one box.
    Dim sErrorMsg As String = "There are errors in your input:" & vbCrLf & vbCrLf
    If Me.bChangeAngle Then
      If Not IsNumeric(Me.TextBox2_PointAngle.Text) Then
        sErrorMsg = sErrorMsg & "The value entered in the ""Angle"" field must be a number from 0 to 360." & vbCrLf
        bOK = False
      Else
        ' The range is inclusive: 0 and 360 pass, while -0.5 or 361 are rejected.
        If CDbl(Me.TextBox2_PointAngle.Text) < 0 Or CDbl(Me.TextBox2_PointAngle.Text) > 360 Then
          sErrorMsg = sErrorMsg & "The value entered in the ""Angle"" field must be a number from 0 to 360." & vbCrLf
          bOK = False
        End If
      End If
    End If
    If Me.bChangeSpeed Then
      If Not IsNumeric(Me.TextBox3_PointSpeed.Text) Then
        sErrorMsg = sErrorMsg & vbCrLf & "The value entered in the ""Speed"" field must be a number." & vbCrLf
        bOK = False
      Else
        ' Zero passes; only values below 0, such as -1, are rejected.
        If CDbl(Me.TextBox3_PointSpeed.Text) < 0 Then
          sErrorMsg = sErrorMsg & vbCrLf & "The value entered in the ""Speed"" field must be positive." & vbCrLf
          bOK = False
        End If
      End If
    End If
    ' On bad input the form stays open and mCancelled stays True, so the user can correct the
    ' values and press OK again.
    If Not bOK Then MsgBox(sErrorMsg, vbInformation, "Input Errors") : Exit Sub
    ' Only OK clears mCancelled, so callers tell OK from Cancel by reading Cancelled after the
    ' form hides.
    mCancelled = False
    Me.Hide()
  Catch ex As Exception
    ' An unexpected exception is logged and the form stays open with mCancelled unchanged.
    LogError(ex.ToString)
  End Try
End Sub

Private Sub frmChangePoints_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
  On Error Resume Next
  ' Load runs when the form is first shown, so these assignments replace any flag values or
  ' m_nPointType set before then.
  Me.mCancelled = True
  m_nPointType = 0
  bChangeType = True
  bChangeLabel = True
  bChangeName = True
  bChangeAngle = True
  bChangeSpeed = True
  bChangeDate = True
  bChangeTime = True
  ' Enables every input to match the all-True flags just set.
  Me.EnableControls()
End Sub
End Class
