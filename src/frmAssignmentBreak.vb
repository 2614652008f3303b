' Shows a dialog for choosing an assignment break type from a geodatabase coded-value domain and
' entering an angle and a label. The caller must set Workspace first, because it fills the combo
' box that the AssignmentBreakCode setter searches. The caller may then preset the code, angle and
' label, show the form, and read Cancelled and the properties once OK or Cancel hides it. The
' combo's selection handler keeps mAssignmentBreakCode in step with the chosen item.
Option Compare Text
Public Class frmAssignmentBreak
    ''' <summary>
    ''' Set only by the OK and Cancel buttons and by Load; callers read it through Cancelled.
    ''' </summary>
    Private mCancelled As Boolean
    Private mWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace
    Private mAssignmentBreakCode As Short
    Private mAngleValue As Short
    Private mLableValue As String
    Public Property AngleValue() As Short
        Get
            ' Returns the value kept by cmdOK_Click, or the value last set, so an angle outside ±360
            ' is not returned as typed.
            If IsNumeric(txtAngle.Text) Then
                AngleValue = mAngleValue
            Else : AngleValue = 0
            End If
        End Get
        Set(ByVal Value As Short)
            mAngleValue = Value
            ' Writing the text box lets both the getter's IsNumeric check and the displayed angle
            ' reflect a preset value.
            txtAngle.Text = CStr(Value)
        End Set
    End Property
    Public Property LabelValue() As String
        Get
            ' The label is read straight from the text box, with no validation or trimming.
            LabelValue = txtLabel.Text
        End Get
        Set(ByVal Value As String)
            txtLabel.Text = Value
        End Set
    End Property
    Public Property AssignmentBreakCode() As Short
        Get
            AssignmentBreakCode = mAssignmentBreakCode
        End Get
        Set(ByVal Value As Short)
            Dim i As Integer
            Dim mAssignBreak As clsDomainCntlItem
            For i = 0 To cmbAssignmentBreak.Items.Count - 1
                mAssignBreak = CType(cmbAssignmentBreak.Items.Item(i), clsDomainCntlItem)
                ' Option Compare Text makes this comparison case-insensitive, and 3 matches only
                ' an item whose value string is exactly "3".
                If Value.ToString = mAssignBreak.Value Then
                    cmbAssignmentBreak.SelectedIndex = i
                    Exit For
                End If
            Next
            ' The code is stored even with no match, so the selection can stay on another item
            ' while this property returns the unmatched value.
            mAssignmentBreakCode = Value
        End Set
    End Property
    Public ReadOnly Property Cancelled() As Boolean
        Get
            Cancelled = mCancelled
        End Get
    End Property
    Public WriteOnly Property Workspace() As ESRI.ArcGIS.Geodatabase.IWorkspace
        Set(ByVal Value As ESRI.ArcGIS.Geodatabase.IWorkspace)
            PopulateDomainCombos(Value)
            ' Selecting index 0 raises SelectedIndexChanged, which makes the first domain code the
            ' default; an empty domain makes this assignment throw.
            cmbAssignmentBreak.SelectedIndex = 0
        End Set
    End Property
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' A number outside ±360, such as 40000, is checked before CShort so that it cannot
        ' throw. Out-of-range angles become 0: 400 gives 0, not 360 or 40.
        If IsNumeric(txtAngle.Text) AndAlso Math.Abs(CDbl(txtAngle.Text)) <= 360 Then
            ' CShort rounds fractions to even, so "44.5" gives 44.
            mAngleValue = CShort(txtAngle.Text)
        Else : mAngleValue = 0
        End If
        mCancelled = False
        ' Hiding instead of closing keeps the form alive so the caller can still read its
        ' properties.
        Me.Hide()
    End Sub
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        mCancelled = True
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Load runs only on the first show, so this shows any AngleValue set before ShowDialog, and
    ''' mCancelled is not reset when the hidden form is shown again.
    ''' </summary>
    Private Sub frmAssignmentBreak_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        mCancelled = False
        txtAngle.Text = CStr(mAngleValue)
    End Sub
    Private Sub PopulateDomainCombos(ByVal pWrkSpc As ESRI.ArcGIS.Geodatabase.IWorkspace)
        Dim domainItem As clsDomainCntlItem
        Dim cvd As ESRI.ArcGIS.Geodatabase.ICodedValueDomain
        Dim i As Integer
        Dim pWspcDomains As ESRI.ArcGIS.Geodatabase.IWorkspaceDomains
        pWspcDomains = CType(pWrkSpc, ESRI.ArcGIS.Geodatabase.IWorkspaceDomains)
        ' The named domain must exist in the workspace and be a coded-value domain; each code's
        ' string becomes an item value and its name the shown text.
        cvd = CType(pWspcDomains.DomainByName("FIMTAssignmentBreakTypes"), ESRI.ArcGIS.Geodatabase.ICodedValueDomain)
        cmbAssignmentBreak.Items.Clear()
        For i = 0 To cvd.CodeCount - 1
            domainItem = New clsDomainCntlItem(cvd.Value(i).ToString, cvd.Name(i))
            cmbAssignmentBreak.Items.Add(domainItem)
        Next
        cmbAssignmentBreak.ValueMember = "Value"
        cmbAssignmentBreak.DisplayMember = "Name"
    End Sub
    Private Sub cmbAssignmentBreak_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAssignmentBreak.SelectedIndexChanged
        Dim mAss As clsDomainCntlItem
        Dim strValue As String
        mAss = CType(cmbAssignmentBreak.SelectedItem, clsDomainCntlItem)
        ' Clearing the items for a second Workspace leaves no item selected.
        If mAss Is Nothing Then Exit Sub
        strValue = mAss.Value
        ' A non-numeric code keeps the previous mAssignmentBreakCode.
        If IsNumeric(strValue) Then
            mAssignmentBreakCode = CType(strValue, Short)
        End If
    End Sub
End Class
