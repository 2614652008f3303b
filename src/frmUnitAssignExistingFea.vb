' A dialog that collects a zone, branch, division and sector choice, each with its own check box.
' The caller sets Workspace first, which fills the three combo boxes from coded-value domains and
' selects each first entry. It may then preset choices through the item properties, the Checked
' properties or dctInitAssignmentVals, show the form, and after it hides read Cancelled, the
' Checked flags and the item properties. OK copies the current entries into the item fields, and
' the check boxes enable their matching control and keep the flags in step. Option Compare Text
' makes every string comparison here case-insensitive.
Option Compare Text
#Region "Imports"
Option Strict Off
Imports ESRI.ArcGIS.Geodatabase
#End Region

Public Class frmUnitAssignExistingFea
    Private m_bCancelled As Boolean
    ''' <summary>
    ''' Kept exactly as passed in; its keys are matched against the four ID names when it is set.
    ''' </summary>
    Private mdctInitAssignmentVals As Specialized.ListDictionary

    ''' <summary>
    ''' Only cmdOK_Click writes the branch, division and sector fields, so their getters return what
    ''' was selected at OK and stay Nothing until OK is pressed; the setters below only move the
    ''' combo selection.
    ''' </summary>
    Private m_pZoneItem As clsDomainCntlItem
    Private m_pBranchItem As clsDomainCntlItem
    Private m_pDivisionItem As clsDomainCntlItem
    Private m_pSectorItem As clsDomainCntlItem
    Private m_bZoneChecked As Boolean
    Private m_bBranchChecked As Boolean
    Private m_bDivisionChecked As Boolean
    Private m_bSectorChecked As Boolean

    Public Property ZoneItem() As clsDomainCntlItem
        Get
            ZoneItem = m_pZoneItem
        End Get
        Set(ByVal Value As clsDomainCntlItem)
            m_pZoneItem = Value
            ' A new item built from the text box replaces this one on OK, so the getter then
            ' returns a different object than the one set.
            txtZone.Text = Value.Value
        End Set
    End Property

    Public Property BranchItem() As clsDomainCntlItem
        Get
            BranchItem = m_pBranchItem
        End Get
        Set(ByVal Value As clsDomainCntlItem)
            Dim pItem As clsDomainCntlItem

            ' Searches the list for an item whose Value string equals the given one,
            ' case-insensitively, so "ab" selects an item whose Value is "AB"; if nothing matches,
            ' the current selection is left as it is.
            For i = 0 To cmbBranch.Items.Count - 1
                pItem = cmbBranch.Items(i)
                If Value.Value = pItem.Value Then
                    cmbBranch.SelectedIndex = i
                    Exit For
                End If
            Next i
        End Set
    End Property

    Public Property DivisionItem() As clsDomainCntlItem
        Get
            DivisionItem = m_pDivisionItem
        End Get
        Set(ByVal Value As clsDomainCntlItem)
            Dim pItem As clsDomainCntlItem

            ' Same search as in BranchItem, applied to the division list.
            For i = 0 To cmbDivision.Items.Count - 1
                pItem = cmbDivision.Items(i)
                If Value.Value = pItem.Value Then
                    cmbDivision.SelectedIndex = i
                    Exit For
                End If
            Next i
        End Set
    End Property

    Public Property SectorItem() As clsDomainCntlItem
        Get
            SectorItem = m_pSectorItem
        End Get
        Set(ByVal Value As clsDomainCntlItem)
            Dim pItem As clsDomainCntlItem

            ' Same search as in BranchItem, applied to the sector list.
            For i = 0 To cmbSector.Items.Count - 1
                pItem = cmbSector.Items(i)
                If Value.Value = pItem.Value Then
                    cmbSector.SelectedIndex = i
                    Exit For
                End If
            Next i

        End Set
    End Property

    Public Property ZoneChecked() As Boolean
        Get
            ZoneChecked = m_bZoneChecked
        End Get
        Set(ByVal Value As Boolean)
            ' Changing CheckState raises CheckStateChanged, which enables or disables the text box
            ' and sets the flag; the next line still sets the flag because no event fires when the
            ' state is already equal.
            chkZone.CheckState = CInt(IIf(Value, CheckState.Checked, CheckState.Unchecked))
            m_bZoneChecked = Value
        End Set
    End Property

    Public Property BranchChecked() As Boolean
        Get
            BranchChecked = m_bBranchChecked
        End Get
        Set(ByVal Value As Boolean)
            chkBranch.CheckState = CInt(IIf(Value, CheckState.Checked, CheckState.Unchecked))
            m_bBranchChecked = Value
        End Set
    End Property

    Public Property DivisionChecked() As Boolean
        Get
            DivisionChecked = m_bDivisionChecked
        End Get
        Set(ByVal Value As Boolean)
            chkDivision.CheckState = CInt(IIf(Value, CheckState.Checked, CheckState.Unchecked))
            m_bDivisionChecked = Value
        End Set
    End Property

    Public Property SectorChecked() As Boolean
        Get
            SectorChecked = m_bSectorChecked
        End Get
        Set(ByVal Value As Boolean)
            chkSector.CheckState = CInt(IIf(Value, CheckState.Checked, CheckState.Unchecked))
            m_bSectorChecked = Value
        End Set
    End Property

    Public ReadOnly Property Cancelled() As Boolean
        Get
            Cancelled = m_bCancelled
        End Get
    End Property


    Public Property dctInitAssignmentVals() As Specialized.ListDictionary
        Get
            Try
                dctInitAssignmentVals = mdctInitAssignmentVals
            Catch ex As Exception
                m_pLog.HandleErrorNET("Extension", ex.ToString)
                Return Nothing
            End Try
        End Get
        Set(ByVal value As Specialized.ListDictionary)
            Dim pItem As clsDomainCntlItem = Nothing
            Dim sKey As String
            Dim obj As Object
            ' Only entries whose value is a clsDomainCntlItem are applied, and keys other than the
            ' four ID names are ignored. Combo selection here is made by the item object itself
            ' rather than by its Value string as in BranchItem. Any exception is logged and the
            ' remaining keys are skipped.
            Try
                mdctInitAssignmentVals = value
                Dim colKeys As ICollection = mdctInitAssignmentVals.Keys
                Dim keyenum As IEnumerator = colKeys.GetEnumerator
                While keyenum.MoveNext
                    Dim vKey = keyenum.Current
                    sKey = vKey.ToString
                    obj = mdctInitAssignmentVals.Item(vKey)
                    If TypeOf obj Is clsDomainCntlItem Then
                        pItem = obj
                        Select Case sKey
                            Case "ZoneID"
                                txtZone.Text = pItem.Value
                            Case "BranchID"
                                cmbBranch.SelectedItem = pItem
                            Case "DivisionID"
                                cmbDivision.SelectedItem = pItem
                            Case "SectorID"
                                cmbSector.SelectedItem = pItem
                        End Select
                    End If
                End While
            Catch ex As Exception
                m_pLog.HandleErrorNET("Extension", ex.ToString)
            End Try
        End Set
    End Property

    Public WriteOnly Property Workspace() As IWorkspace
        Set(ByVal Value As IWorkspace)
            Try
                ' Replaces all three lists, so any earlier selection is lost. If a domain has no
                ' codes, SelectedIndex = 0 throws; the exception is logged and the later combos
                ' are not reset.
                Call PopulateDomainCombos(Value)
                cmbBranch.SelectedIndex = 0
                cmbDivision.SelectedIndex = 0
                cmbSector.SelectedIndex = 0
            Catch ex As Exception
                m_pLog.HandleErrorNET("Extension", ex.ToString)
            End Try
        End Set
    End Property

    Private Sub chkBranch_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkBranch.CheckStateChanged
        ' A combo box is enabled only while its box is checked, and the flag mirrors that state so
        ' the caller can tell which values to apply.
        cmbBranch.Enabled = (chkBranch.CheckState = CheckState.Checked)
        m_bBranchChecked = cmbBranch.Enabled
    End Sub

    Private Sub chkDivision_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkDivision.CheckStateChanged
        cmbDivision.Enabled = (chkDivision.CheckState = CheckState.Checked)
        m_bDivisionChecked = cmbDivision.Enabled
    End Sub

    Private Sub chkSector_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSector.CheckStateChanged
        cmbSector.Enabled = (chkSector.CheckState = CheckState.Checked)
        m_bSectorChecked = cmbSector.Enabled
    End Sub

    Private Sub chkZone_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkZone.CheckStateChanged
        txtZone.Enabled = (chkZone.CheckState = CheckState.Checked)
        m_bZoneChecked = txtZone.Enabled
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Hide rather than Close keeps the form and its properties readable by the caller.
        m_bCancelled = True
        Me.Hide()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' The zone is free text, so the same string serves as both Value and Name.
        m_pZoneItem = New clsDomainCntlItem(txtZone.Text, txtZone.Text)
        m_pBranchItem = cmbBranch.SelectedItem
        m_pDivisionItem = cmbDivision.SelectedItem
        m_pSectorItem = cmbSector.SelectedItem
        m_bCancelled = False
        Me.Hide()
    End Sub

    Private Sub frmUnitAssignment_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Load runs only on the first display, so a form that is hidden and shown again keeps its
        ' last Cancelled value until OK or Cancel sets it.
        m_bCancelled = False
    End Sub

    Private Sub PopulateDomainCombos(ByVal pWrkSpc As IWorkspace)
        Dim pCntlDom As ICodedValueDomain
        Dim pWrkSpcDoms As IWorkspaceDomains
        Dim pItem As clsDomainCntlItem
        Dim i As Integer

        ' Works only if the workspace also implements IWorkspaceDomains; Option Strict Off lets
        ' the assignment do that conversion at run time. DomainByName's result is likewise assumed
        ' to be a coded-value domain.
        pWrkSpcDoms = pWrkSpc
        pCntlDom = pWrkSpcDoms.DomainByName("FIMTBranches")
        cmbBranch.Items.Clear()
        For i = 0 To pCntlDom.CodeCount - 1
            ' Each coded value becomes an item whose Value is the code as a string and whose Name
            ' is its description; code 3 described as "X" gives Value "3", shown as "X".
            pItem = New clsDomainCntlItem(CStr(pCntlDom.Value(i)), pCntlDom.Name(i))
            cmbBranch.Items.Add(pItem)
        Next i
        ' The combo box shows each item by its Name property and keeps its code in Value.
        cmbBranch.ValueMember = "Value"
        cmbBranch.DisplayMember = "Name"

        pCntlDom = pWrkSpcDoms.DomainByName("FIMTDivisions")
        cmbDivision.Items.Clear()
        For i = 0 To pCntlDom.CodeCount - 1
            pItem = New clsDomainCntlItem(CStr(pCntlDom.Value(i)), pCntlDom.Name(i))
            cmbDivision.Items.Add(pItem)
        Next i
        cmbDivision.ValueMember = "Value"
        cmbDivision.DisplayMember = "Name"

        pCntlDom = pWrkSpcDoms.DomainByName("FIMTSectors")
        cmbSector.Items.Clear()
        For i = 0 To pCntlDom.CodeCount - 1
            pItem = New clsDomainCntlItem(CStr(pCntlDom.Value(i)), pCntlDom.Name(i))
            cmbSector.Items.Add(pItem)
        Next i
        cmbSector.ValueMember = "Value"
        cmbSector.DisplayMember = "Name"
    End Sub
End Class
