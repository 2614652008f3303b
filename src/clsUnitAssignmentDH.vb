' Keeps a feature's unit assignment (zone, branch, division and sector) and moves it between modal
' forms, this object's fields and the feature's geodatabase fields. GetFeatureAssignment reads the
' four fields from a feature into the item fields and into a dictionary of initial values. The
' DoUnitAssign methods hand those items to a dialog and take them back only when the dialog was
' not cancelled. SaveFeatureAssignment writes back only the fields whose update flags are set,
' then stores the feature. Option Compare Text makes string comparisons here, such as matching
' domain codes, case-insensitive, and errors are logged rather than thrown.
Option Compare Text
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase


Public Class clsUnitAssignmentDH

    Public Workspace As IWorkspace
    Public m_pZoneItem As clsDomainCntlItem
    Public m_pBranchItem As clsDomainCntlItem
    Public m_pDivisionItem As clsDomainCntlItem
    Public m_pSectorItem As clsDomainCntlItem
    ''' <summary>
    ''' Result of the last dialog; when True, the next dialog is also given the dictionary of
    ''' initial values.
    ''' </summary>
    Public m_bFormCancelled As Boolean
    ''' <summary>
    ''' Initial values keyed by field name (ZoneID, BranchID, DivisionID, SectorID), rebuilt by
    ''' MyInitialize and GetFeatureAssignment.
    ''' </summary>
    Public m_pDictInitAssignmentVals As System.Collections.Specialized.ListDictionary
    Public m_bNewFeature As Boolean
    Private m_bInitialize As Boolean
    Public m_bShowCheckBoxes As Boolean
    ''' <summary>
    ''' The four update flags choose which fields SaveFeatureAssignment writes; MyInitialize clears
    ''' them, SetUpdateTrue sets all of them, and the existing-feature dialog copies its choices
    ''' into them.
    ''' </summary>
    Public m_bUpdateZone As Boolean
    Public m_bUpdateBranch As Boolean
    Public m_bUpdateDivision As Boolean
    Public m_bUpdateSector As Boolean

    Public Sub New()
        'default constructor
        MyInitialize()
    End Sub

    ''' <summary>
    ''' Resets to defaults: zone uses the text Unassigned as its value while the other three use
    ''' code 0, each described as Unassigned, and no field is marked for update. The dictionary is
    ''' replaced first, so repeated calls never Add a duplicate key.
    ''' </summary>
    Public Sub MyInitialize()
        m_pDictInitAssignmentVals = New System.Collections.Specialized.ListDictionary
        m_pZoneItem = New clsDomainCntlItem("Unassigned", "Unassigned")
        m_pDictInitAssignmentVals.Add("ZoneID", m_pZoneItem)
        m_pBranchItem = New clsDomainCntlItem("0", "Unassigned")
        m_pDictInitAssignmentVals.Add("BranchID", m_pBranchItem)
        m_pDivisionItem = New clsDomainCntlItem("0", "Unassigned")
        m_pDictInitAssignmentVals.Add("DivisionID", m_pDivisionItem)
        m_pSectorItem = New clsDomainCntlItem("0", "Unassigned")
        m_pDictInitAssignmentVals.Add("SectorID", m_pSectorItem)

        m_bUpdateZone = False
        m_bUpdateBranch = False
        m_bUpdateSector = False
        m_bUpdateDivision = False

    End Sub

    Public Sub DoUnitAssignForNewFeature()
        Dim pfrmUnitAssignNewFea As frmUnitAssignNewFea

        Try

            pfrmUnitAssignNewFea = New frmUnitAssignNewFea

            pfrmUnitAssignNewFea.Hide()

            ' When m_bInitialize is set, the assignment is reset once and the flag is cleared, so
            ' later calls keep the last confirmed values.
            If m_bInitialize Then
                MyInitialize()
                m_bInitialize = False
            End If

            With pfrmUnitAssignNewFea
                .Workspace = Workspace

                'ensure that m_pZoneItem is not Nothing
                If m_pZoneItem Is Nothing Then
                    .ZoneItem = New clsDomainCntlItem("Unassigned", "Unassigned")
                Else
                    .ZoneItem = m_pZoneItem
                End If

                .BranchItem = m_pBranchItem
                .DivisionItem = m_pDivisionItem
                .SectorItem = m_pSectorItem
                ' After a cancelled dialog, the form also receives the initial-value dictionary.
                If m_bFormCancelled Then
                    .dctInitAssignmentVals = m_pDictInitAssignmentVals
                Else
                    .ZoneItem = m_pZoneItem
                    .BranchItem = m_pBranchItem
                    .DivisionItem = m_pDivisionItem
                    .SectorItem = m_pSectorItem
                End If

                .ShowDialog()
                ' Items are copied back only on confirm, so cancelling leaves the held assignment
                ' as it was.
                m_bFormCancelled = .Cancelled
                If Not (m_bFormCancelled) Then
                    m_pZoneItem = .ZoneItem
                    m_pBranchItem = .BranchItem
                    m_pDivisionItem = .DivisionItem
                    m_pSectorItem = .SectorItem
                End If

            End With
            pfrmUnitAssignNewFea.Dispose()
            pfrmUnitAssignNewFea = Nothing

        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Same round trip as for a new feature, but it also passes and returns the four update flags,
    ''' so the user decides which fields are saved.
    ''' </summary>
    Public Sub DoUnitAssignForExistingFeature()
        Dim pfrmUnitAssignExistingFea As frmUnitAssignExistingFea

        Try

            pfrmUnitAssignExistingFea = New frmUnitAssignExistingFea

            With pfrmUnitAssignExistingFea
                .Workspace = Workspace
                .ZoneItem = m_pZoneItem
                .BranchItem = m_pBranchItem
                .DivisionItem = m_pDivisionItem
                .SectorItem = m_pSectorItem
                .ZoneChecked = m_bUpdateZone
                .BranchChecked = m_bUpdateBranch
                .DivisionChecked = m_bUpdateDivision
                .SectorChecked = m_bUpdateSector

                If m_bFormCancelled Then
                    .dctInitAssignmentVals = m_pDictInitAssignmentVals
                End If
                ' Set after the Checked properties, so these four check boxes open unchecked
                ' whatever those properties did to them.
                .chkZone.CheckState = System.Windows.Forms.CheckState.Unchecked
                .chkBranch.CheckState = System.Windows.Forms.CheckState.Unchecked
                .chkDivision.CheckState = System.Windows.Forms.CheckState.Unchecked
                .chkSector.CheckState = System.Windows.Forms.CheckState.Unchecked
            End With

            pfrmUnitAssignExistingFea.ShowDialog()
            m_bFormCancelled = pfrmUnitAssignExistingFea.Cancelled

            With pfrmUnitAssignExistingFea
                If Not (m_bFormCancelled) Then
                    m_pZoneItem = .ZoneItem
                    m_pBranchItem = .BranchItem
                    m_pDivisionItem = .DivisionItem
                    m_pSectorItem = .SectorItem
                    m_bUpdateZone = .ZoneChecked
                    m_bUpdateBranch = .BranchChecked
                    m_bUpdateDivision = .DivisionChecked
                    m_bUpdateSector = .SectorChecked
                End If
            End With
            pfrmUnitAssignExistingFea.Dispose()
            pfrmUnitAssignExistingFea = Nothing

        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Marks all four fields for writing, so the next SaveFeatureAssignment copies the whole
    ''' assignment.
    ''' </summary>
    Public Sub SetUpdateTrue()

        m_bUpdateZone = True
        m_bUpdateBranch = True
        m_bUpdateDivision = True
        m_bUpdateSector = True

    End Sub

    ''' <summary>
    ''' Finds each field index by name, writes the held value for each field whose flag is set, and
    ''' calls Store only if at least one write succeeded; a missing field (index -1) is skipped. For
    ''' example, with only the branch flag set and no BranchID field, nothing is stored. The zone
    ''' write assigns instead of Or-ing because it runs first.
    ''' </summary>
    Public Sub SaveFeatureAssignment(ByRef Feat As IFeature)
        Dim bFeatureSaved As Boolean
        Dim lBranchID, lDivisionID, lSectorID, lZoneID As Integer
        Dim lFeatFields As IFields

        Try
            bFeatureSaved = False
            lFeatFields = Feat.Fields

            lZoneID = lFeatFields.FindField("ZoneID")
            lBranchID = lFeatFields.FindField("BranchID")
            lDivisionID = lFeatFields.FindField("DivisionID")
            lSectorID = lFeatFields.FindField("SectorID")

            If m_bUpdateZone Then bFeatureSaved = SetFeatureValue(Feat, lZoneID, m_pZoneItem.Value)
            If m_bUpdateBranch Then bFeatureSaved = bFeatureSaved Or SetFeatureValue(Feat, lBranchID, m_pBranchItem.Value)
            If m_bUpdateDivision Then bFeatureSaved = bFeatureSaved Or SetFeatureValue(Feat, lDivisionID, m_pDivisionItem.Value)
            If m_bUpdateSector Then bFeatureSaved = bFeatureSaved Or SetFeatureValue(Feat, lSectorID, m_pSectorItem.Value)
            If bFeatureSaved Then
                Feat.Store()
            End If


            Exit Sub


        Catch ex As Exception
            ' main error handler
            m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the value was assigned, and False when the index is -1 or the assignment
    ''' threw (after logging); it does not store the feature.
    ''' </summary>
    Private Function SetFeatureValue(ByRef Feat As IFeature, ByRef FieldNum As Integer, ByRef Value As Object) As Boolean
        Try

            If FieldNum <> -1 Then
                Feat.Value(FieldNum) = Value
                SetFeatureValue = True
            Else
                SetFeatureValue = False
            End If

        Catch ex As Exception
            ' main error handler
            m_pLog.HandleErrorNET("Extension", ex.ToString)
            SetFeatureValue = False
        End Try

    End Function

    ''' <summary>
    ''' Returns the field value as text, or "0" when the field is missing, the value is not numeric
    ''' (DBNull included), blank, or not strictly between -32000 and 32000. For example, 150 gives
    ''' "150", while 40000 and -32000 give "0".
    ''' </summary>
    Private Function GetFeatureValue(ByRef Feat As IFeature, ByRef FieldNum As Integer) As String
        Dim sFeatureValue As String

        Try

            GetFeatureValue = 0

            If FieldNum <> -1 Then
                If IsNumeric(Feat.Value(FieldNum)) Then
                    If Not IsDBNull(Feat.Value(FieldNum)) Then sFeatureValue = Feat.Value(FieldNum) Else sFeatureValue = ""

                    If sFeatureValue = "" Or Len(sFeatureValue) = 0 Then
                        GetFeatureValue = 0
                    Else
                        ' Under Option Strict Off, the string is converted to a number for both
                        ' comparisons.
                        If sFeatureValue < 32000 And sFeatureValue > -32000 Then
                            GetFeatureValue = sFeatureValue
                        Else
                            GetFeatureValue = 0
                        End If
                    End If
                Else
                    GetFeatureValue = 0
                End If
            End If

        Catch ex As Exception
            ' main error handler
            m_pLog.HandleErrorNET("Extension", ex.ToString)
            GetFeatureValue = 0
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds the held assignment and a fresh initial-value dictionary from a feature. Zone keeps
    ''' its raw field text, which also serves as its description, and becomes Unassigned for a
    ''' missing field or DBNull. The other three pass through GetFeatureValue and take their
    ''' descriptions from the named coded value domains in pWrkSpc.
    ''' </summary>
    Public Sub GetFeatureAssignment(ByVal pWrkSpc As IWorkspace, ByVal Feat As IFeature)
        Try
            Dim lBranchID, lDivisionID, lSectorID, lZoneID As Integer
            Dim lBranchVal As String
            Dim lDivisionVal As String
            Dim lSectorVal As String
            Dim lZoneVal As String
            Dim lZoneValDesc As String

            Dim lFeatFields As IFields

            lFeatFields = Feat.Fields
            lZoneID = lFeatFields.FindField("ZoneID")
            lBranchID = lFeatFields.FindField("BranchID")
            lDivisionID = lFeatFields.FindField("DivisionID")
            lSectorID = lFeatFields.FindField("SectorID")
            m_pDictInitAssignmentVals = New System.Collections.Specialized.ListDictionary

            'Zone
            If lZoneID > -1 Then
                lZoneVal = IIf(IsDBNull(Feat.Value(lZoneID)) = True, "Unassigned", Feat.Value(lZoneID))
            Else
                lZoneVal = "Unassigned"
            End If
            lZoneValDesc = (IIf(lZoneVal = "Unassigned", "Unassigned", lZoneVal))
            m_pZoneItem = New clsDomainCntlItem(lZoneVal, lZoneValDesc)
            m_pDictInitAssignmentVals.Add("ZoneID", m_pZoneItem)

            'Branch
            lBranchVal = GetFeatureValue(Feat, lBranchID)
            m_pBranchItem = New clsDomainCntlItem(lBranchVal, GetDomainItemDesc(pWrkSpc, "FIMTBranches", lBranchVal))
            m_pDictInitAssignmentVals.Add("BranchID", m_pBranchItem)

            'Division
            lDivisionVal = GetFeatureValue(Feat, lDivisionID)
            m_pDivisionItem = New clsDomainCntlItem(lDivisionVal, GetDomainItemDesc(pWrkSpc, "FIMTDivisions", lDivisionVal))
            m_pDictInitAssignmentVals.Add("DivisionID", m_pDivisionItem)

            'Sector
            lSectorVal = GetFeatureValue(Feat, lSectorID)
            m_pSectorItem = New clsDomainCntlItem(lSectorVal, GetDomainItemDesc(pWrkSpc, "FIMTSectors", lSectorVal))
            m_pDictInitAssignmentVals.Add("SectorID", m_pSectorItem)

            lFeatFields = Nothing

        Catch ex As Exception
            ' main error handler
            m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Casts the workspace to IWorkspaceDomains, fetches the domain by name and scans its codes in
    ''' order, returning the name of the first code equal to DomVal. It returns Unassigned when no
    ''' code matches, such as 0 in a domain with no 0 code, and an empty string when the lookup
    ''' throws.
    ''' </summary>
    Private Function GetDomainItemDesc(ByRef pWrkSpc As IWorkspace, ByVal DomName As String, ByVal DomVal As String) As String

        Dim pWorkspaceDomains As IWorkspaceDomains
        Dim pCodedDom As ICodedValueDomain
        Dim I As Integer
        Dim DomItemDesc As String

        Try

            pWorkspaceDomains = pWrkSpc
            pCodedDom = pWorkspaceDomains.DomainByName(DomName)
            DomItemDesc = "Unassigned"
            For I = 0 To pCodedDom.CodeCount - 1
                If DomVal = pCodedDom.Value(I) Then
                    DomItemDesc = pCodedDom.Name(I)
                    Exit For
                End If
            Next

            Return DomItemDesc

        Catch ex As Exception
            ' main error handler
            m_pLog.HandleErrorNET("Extension", ex.ToString)
            GetDomainItemDesc = ""
        End Try
    End Function
End Class
