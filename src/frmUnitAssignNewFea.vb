' Dialog where the user picks zone, branch, division and sector values for a new feature; the
' branch, division and sector lists come from coded-value domains in a geodatabase workspace. The
' caller sets Workspace first to fill and preselect the combos, then may preset values through
' dctInitAssignmentVals or the item setters, which look up entries already in the lists. OK and
' Cancel only hide the form, so the caller then reads Cancelled and, after OK, the item getters.
' Option Compare Text makes the string comparisons here case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geodatabase

Public Class frmUnitAssignNewFea

    ''' <summary>
    ''' True after Cancel, False after OK or when the form loads.
    ''' </summary>
    Private m_bCancelled As Boolean

    ''' <summary>
    ''' Holds the dictionary last passed to dctInitAssignmentVals, keyed by attribute name.
    ''' </summary>
    Private mdctInitAssignmentVals As Collections.Specialized.ListDictionary

    Public ReadOnly Property Cancelled() As Boolean
        Get

            Cancelled = m_bCancelled

        End Get
    End Property

    Public WriteOnly Property Workspace() As IWorkspace
        Set(ByVal Value As IWorkspace)

            ' Selecting index 0 throws if a domain has no codes; the error is logged and any later
            ' combos stay unselected.
            Try

                PopulateDomainCombos(Value)

                cmbBranch.SelectedIndex = 0
                cmbDivision.SelectedIndex = 0
                cmbSector.SelectedIndex = 0

            Catch ex As Exception

                m_pLog.HandleErrorNET("Extension", ex.ToString)

            End Try

        End Set
    End Property

    Public Property dctInitAssignmentVals() As Collections.Specialized.ListDictionary
        Get
            Try

                dctInitAssignmentVals = mdctInitAssignmentVals

            Catch ex As Exception

                modExtensionNETGlobals.m_pLog.HandleErrorNET("Extension", ex.ToString)
                dctInitAssignmentVals = Nothing

            End Try

        End Get
        Set(ByVal Value As Collections.Specialized.ListDictionary)
            Dim attrib As clsDomainCntlItem
            Dim strAttribName As String
            Dim key As Object
            Dim pLogDictCollection As System.Collections.ICollection
            Dim en As System.Collections.IEnumerator

            '---------------------------------------------------------------------------------------------
            Dim valObj As Object

            Try
                ' The field is stored before any lookup, so a Nothing value is kept even though
                ' reading Keys then throws and is logged.
                mdctInitAssignmentVals = Value

                pLogDictCollection = mdctInitAssignmentVals.Keys

                en = pLogDictCollection.GetEnumerator

                Do While en.MoveNext

                    'Get each key
                    key = en.Current
                    strAttribName = key.ToString

                    'get the object that is the value associated with the key
                    valObj = mdctInitAssignmentVals.Item(key)

                    ' Values that are not clsDomainCntlItem, and keys other than the four below,
                    ' are skipped; a key such as branchid also matches because of Option Compare
                    ' Text.
                    If TypeOf valObj Is clsDomainCntlItem Then
                        attrib = CType(valObj, clsDomainCntlItem)

                        Select Case strAttribName
                            Case "ZoneID"
                                txtZone.Text = attrib.Value
                            Case "BranchID"
                                ' Relies on the combos already holding the items, so Workspace
                                ' must be set first.
                                cmbBranch.SelectedItem = attrib
                            Case "DivisionID"
                                cmbDivision.SelectedItem = attrib
                            Case "SectorID"
                                cmbSector.SelectedItem = attrib
                        End Select
                    End If
                Loop
            Catch ex As Exception
                m_pLog.HandleErrorNET("Extension", ex.ToString)
            End Try
            '---------------------------------------------------------------------------------------------
        End Set
    End Property

    ''' <summary>
    ''' Set by cmdOK_Click from the controls and returned by the item getters, so they stay Nothing
    ''' until OK is pressed unless ZoneItem was set directly.
    ''' </summary>
    Private m_pZoneItem As clsDomainCntlItem
    Private m_pBranchItem As clsDomainCntlItem
    Private m_pDivisionItem As clsDomainCntlItem
    Private m_pSectorItem As clsDomainCntlItem

    Public Property ZoneItem() As clsDomainCntlItem
        Get
            ZoneItem = m_pZoneItem
        End Get
        Set(ByVal Value As clsDomainCntlItem)

            m_pZoneItem = Value
            ' Value must not be Nothing, since its Value is read without a check.
            txtZone.Text = Value.Value

        End Set
    End Property

    Public Property BranchItem() As clsDomainCntlItem
        Get
            BranchItem = m_pBranchItem
        End Get
        Set(ByVal Value As clsDomainCntlItem)
            Dim i As Integer
            Dim pItem As clsDomainCntlItem
            ' Matches on the code string rather than the object, so a new clsDomainCntlItem with
            ' the same code selects the list entry. The first match wins, no match leaves the
            ' selection as it was, and the backing field is not changed here.
            For i = 0 To cmbBranch.Items.Count - 1
                pItem = CType(cmbBranch.Items.Item(i), clsDomainCntlItem)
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
            Dim i As Integer
            Dim pItem As clsDomainCntlItem
            ' Same code-string lookup as BranchItem, against the division list.
            For i = 0 To cmbDivision.Items.Count - 1
                pItem = CType(cmbDivision.Items.Item(i), clsDomainCntlItem)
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
            Dim i As Integer
            Dim pItem As clsDomainCntlItem
            For i = 0 To cmbSector.Items.Count - 1
                pItem = CType(cmbSector.Items.Item(i), clsDomainCntlItem)
                If Value.Value = pItem.Value Then
                    cmbSector.SelectedIndex = i
                    Exit For
                End If
            Next i
        End Set
    End Property

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        ' Hiding rather than closing keeps the instance and its properties readable by the caller.
        m_bCancelled = True

        Me.Hide()

    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        ' The zone is free text, so the typed text becomes both value and name; the combo items
        ' are Nothing if nothing is selected.
        m_pZoneItem = New clsDomainCntlItem(txtZone.Text, txtZone.Text)
        m_pBranchItem = CType(cmbBranch.SelectedItem, clsDomainCntlItem)
        m_pDivisionItem = CType(cmbDivision.SelectedItem, clsDomainCntlItem)
        m_pSectorItem = CType(cmbSector.SelectedItem, clsDomainCntlItem)

        m_bCancelled = False

        Me.Hide()

    End Sub

    Private Sub frmUnitAssignment_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' A fresh dialog starts as not cancelled.
        m_bCancelled = False

    End Sub

    Private Sub PopulateDomainCombos(ByVal pWrkSpc As IWorkspace)

        Dim pItem As clsDomainCntlItem
        Dim i As Integer

        ' Option Strict Off lets the workspace be assigned to IWorkspaceDomains and each domain to
        ' ICodedValueDomain with no explicit cast; an object lacking those interfaces fails at run
        ' time.
        Dim pWrkSpcDomains As IWorkspaceDomains = pWrkSpc
        Dim pCodedValDomain As ICodedValueDomain

        pCodedValDomain = pWrkSpcDomains.DomainByName("FIMTBranches")
        ' Clearing first lets Workspace be set again without duplicate entries. Each code becomes
        ' an item whose Value is the code as text and whose Name, shown through DisplayMember, is
        ' the domain's name for that code.
        cmbBranch.Items.Clear()
        For i = 0 To pCodedValDomain.CodeCount - 1
            pItem = New clsDomainCntlItem(CStr(pCodedValDomain.Value(i)), pCodedValDomain.Name(i))
            cmbBranch.Items.Add(pItem)
        Next i
        cmbBranch.ValueMember = "Value"
        cmbBranch.DisplayMember = "Name"

        pCodedValDomain = pWrkSpcDomains.DomainByName("FIMTDivisions")
        cmbDivision.Items.Clear()
        For i = 0 To pCodedValDomain.CodeCount - 1
            pItem = New clsDomainCntlItem(CStr(pCodedValDomain.Value(i)), pCodedValDomain.Name(i))
            cmbDivision.Items.Add(pItem)
        Next i
        cmbDivision.ValueMember = "Value"
        cmbDivision.DisplayMember = "Name"

        pCodedValDomain = pWrkSpcDomains.DomainByName("FIMTSectors")
        cmbSector.Items.Clear()
        For i = 0 To pCodedValDomain.CodeCount - 1
            pItem = New clsDomainCntlItem(CStr(pCodedValDomain.Value(i)), pCodedValDomain.Name(i))
            cmbSector.Items.Add(pItem)
        Next i
        cmbSector.ValueMember = "Value"
        cmbSector.DisplayMember = "Name"

    End Sub

End Class
