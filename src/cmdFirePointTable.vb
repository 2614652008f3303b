' Rebuilds an ArcMap firepoint coordinate table from the features of the FirePoint layer. Enabled
' offers the command only in ArcMap, with a FIMT workspace and a FirePoint layer that has
' features. OnClick makes sure the incident workspace's FirePointCoordTable is in the focus map
' (TableLoaded, then LoadTable), finds it with GetTable, deletes its rows and writes one row per
' feature. Each row gets the label, the name, the point type translated through a coded-value
' domain, and the raw X/Y. After projecting the point to the geographic system from
' SetGeogSpatRef, it also gets decimal degrees, degree-minute and DMS strings (GetDegStr) and
' USNG/MGRS strings (GetMGRS). Option Compare Text makes every string comparison and Select Case
' in this class case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports System.Runtime.InteropServices

''' <summary>
''' An ArcMap command whose host application, captured in OnCreate, is what Enabled, OnClick and the
''' table helpers use to reach the focus map and status bar.
''' </summary>
Public NotInheritable Class cmdFirePointTable
    Inherits BaseCommand

    Private m_application As ESRI.ArcGIS.Framework.IApplication

    Private mlTypeCode As Integer


    '**********************************************************************
    '  Class constructor - public
    ' 
    '**********************************************************************
    Public Sub New()
        MyBase.New()
        ' Caption, message and tooltip are the texts the UI shows; m_name is the identifier the
        ' framework uses for the command.
        m_caption = "Create Firepoint Coordinate Table"
        m_message = "Create a new FIMT firepoint coordinate table."
        m_toolTip = "Create Firepoint Coordinate Table" 'localizable text
        m_name = "FIMTReportingNET_cmdFirepointTable" 'Identifier

        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    '**********************************************************************
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_application = CType(hook, ESRI.ArcGIS.Framework.IApplication)

            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If
    End Sub


    Public Overrides ReadOnly Property Enabled() As Boolean

        Get
            Try

                Dim bEnabled As Boolean = MyBase.Enabled

                If Not bEnabled Then Return False

                ' Refreshes the shared g_HasFimtWorkSpace flag on every poll of Enabled, so the
                ' flag tracks the current document.
                g_HasFimtWorkSpace = HasFimtWorkspace()
                bEnabled = g_HasFimtWorkSpace
                If Not bEnabled Then Return False

                '** Check for presence of Firepoint layer with features
                Dim pFimtLayerInfo As clsFIMTLayerInfo = GetFIMTLayerInfo(m_application, "FirePoint")
                ' GetFIMTLayerInfo gives no current layer when the map has no FirePoint layer; an
                ' empty layer also disables the command.
                If pFimtLayerInfo.CurrentLayer Is Nothing Then Return False

                If Not LayerHasFeatures(pFimtLayerInfo.CurrentLayer) Then Return False

                Return True

            Catch ex As Exception
                ' Any exception while polling disables the command instead of surfacing in the UI.
                Return False
            End Try

        End Get
    End Property
    Public Overrides Sub OnClick()

        Try
            Dim pIncidentInfo As IIncidentInfo = GetIncidentInfo()

            Dim pFeatureLayer As IFeatureLayer = Nothing
            Dim pFimtTable As ITable = Nothing

            '** Get Firepoint Layer and check for at least one feature
            Dim pFimtLayerInfo As clsFIMTLayerInfo = GetFIMTLayerInfo(m_application, "FirePoint")
            pFeatureLayer = pFimtLayerInfo.CurrentLayer
            ' The feature check is repeated because the map can change between the last Enabled
            ' poll and the click.
            If Not LayerHasFeatures(pFimtLayerInfo.CurrentLayer) Then
                MsgBox("Firepoint layer has no features", MsgBoxStyle.Exclamation, "Firepoint Coordinate Table")
                Exit Sub
            End If

            Dim pFeatureClass As IFeatureClass = pFeatureLayer.FeatureClass

            '** Load the Firepoint Coordinate Table if it is not loaded from the incident workspace
            If Not TableLoaded(pIncidentInfo.IncidentWorkspace) Then
                LoadTable(pIncidentInfo.IncidentWorkspace)
            End If

            '**08/19/10 Added use of Incident workspace and Point type domain
            '           Point type now the coded-value name
            Dim pWorkspaceDomains As IWorkspaceDomains = pIncidentInfo.IncidentWorkspace
            Dim lFldIndex As Integer
            Dim sValue As String
            Dim dValue As Double

            '** Remove old features from the Firepoint Coordinate Table
            pFimtTable = GetTable()

            Dim pQueryFilter As New QueryFilter
            ' Every row with an OID of zero or more matches, so the table is emptied before it is
            ' refilled. If GetTable found no table, this use throws and the Catch logs it before
            ' any row is written.
            pQueryFilter.WhereClause = pFimtTable.OIDFieldName & " >= " & "0"
            pFimtTable.DeleteSearchedRows(pQueryFilter)

            Dim pFeatCursor As IFeatureCursor = Nothing
            Dim bFirstFeature As Boolean = False

            Dim pFeature As IFeature

            Dim pFimtRow As IRow

            Dim pPoint As IPoint
            Dim nFeatureCount As Integer

            '** Get Geographic Coordinate System
            Dim pGeogSpatRef As ISpatialReference

            ' Built once outside the loop and reused to project every point.
            pGeogSpatRef = SetGeogSpatRef()

            '** Use .NET method to evoke iDisposable and release Firepoint COM objects
            Using ComReleaser As New ESRI.ArcGIS.ADF.ComReleaser

                ' A recycling cursor over all features: each NextFeature may hand back the same
                ' object, so its values are read before the cursor advances.
                pFeatCursor = pFeatureClass.Search(Nothing, True)
                If Not pFeatCursor Is Nothing Then ComReleaser.ManageLifetime(pFeatCursor)
                pFeature = pFeatCursor.NextFeature

                nFeatureCount = 0

                Do Until pFeature Is Nothing

                    If Not bFirstFeature Then
                        bFirstFeature = True
                        ' Only the first feature is registered with ComReleaser; with a recycling
                        ' cursor, later calls return that same object.
                        ComReleaser.ManageLifetime(pFeature)
                    End If

                    pFimtRow = pFimtTable.CreateRow

                    ' ShapeCopy gives a separate geometry, so the later Project changes the copy
                    ' and not the feature.
                    pPoint = pFeature.ShapeCopy

                    '*****************************************
                    '** Populate FirePointCoordTable
                    '*****************************************
                    '** Populate Point Label
                    lFldIndex = pFeature.Fields.FindField("Label")
                    If IsDBNull(pFeature.Value(lFldIndex)) Then
                        sValue = ""
                    Else
                        sValue = CStr(pFeature.Value(lFldIndex))
                    End If

                    lFldIndex = pFimtRow.Fields.FindField("PntLabel")
                    If lFldIndex > -1 Then
                        pFimtRow.Value(lFldIndex) = sValue
                    End If
                    '** Populate Point Name
                    lFldIndex = pFeature.Fields.FindField("PointName")
                    If IsDBNull(pFeature.Value(lFldIndex)) Then
                        sValue = ""
                    Else
                        sValue = CStr(pFeature.Value(lFldIndex))
                    End If
                    lFldIndex = pFimtRow.Fields.FindField("PntName")
                    If lFldIndex > -1 Then
                        pFimtRow.Value(lFldIndex) = sValue
                    End If
                    '** Populate Point Type
                    '**08/19/10 Added use of Incident workspace and Point type domain
                    '           Point type now the coded-value name
                    lFldIndex = pFeature.Fields.FindField("PTType")
                    ' A null type becomes the code "0", which is then looked up like any other
                    ' code.
                    If IsDBNull(pFeature.Value(lFldIndex)) Then
                        sValue = "0"
                    Else
                        sValue = CStr(pFeature.Value(lFldIndex))
                    End If

                    lFldIndex = pFimtRow.Fields.FindField("PntType")
                    ' The stored value is the domain name, not the code; an unmatched code or a
                    ' domain that is not coded-value gives an empty string.
                    sValue = GetNameForCode(pWorkspaceDomains.DomainByName("FIMTFirepointType"), sValue)
                    If lFldIndex > -1 Then
                        pFimtRow.Value(lFldIndex) = sValue
                    End If

                    '** Populate XCoord with X (Longitude) value
                    dValue = pPoint.X
                    lFldIndex = pFimtRow.Fields.FindField("XCoord")
                    If lFldIndex > -1 Then
                        pFimtRow.Value(lFldIndex) = dValue
                    End If

                    '** Populate YCoord with Y (Latitude) value
                    dValue = pPoint.Y
                    lFldIndex = pFimtRow.Fields.FindField("YCoord")
                    If lFldIndex > -1 Then
                        pFimtRow.Value(lFldIndex) = dValue
                    End If

                    '*****************************************
                    '** Using Geographic Coordinate System
                    '*****************************************
                    '** Project Firepoint to Geog coordinate system
                    pPoint.Project(pGeogSpatRef)

                    '** Populate DDX with Geog X (Longitude) value
                    dValue = pPoint.X
                    '** Round X (Longitude)value to 5 decimal places
                    '   to produce ~ 1 meter location precision
                    lFldIndex = pFimtRow.Fields.FindField("DDX")
                    If lFldIndex > -1 Then
                        ' For example, -120.1234567 becomes -120.12346. Math.Round's default
                        ' rounds exact midpoints to the even digit.
                        pFimtRow.Value(lFldIndex) = Math.Round(dValue, 5)
                    End If

                    '** Populate DDY with Geog Y (Latitude) value
                    dValue = pPoint.Y
                    '** Round Y (Latitude)value to 5 decimal places
                    '   to produce ~ 1 meter location precision
                    lFldIndex = pFimtRow.Fields.FindField("DDY")
                    If lFldIndex > -1 Then
                        pFimtRow.Value(lFldIndex) = Math.Round(dValue, 5)
                    End If

                    '** Populate DMX with degrees and fractional minutes for geo X coord
                    sValue = GetDegStr(pPoint, "DMX")
                    lFldIndex = pFimtRow.Fields.FindField("DMX")
                    If lFldIndex > -1 Then
                        pFimtRow.Value(lFldIndex) = sValue
                    End If

                    '** Populate DMY with degrees and fractional minutes for geo Y coord
                    sValue = GetDegStr(pPoint, "DMY")
                    lFldIndex = pFimtRow.Fields.FindField("DMY")
                    If lFldIndex > -1 Then
                        pFimtRow.Value(lFldIndex) = sValue
                    End If

                    '** Populate DMSX with degree minutes and seconds for geo X coord
                    sValue = GetDegStr(pPoint, "DMSX")
                    lFldIndex = pFimtRow.Fields.FindField("DMSX")
                    If lFldIndex > -1 Then
                        pFimtRow.Value(lFldIndex) = sValue
                    End If

                    '** Populate DMSY with degree minutes and seconds for geo Y coord
                    sValue = GetDegStr(pPoint, "DMSY")
                    lFldIndex = pFimtRow.Fields.FindField("DMSY")
                    If lFldIndex > -1 Then
                        pFimtRow.Value(lFldIndex) = sValue
                    End If

                    '** Populate USNG using Geog X & Y coords
                    sValue = GetMGRS(pPoint, "USNG")
                    lFldIndex = pFimtRow.Fields.FindField("USNG")
                    If lFldIndex > -1 Then
                        pFimtRow.Value(lFldIndex) = sValue
                    End If

                    '** Populate MGRS using Geog X & Y coords
                    sValue = GetMGRS(pPoint, "MGRS")
                    lFldIndex = pFimtRow.Fields.FindField("MGRS")
                    If lFldIndex > -1 Then
                        pFimtRow.Value(lFldIndex) = sValue
                    End If

                    ' Store commits the row; the count is raised only after it succeeds.
                    pFimtRow.Store()
                    nFeatureCount = nFeatureCount + 1
                    pFeature = pFeatCursor.NextFeature
                Loop


            End Using

            pFeatureLayer = Nothing
            pFeatCursor = Nothing
            pFimtTable = Nothing


            MsgBox(nFeatureCount.ToString & " Points added to the FirePointCoordTable", MsgBoxStyle.Information, "Fire Point Table")
            ' The count in the message is the number of rows stored, which equals the number of
            ' features read.
            m_application.StatusBar.Message(0) = "Firepoint table repopulated"

        Catch ex As Exception
            ' A failure partway through is only logged; rows already deleted or stored before it
            ' are not undone here.
            LogError(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Scans the focus map's standalone tables for the first one named FirePointCoordTable. It
    ''' returns True when that table's workspace connection properties equal pWorkspace's. A match
    ''' from another workspace is removed and gives False, as does no match or an error, so the
    ''' caller then loads the incident copy.
    ''' </summary>
    Private Function TableLoaded(ByRef pWorkspace As IWorkspace) As Boolean

        '** Check that table is in an incident geodatabase in the Current workspace

        Dim i As Short
        Dim pTable As ITable
        Dim pStandaloneTable As IStandaloneTable
        Dim pDataset As IDataset
        Dim bLoaded As Boolean
        Dim pConnPropsTable, pWorkspaceProps As IPropertySet
        Dim pMxDoc As IMxDocument
        Dim pSTCollection As IStandaloneTableCollection

        Try
            pMxDoc = CType(m_application.Document, IMxDocument)
            pSTCollection = CType(pMxDoc.FocusMap, IStandaloneTableCollection)

            bLoaded = False
            For i = 0 To pSTCollection.StandaloneTableCount - 1
                pTable = pSTCollection.StandaloneTable(i)
                If TypeOf pTable Is IStandaloneTable Then

                    pStandaloneTable = pTable
                    If pStandaloneTable.Name = "FirePointCoordTable" Then

                        pDataset = pStandaloneTable
                        pConnPropsTable = pDataset.Workspace.ConnectionProperties

                        '** Check whether fimt workspace are equal
                        pWorkspaceProps = pWorkspace.ConnectionProperties

                        ' IsEqual compares connection property sets, so two separate workspace
                        ' objects pointing at the same geodatabase count as equal.
                        If pConnPropsTable.IsEqual(pWorkspaceProps) Then

                            '** Load flag true if table is in current workspace
                            bLoaded = True
                        Else
                            '** Remove it if not in current workspace
                            pSTCollection.RemoveStandaloneTable(pStandaloneTable)
                            bLoaded = False
                        End If
                        ' Only the first table with that name is examined, whether kept or
                        ' removed.
                        Exit For
                    End If

                End If

            Next i

            '** Release COM objects
            pWorkspaceProps = Nothing
            pConnPropsTable = Nothing
            pDataset = Nothing
            pStandaloneTable = Nothing
            pTable = Nothing
            pSTCollection = Nothing
            pMxDoc = Nothing

            Return bLoaded

        Catch ex As Exception
            LogError(ex.ToString)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Opens FirePointCoordTable from pWorkspace, wraps it in a new StandaloneTable and adds it to
    ''' the focus map. If the table cannot be opened, the error is only logged, and GetTable then
    ''' returns Nothing to OnClick.
    ''' </summary>
    Private Sub LoadTable(ByRef pWorkspace As IWorkspace)

        '** Load the specified table from the incident gdb

        Try
            Dim pMxDoc As IMxDocument = CType(m_application.Document, IMxDocument)
            Dim pSTCollection As IStandaloneTableCollection = CType(pMxDoc.FocusMap, IStandaloneTableCollection)
            Dim pFeatWorkspace As IFeatureWorkspace
            Dim pTable As ITable
            Dim pStandaloneTable As IStandaloneTable


            ' Implicit cast; the workspace must also be a feature workspace to open tables by
            ' name.
            pFeatWorkspace = pWorkspace
            pTable = pFeatWorkspace.OpenTable("FirePointCoordTable")

            pStandaloneTable = New StandaloneTable
            pStandaloneTable.Table = pTable

            pSTCollection.AddStandaloneTable(pStandaloneTable)

            '** Release COM objects
            pTable = Nothing
            pStandaloneTable = Nothing
            pSTCollection = Nothing
            pFeatWorkspace = Nothing
            pMxDoc = Nothing

        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Returns the first standalone table in the focus map whose name matches FirePointCoordTable,
    ''' ignoring case, or Nothing when none exists or an error occurs.
    ''' </summary>
    Private Function GetTable() As ITable

        '** Get the Firepoint Coordinate Table from the current Map

        Dim i As Short
        Dim pResultTable As ITable
        Dim pTable As ITable
        Dim pStandaloneTable As IStandaloneTable

        Try
            pResultTable = Nothing
            Dim pMxDoc As IMxDocument = CType(m_application.Document, IMxDocument)
            Dim pSTCollection As IStandaloneTableCollection = CType(pMxDoc.FocusMap, IStandaloneTableCollection)
            For i = 0 To pSTCollection.StandaloneTableCount - 1
                pTable = pSTCollection.StandaloneTable(i)
                If TypeOf pTable Is IStandaloneTable Then

                    pStandaloneTable = pTable
                    If pStandaloneTable.Name = "FirePointCoordTable" Then
                        pResultTable = pTable
                        Exit For
                    End If

                End If

            Next i

            '** Release COM objects
            pStandaloneTable = Nothing
            pTable = Nothing
            pSTCollection = Nothing
            pMxDoc = Nothing

            Return pResultTable

        Catch ex As Exception
            LogError(ex.ToString)
            Return Nothing
        End Try


    End Function
    ''' <summary>
    ''' Scans a coded-value domain's codes in order and returns the name of the first code equal to
    ''' Code. For example, Code "2" matches a stored code 2, because the late-bound comparison turns
    ''' the string into a number. With no match, a domain of another kind, or no domain at all, it
    ''' returns an empty string.
    ''' </summary>
    Private Function GetNameForCode(ByRef pDomain As ESRI.ArcGIS.Geodatabase.IDomain, ByRef Code As String) As String

        Dim _domainName As String
        Try
            '** Return the domain coded value name for the given coded value
            Dim _strValuecutor As ICodedValueDomain
            Dim i As Int16
            _domainName = ""

            If TypeOf pDomain Is ICodedValueDomain Then
                _strValuecutor = pDomain

                For i = 0 To _strValuecutor.CodeCount - 1
                    If _strValuecutor.Value(i) = Code Then
                        _domainName = _strValuecutor.Name(i)
                        Exit For
                    End If
                Next
            End If
            Return _domainName


        Catch ex As Exception
            LogError(ex.ToString)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Builds the geographic spatial reference with well-known ID 4326 (WGS 1984) that OnClick
    ''' projects every point into. It returns Nothing when construction fails, after logging the
    ''' error.
    ''' </summary>
    Private Function SetGeogSpatRef() As ISpatialReference

        '** Set Geographic Coordinate System

        Try
            '** Use WKID code to build a complete spatial reference
            Dim pSpatRefFact2 As ISpatialReferenceFactory2 = New SpatialReferenceEnvironment
            Dim pGeogCoordSys As IGeographicCoordinateSystem
            Dim pSpatRef As ISpatialReference

            pGeogCoordSys = pSpatRefFact2.CreateGeographicCoordinateSystem(4326)
            pSpatRef = pGeogCoordSys

            '** Force a high precision resolution and tolerance for Spatial Reference
            Dim pControlPrecision2 As IControlPrecision2 = pSpatRef
            ' High precision is set before resolution and tolerance are derived, because their
            ' default values depend on the precision mode.
            pControlPrecision2.IsHighPrecision = True

            Dim pSpatRefRes As ISpatialReferenceResolution = pSpatRef
            ' ConstructFromHorizon sets the coordinate domain from the system's horizon; the
            ' defaults for resolution and tolerance are then applied to that domain.
            pSpatRefRes.ConstructFromHorizon()
            pSpatRefRes.SetDefaultXYResolution()
            pSpatRefRes.SetDefaultZResolution()
            pSpatRefRes.SetDefaultMResolution()

            Dim pSpatRefTol As ISpatialReferenceTolerance = pSpatRef
            pSpatRefTol.SetDefaultXYTolerance()
            pSpatRefTol.SetDefaultZTolerance()
            pSpatRefTol.SetDefaultMTolerance()

            Return pSpatRef

        Catch ex As Exception
            LogError(ex.ToString)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Formats the already projected point. Example: X=-120.5125, Y=38.25. The flags are W and N,
    ''' and the whole degrees are 120 and 38. For DM, 0.5125*60=30.75 gives 120° 30.75'W. For DMS,
    ''' Fix gives 30 minutes and 0.75*60 gives 45 seconds, so 120° 30' 45"W. A value of exactly zero
    ''' takes E or N.
    ''' </summary>
    Private Function GetDegStr(ByRef pPnt As IPoint, ByRef sType As String) As String

        '** Return a string containing degrees and minutes (and seconds) for the given
        '   geo point and degree type

        Dim sEW As Object
        Dim sNS As String

        Dim nMinX As Object
        Dim nMinY As Double
        Dim nSecX As Object
        Dim nSecY As Double
        Dim sDeg As Object
        Dim sMin As String
        Dim dPntX As Object
        Dim dPntY As Double

        Try

            '** Return Point X,Y values
            dPntX = pPnt.X
            dPntY = pPnt.Y

            '** Set E/W flag
            If dPntX < 0 Then
                sEW = "W"
            Else
                sEW = "E"
            End If


            '** Set N/S flag
            If dPntY < 0 Then
                sNS = "S"
            Else
                sNS = "N"
            End If

            '** Set X & Y coords to positive value
            dPntX = Math.Abs(dPntX)
            dPntY = Math.Abs(dPntY)

            '** Whole degrees and fractional degrees for X & Y
            sDeg = CStr(Fix(dPntX)) & "°"
            sMin = CStr(Fix(dPntY)) & "°"
            nMinX = dPntX - Fix(dPntX)
            nMinY = dPntY - Fix(dPntY)

            ' Because of Option Compare Text, any sType starting with DMS in any case selects
            ' seconds; everything else gets decimal minutes.
            If Left(sType, 3) = "DMS" Then

                sDeg = sDeg & " " & CStr(Fix(nMinX * 60)) & Chr(39)
                sMin = sMin & " " & CStr(Fix(nMinY * 60)) & Chr(39)
                nSecX = (nMinX * 60) - Fix(nMinX * 60)
                nSecY = (nMinY * 60) - Fix(nMinY * 60)

                ' Seconds are rounded to 2 places and minutes to 3. CStr uses the current culture,
                ' so the decimal separator follows system settings.
                sDeg = sDeg & " " & CStr(Math.Round(nSecX * 60, 2)) & Chr(34) '**Double apostrophe
                sMin = sMin & " " & CStr(Math.Round(nSecY * 60, 2)) & Chr(34) '**Double apostrophe
            Else
                sDeg = sDeg & " " & CStr(Math.Round(nMinX * 60, 3)) & Chr(39)
                sMin = sMin & " " & CStr(Math.Round(nMinY * 60, 3)) & Chr(39)
            End If

            Select Case sType
                Case "DMX", "DMSX"
                    Return sDeg & sEW
                Case "DMY", "DMSY"
                    Return sMin & sNS
                Case Else
                    '** Return a lat/lon point string
                    Return sDeg & sEW & " " & sMin & sNS
            End Select

        Catch ex As Exception
            LogError(ex.ToString)
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' Reads the grid reference through the point's IConversionMGRS interface, using 5 digits for
    ''' easting and northing (1 m). USNG requests the new lettering mode and every other type the
    ''' old one. Any error gives an empty string.
    ''' </summary>
    Private Function GetMGRS(ByRef pPnt As IPoint, ByRef sType As String) As String

        '** Get MGRS/USNG coordinate for a point

        Try
            Dim pMGRS As IConversionMGRS

            pMGRS = pPnt
            If sType = "USNG" Then
                Return pMGRS.CreateMGRS(5, True, esriMGRSModeEnum.esriMGRSMode_New)
            Else
                Return pMGRS.CreateMGRS(5, True, esriMGRSModeEnum.esriMGRSMode_Old)
            End If
        Catch ex As Exception
            LogError(ex.ToString)
            Return ""
        End Try

    End Function

End Class
