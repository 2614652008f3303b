' Adds an ArcMap command that totals fireline length by line type for each Zone, Branch, Division
' and Sector group and shows the totals as a text report. Enabled checks for a FIMT workspace and
' a FireLine layer with features. OnClick writes an incident heading and calls
' AssignmentStatsLine. That method loads the FLType coded values into mdLineType and walks the
' FireLine rows in sorted order, with DoAccumulation adding feet per type. When the group changes,
' WriteOut formats the group and clears the sums, so the class-level level, name and sum fields
' are shared state updated in a fixed order. Option Compare Text makes string comparisons here
' case-insensitive.
Option Compare Text

Public NotInheritable Class cmdFirelineReport
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand


    ''' <summary>
    ''' Set from the hook in OnCreate; mMxApp stays Nothing when the hook is not an ArcMap
    ''' application.
    ''' </summary>
    Private m_application As ESRI.ArcGIS.Framework.IApplication
    Private mMxApp As ESRI.ArcGIS.ArcMapUI.IMxApplication

    ''' <summary>
    ''' Zone of the group being summed, kept as text because GetZoneLevel returns "Unassigned" for a
    ''' null ZoneID.
    ''' </summary>
    Private mlZoneLevel As String
    ''' <summary>
    ''' Branch, division and sector codes of the current group; a null ID is stored as 0.
    ''' </summary>
    Private mlBranchLevel As Integer
    Private mlDivisionLevel As Integer
    Private mlSectorLevel As Integer

    ''' <summary>
    ''' Display names used only for the WriteOut heading, refreshed from the current level codes.
    ''' </summary>
    Private msZoneLevel As String
    Private msBranchLevel As String
    Private msDivisionLevel As String
    Private msSectorLevel As String

    ''' <summary>
    ''' Holds one placeholder row until AssignmentStatsLine resizes it to one row per FLType code;
    ''' sums are kept as text and read back with CDbl.
    ''' </summary>
    Private mdLineType(0, 3) As String

    '0 - lineTypeValue
    '1 - lineTypeName
    '2 - lineTypeSum
    '3 - lineCodedValueDescription


    Public Sub New()


        MyBase.m_caption = "Fireline Report"
        MyBase.m_message = "Create a report of FIMT fireline types and lengths."
        MyBase.m_toolTip = "Fireline Report"
        MyBase.m_name = "FIMTReportingNET_cmdFirelineReport"

        Try
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try

    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)

        ' With no hook, no application reference is stored.
        If hook Is Nothing Then Exit Sub

        m_application = CType(hook, ESRI.ArcGIS.Framework.IApplication)
        mMxApp = TryCast(m_application, ESRI.ArcGIS.ArcMapUI.IMxApplication)

        ' The shared g_App is set only once, so the first command created supplies it.
        If g_App Is Nothing Then
            g_App = m_application
        End If

        ' Determine if the command should be enabled initially
        If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
            MyBase.m_enabled = True
        Else
            MyBase.m_enabled = False
        End If


    End Sub

    ''' <summary>
    ''' Each evaluation repeats the workspace, layer and feature checks, so the state can change
    ''' between clicks.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Dim pFimtInfo As clsFIMTLayerInfo

            Try
                Enabled = MyBase.Enabled
                'This command should be disabled if there are no 
                'FIMT layers in the map or there are no features in
                'Fireline.
                If Enabled Then
                    'Find FIMT workspace first
                    g_HasFimtWorkSpace = HasFimtWorkspace()

                    Enabled = g_HasFimtWorkSpace
                End If
                If Enabled Then
                    ' A missing FireLine layer leaves CurrentLayer as Nothing and disables the
                    ' command before LayerHasFeatures is called.
                    pFimtInfo = GetFIMTLayerInfo(mMxApp, "FireLine")
                    Enabled = Not pFimtInfo.CurrentLayer Is Nothing
                    If Enabled Then
                        Enabled = LayerHasFeatures(pFimtInfo.CurrentLayer)
                    End If
                End If
            Catch ex As Exception
                ' Any failure during these lookups disables the command instead of raising.
                Enabled = False
            End Try
        End Get
    End Property

    Public Overrides Sub OnClick()

        Dim pIncidentInfo As IIncidentInfo
        Dim pBuf As System.Text.StringBuilder
        Dim sTitle As String

        Try
            pIncidentInfo = GetIncidentInfo()
            pBuf = New System.Text.StringBuilder
            sTitle = "Fireline Report"

            ' Unit ID and incident number are joined with no separator inside the parentheses.
            pBuf.Append("Fireline Report: " & pIncidentInfo.IncidentName & " (" & _
                         pIncidentInfo.IncidentUnitId & pIncidentInfo.IncidentNumber & ") ")
            ' "F" is the current culture's full date and long time pattern.
            pBuf.Append(Now.ToString("F") & vbNewLine & vbNewLine)
            ' Appends 34 hyphens as a rule under the heading.
            pBuf.Append("-"c, 34)
            pBuf.Append(vbNewLine)


            pBuf.Append(AssignmentStatsLine())

            ' The Using block disposes the form once the modal dialog closes.
            Using frmRep As New frmReport(pIncidentInfo, pBuf.ToString, sTitle)
                frmRep.ShowDialog()
            End Using

        Catch ex As Exception
            ' On failure the error is logged and no report window opens.
            LogError(ex.ToString)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Returns one block per group from WriteOut, or "" when the layer, the type field or the query
    ''' fails.
    ''' </summary>
    Private Function AssignmentStatsLine() As String

        Dim pFimtInfo As clsFIMTLayerInfo
        Dim pLayer As ESRI.ArcGIS.Carto.IFeatureLayer

        Try
            Dim sBuf As New System.Text.StringBuilder

            pLayer = Nothing
            pFimtInfo = GetFIMTLayerInfo(mMxApp, "FireLine")
            pLayer = pFimtInfo.CurrentLayer

            If pLayer Is Nothing Then
                Return ""
            End If

            Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
            Dim pCursor As ESRI.ArcGIS.Geodatabase.ICursor
            Dim pRow As ESRI.ArcGIS.Geodatabase.IRow
            Dim pTable As ESRI.ArcGIS.Geodatabase.ITable
            Dim pTlbSort As ESRI.ArcGIS.Geodatabase.ITableSort
            Dim pField As ESRI.ArcGIS.Geodatabase.IField
            Dim pDomain As ESRI.ArcGIS.Geodatabase.IDomain
            Dim pCodedDomain As ESRI.ArcGIS.Geodatabase.ICodedValueDomain
            Dim pFields As ESRI.ArcGIS.Geodatabase.IFields
            Dim iTypeField As Integer
            Dim X As Object
            Dim sSort As String


            pFeatClass = pLayer.FeatureClass

            pFields = pFeatClass.Fields

            'Find Type field.
            iTypeField = pFeatClass.FindField("FLType")

            ' FindField returns -1 for a missing field, so the report stops with a message rather
            ' than summing nothing.
            If iTypeField = -1 Then
                MsgBox("Can't find Fireline Type Field.", MsgBoxStyle.Critical, "Fireline Report")
                Return ""
            Else
                pField = pFields.Field(iTypeField)
                pDomain = pField.Domain
                ' This assignment expects a coded value domain; if the field has none, the step
                ' throws and the Catch returns "".
                pCodedDomain = pDomain
            End If


            ' VB upper bounds are inclusive, so this gives one row per code.
            ReDim mdLineType(pCodedDomain.CodeCount - 1, 3)

            ' A domain with 3 codes gives rows 0 to 2, each holding its code in column 0 and its
            ' description in column 1.
            For iCntr As Integer = 0 To pCodedDomain.CodeCount - 1
                mdLineType(iCntr, 0) = pCodedDomain.Value(iCntr)
                mdLineType(iCntr, 1) = pCodedDomain.Name(iCntr)
            Next


            ' Sums start at zero, so a type with no rows is skipped by WriteOut.
            For X = LBound(mdLineType, 1) To UBound(mdLineType, 1) Step 1
                mdLineType(X, 2) = 0
            Next X

            pTable = Nothing
            pCursor = Nothing

            pTable = pFeatClass
            ' An empty query filter selects every row.
            Dim pQueryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter = New ESRI.ArcGIS.Geodatabase.QueryFilterClass
            pTlbSort = New ESRI.ArcGIS.Geodatabase.TableSortClass()

            ' Sorting keeps rows of the same zone, branch, division and sector contiguous, which
            ' the single-pass grouping below relies on to give one block per group.
            sSort = "ZoneID, BranchID, DivisionID, SectorID"
            With pTlbSort
                .Fields = sSort
                .Ascending("ZoneID") = True
                .Ascending("BranchID") = True
                .Ascending("DivisionID") = True
                .Ascending("SectorID") = True
                .QueryFilter = pQueryFilter
                .Table = pTable
            End With

            ' Nothing is passed for the optional progress tracker.
            pTlbSort.Sort(Nothing)

            ' The ComReleaser frees the cursor and each row when the Using block ends.
            Using comReleaser As New ESRI.ArcGIS.ADF.ComReleaser
                pCursor = pTlbSort.Rows
                If Not pCursor Is Nothing Then comReleaser.ManageLifetime(pCursor)
                pRow = pCursor.NextRow
                If Not pRow Is Nothing Then comReleaser.ManageLifetime(pRow)

                ' The first row seeds the current group, its levels and names, before the loop
                ' compares against it; with a single row the final WriteOut labels it with these.
                mlBranchLevel = GetUnitLevel(pRow, "Branch")
                mlDivisionLevel = GetUnitLevel(pRow, "Division")
                mlSectorLevel = GetUnitLevel(pRow, "Sector")

                mlZoneLevel = GetZoneLevel(pRow)
                msBranchLevel = NameFromCodedValue(pRow, "BranchID", mlBranchLevel)
                msDivisionLevel = NameFromCodedValue(pRow, "DivisionID", mlDivisionLevel)
                msSectorLevel = NameFromCodedValue(pRow, "SectorID", mlSectorLevel)
                msZoneLevel = mlZoneLevel

                DoAccumulation(pRow)

                pRow = pCursor.NextRow
                Do While (Not pRow Is Nothing)
                    comReleaser.ManageLifetime(pRow)

                    ' The zone is compared as text, case-insensitively under Option Compare Text.
                    If mlZoneLevel = GetZoneLevel(pRow) And _
                       mlBranchLevel = GetUnitLevel(pRow, "Branch") And _
                       mlDivisionLevel = GetUnitLevel(pRow, "Division") And _
                       mlSectorLevel = GetUnitLevel(pRow, "Sector") Then
                        DoAccumulation(pRow)
                    Else
                        ' Names are taken before the levels advance; NameFromCodedValue uses pRow
                        ' only for its domain, so these label the finished group. WriteOut then
                        ' clears the sums, the new row starts fresh totals, and the levels move to
                        ' the new group.
                        msBranchLevel = NameFromCodedValue(pRow, "BranchID", mlBranchLevel)
                        msDivisionLevel = NameFromCodedValue(pRow, "DivisionID", mlDivisionLevel)
                        msSectorLevel = NameFromCodedValue(pRow, "SectorID", mlSectorLevel)
                        msZoneLevel = mlZoneLevel
                        sBuf.Append(WriteOut)

                        DoAccumulation(pRow)

                        mlBranchLevel = GetUnitLevel(pRow, "Branch")
                        mlDivisionLevel = GetUnitLevel(pRow, "Division")
                        mlSectorLevel = GetUnitLevel(pRow, "Sector")

                        mlZoneLevel = GetZoneLevel(pRow)
                    End If

                    ' After either branch the names match the current levels, so the last WriteOut
                    ' after the loop labels the final group correctly.
                    msBranchLevel = NameFromCodedValue(pRow, "BranchID", mlBranchLevel)
                    msDivisionLevel = NameFromCodedValue(pRow, "DivisionID", mlDivisionLevel)
                    msSectorLevel = NameFromCodedValue(pRow, "SectorID", mlSectorLevel)
                    msZoneLevel = mlZoneLevel

                    pRow = pCursor.NextRow
                Loop
            End Using


            pCursor = Nothing
            pTable = Nothing
            pLayer = Nothing

            ' Flushes the last group; when every row shares one group, this is the only block
            ' written.
            sBuf.Append(WriteOut)

            AssignmentStatsLine = sBuf.ToString

        Catch ex As Exception
            LogError(ex.ToString)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Returns the ZoneID value as text, "Unassigned" for null, or "" if the lookup fails, which
    ''' then compares as its own zone.
    ''' </summary>
    Private Function GetZoneLevel(ByRef pRow As ESRI.ArcGIS.Geodatabase.IRow) As String

        Dim iZoneID As Integer

        Try

            iZoneID = pRow.Fields.FindField("ZoneID")
            If IsDBNull(pRow.Value(iZoneID)) Then
                GetZoneLevel = "Unassigned"
            Else
                GetZoneLevel = pRow.Value(iZoneID)
            End If

        Catch ex As Exception
            LogError(ex.ToString)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Returns the requested ID, 0 for null or on error, and 999999 for an unknown unit name.
    ''' </summary>
    Private Function GetUnitLevel(ByRef pRow As ESRI.ArcGIS.Geodatabase.IRow, ByRef sUnitName As String) As Integer

        Dim iType As Integer
        Dim iBranchID As Integer
        Dim iDivisionID As Integer
        Dim iSectorID As Integer

        Try
            With pRow
                iBranchID = .Fields.FindField("BranchID")
                iDivisionID = .Fields.FindField("DivisionID")
                iSectorID = .Fields.FindField("SectorID")
            End With

            ' Under Option Compare Text, "branch" matches the "Branch" case as well.
            Select Case sUnitName
                Case "Branch"
                    ' A null BranchID becomes 0, so such rows group with any real code 0.
                    iType = IIf(IsDBNull(pRow.Value(iBranchID)), 0, pRow.Value(iBranchID))
                Case "Division"
                    iType = IIf(IsDBNull(pRow.Value(iDivisionID)), 0, pRow.Value(iDivisionID))
                Case "Sector"
                    iType = IIf(IsDBNull(pRow.Value(iSectorID)), 0, pRow.Value(iSectorID))
                Case Else
                    iType = 999999
            End Select

            GetUnitLevel = iType

        Catch ex As Exception
            LogError(ex.ToString)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Adds the row's AutoFeet to the sum of the type whose code equals the row's FLType; a code
    ''' not in the domain adds nothing.
    ''' </summary>
    Private Sub DoAccumulation(ByRef pRow As ESRI.ArcGIS.Geodatabase.IRow)
        Try
            Dim i As Object
            Dim iFeet As Integer
            Dim iMeters As Integer
            Dim iFType As Object
            Dim lVal As Object

            iFeet = pRow.Fields.FindField("AutoFeet")
            iMeters = pRow.Fields.FindField("AutoMeters")

            iFType = pRow.Fields.FindField("FLType")
            ' The comparison below is late-bound between the field value and the stored code text.
            lVal = pRow.Value(iFType)
            For i = LBound(mdLineType, 1) To UBound(mdLineType, 1) Step 1
                If lVal = mdLineType(i, 0) Then
                    ' A null AutoFeet adds 0; for example a stored sum "1000" plus 250 feet
                    ' becomes "1250".
                    mdLineType(i, 2) = (CDbl(mdLineType(i, 2)) + IIf(IsDBNull(pRow.Value(iFeet)), 0, pRow.Value(iFeet)))
                End If
            Next i
        Catch ex As Exception
            LogError(ex.ToString)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Builds one group block, then clears the sums so the next group starts from zero.
    ''' </summary>
    Private Function WriteOut() As String

        Dim dMiles As Double
        Dim dChains As Double
        Dim dLFeet As Double
        Dim dLMeters As Double
        Dim dKilometers As Double
        Dim i As Object
        Dim sDesc As String
        Dim sBuf As String
        Dim bFirst As Boolean

        Try
            ' Heading uses the names set just before this call.
            sBuf = vbNewLine & "Zone:" & msZoneLevel & "    Branch:" & msBranchLevel & "    Division:" & _
                    msDivisionLevel & "    Sector:" & msSectorLevel & vbNewLine & vbNewLine
            bFirst = False

            For i = LBound(mdLineType, 1) To UBound(mdLineType, 1) Step 1
                ' Only types with a positive total are written.
                If CDbl(mdLineType(i, 2)) > 0 Then
                    sDesc = mdLineType(i, 1)
                    dLFeet = CDbl(mdLineType(i, 2))
                    ' For 5280 feet: 1 mile, 1609.344 meters, 80 chains and 1.609344 kilometers.
                    dMiles = IIf(dLFeet <> 0, (dLFeet / 5280), 0)
                    dLMeters = (dLFeet * 0.3048)
                    dChains = (dMiles * 80)
                    dKilometers = IIf(dLMeters <> 0, (dLMeters / 1000), 0)

                    ' Formats print 5,280.0 feet, 1,609.34 meters, 1.0 miles, 1.6093 kilometers
                    ' and 80.0 chains for that example.
                    sBuf = sBuf & sDesc & vbNewLine & _
                            dLFeet.ToString("#,#0.0") & " feet" & vbNewLine
                    sBuf = sBuf & dLMeters.ToString("#,#0.0#") & " meters" & vbNewLine
                    sBuf = sBuf & dMiles.ToString("#,#0.0###") & " miles" & vbNewLine
                    sBuf = sBuf & dKilometers.ToString("#,#0.0###") & " kilometers" & vbNewLine
                    sBuf = sBuf & dChains.ToString("#,#0.0##") & " chains" & vbNewLine & vbNewLine
                End If
            Next i

            ' Resetting here is what keeps one group's feet out of the next group's totals.
            For i = LBound(mdLineType, 1) To UBound(mdLineType, 1) Step 1
                mdLineType(i, 2) = 0
                mdLineType(i, 3) = "None"
            Next i

            WriteOut = sBuf
        Catch ex As Exception
            LogError(ex.ToString)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Converts the numeric level to text and looks it up among the field's coded values; the row
    ''' supplies only the field and its domain, not the value.
    ''' </summary>
    Private Function NameFromCodedValue(ByRef pRow As ESRI.ArcGIS.Geodatabase.IRow, ByRef sFieldName As String, ByRef lIndex As Integer) As String

        Dim pCodedDomain As ESRI.ArcGIS.Geodatabase.ICodedValueDomain
        Dim pField As ESRI.ArcGIS.Geodatabase.IField
        Dim iField As Integer

        Try

            iField = pRow.Fields.FindField(sFieldName)

            pField = pRow.Fields.Field(iField)
            NameFromCodedValue = ""

            If Not pField.Domain Is Nothing Then
                Dim pDomain As ESRI.ArcGIS.Geodatabase.IDomain = pField.Domain
                If TypeOf pDomain Is ESRI.ArcGIS.Geodatabase.ICodedValueDomain Then
                    pCodedDomain = pDomain
                    ' lIndex is matched against the domain's codes; a field without a coded value
                    ' domain, or a code that is not in it, gives "".
                    NameFromCodedValue = GetNameForCode(pCodedDomain, CStr(lIndex))
                End If
            End If
        Catch ex As Exception
            LogError(ex.ToString)
            Return ""
        End Try

    End Function


End Class
