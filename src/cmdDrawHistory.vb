' Adds an ArcMap command that numbers the perimeter history polygons by snapshot and redraws them
' as a fire progression. OnClick sorts the history feature class by SnapshotDate then
' SnapshotTime, writes a shared DrawOrder value to every polygon of the same snapshot, and builds
' one label per snapshot with its summed AutoAcres. CreateRenderer then classifies DrawOrder into
' one class per snapshot, colours the classes from the Fire Progression 2 ramp of the FIMT style,
' and turns on symbol levels. The Enabled property returns False unless a FIMT workspace exists
' and the history layer has features. OnClick stops before any edit when the style ramp cannot be
' found.
Option Compare Text
Option Explicit On

Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto.FeatureLayer
Imports System.Collections.Specialized
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.ArcMapUI


''' <summary>
''' Enabled and OnClick both use m_application, which is set only in OnCreate, so the host must call
''' OnCreate first.
''' </summary>
Public NotInheritable Class cmdDrawHistory
    Inherits BaseCommand

    ' Default Constructor
    Public Sub New()
        MyBase.m_caption = "Draw History"
        MyBase.m_message = "Draw the FIMT fire perimeter history."
        MyBase.m_toolTip = "Draw History"
        m_name = "FIMTReportingNET_cmdDrawHistory"

        Try
            Dim sBitmapName As String = Me.GetType.Name + ".bmp"
        Catch ex As Exception
            Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub


    ''' <summary>
    ''' Occurs when this command is created
    ''' </summary>
    ''' <param name="hook">Instance of the application</param>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        ' With no hook the method returns early and m_application stays Nothing.
        If hook Is Nothing Then
            Exit Sub
        End If

        Me.m_application = CType(hook, ESRI.ArcGIS.Framework.IApplication)

        ' The shared g_App is filled only by the first command created; later instances leave it
        ' as it is.
        If (g_App Is Nothing) Then g_App = m_application

        'Disable if it is not ArcMap
        If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
            MyBase.m_enabled = True
        Else
            MyBase.m_enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Host application captured in OnCreate; used to reach the map document and the FIMT layer
    ''' info.
    ''' </summary>
    Private m_application As ESRI.ArcGIS.Framework.IApplication

    ''' <summary>
    ''' Gets the Enabled property of the command
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            ' Each check runs only when the one before it passed, so the layer lookup is skipped
            ' when there is no workspace, and any exception disables the command instead of
            ' surfacing in the UI.
            Try
                ' Return whether or not the command should be enabled. Default is True.
                Dim bEnabled As Boolean = MyBase.Enabled
                If bEnabled Then
                    ' Every poll of Enabled also refreshes the shared g_HasFimtWorkSpace flag.
                    g_HasFimtWorkSpace = HasFimtWorkspace()
                    bEnabled = g_HasFimtWorkSpace
                End If
                If bEnabled Then
                    ' the history layer must exist and have features
                    Dim fIMTLayerInfo As clsFIMTLayerInfo = GetFIMTLayerInfo(m_application, "FirePerimeter")
                    bEnabled = Not fIMTLayerInfo.CurrentHistLayer Is Nothing
                    If bEnabled Then
                        bEnabled = LayerHasFeatures(fIMTLayerInfo.CurrentHistLayer)
                    End If
                End If
                Return bEnabled
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Failures are logged and swallowed; because each feature is stored as soon as it is numbered,
    ''' an error partway through leaves the DrawOrder values already written.
    ''' </summary>
    Public Overrides Sub OnClick()
        Try
            ' get the pFCLayer
            Dim pFWS As IFeatureWorkspace
            Dim pFLayer As IFeatureLayer = Nothing
            Dim pFeatCls As IFeatureClass
            Dim pDoc As IMxDocument = CType(m_application.Document, IMxDocument)
            ' The focus map is used so the command works in both data view and layout view.
            Dim pMap As IMap = pDoc.FocusMap

            pFWS = CType(GetFIMTWorkspace(), IFeatureWorkspace) 'added 20 March 2008
            pFLayer = FindFIMTLayer(pMap, "Hist_FirePolygon", pFWS)
            pFeatCls = pFLayer.FeatureClass
            ' make sure FIMT style is installed
            If Not StyleIsInstalled(pDoc) Then
                MsgBox("The FIMT Style is not installed in the ArcGIS Styles" & ControlChars.CrLf & _
                        "directory. Please copy FIMT Fire Mapping.style from" & ControlChars.CrLf & _
                        "the FIMT install directory to the ArcGIS Styles" & ControlChars.CrLf & _
                        "directory.", MsgBoxStyle.Information, "Draw History")
                Exit Sub
            End If

            Dim pCursor As ICursor = Nothing
            Dim pCursorStart As ICursor = Nothing
            Dim pQfilter As IQueryFilter = Nothing
            Dim pTable As ITable = Nothing
            Dim pTableSort As ITableSort = Nothing
            Dim sFields As String = Nothing
            Dim sAcresField As String = Nothing
            Dim siDateField As Integer
            Dim siTimeField As Integer
            Dim sDate As String = Nothing
            Dim sTime As String = Nothing
            Dim sDateStart As String = Nothing
            Dim sTimeStart As String = Nothing
            Dim sAcres As Double = 0
            Dim iOrder As Integer
            Dim pRow As IRow
            Dim pfeature As IFeature
            Dim pRowOrder As IRow
            Dim pFeatureOrder As IFeature
            Dim iOrderChange As Short
            Dim dLabels As ListDictionary

            ' A count above zero guarantees a first row, which the code below reads without a
            ' Nothing check.
            If HaveFeatures(pFeatCls) Then
                pTableSort = New TableSortClass
                pQfilter = New QueryFilterClass
                pTable = CType(pFeatCls, ITable)
                dLabels = New ListDictionary()

                ' sort by date
                sFields = "SnapshotDate, SnapshotTime"
                ' Ascending date then time places all polygons of one snapshot next to each other,
                ' which the grouping loop needs because it compares each row only with the row
                ' before it.
                With pTableSort
                    .Fields = sFields
                    .Ascending("SnapshotDate") = True
                    .Ascending("SnapshotTime") = True
                    'assign the table or query table to be sorted
                    .Table = pTable
                End With
                pTableSort.Sort(Nothing)
                siDateField = pFeatCls.FindField("SnapshotDate")
                siTimeField = pFeatCls.FindField("SnapshotTime")
                ' Holds the field index as text; it is turned back into an index with CInt when
                ' acres are summed.
                sAcresField = CStr(pFeatCls.FindField("AutoAcres"))
                ' Cursors, rows and features handed to the ComReleaser have their COM references
                ' released when the Using block ends.
                Using comReleaser As New ComReleaser()
                    pCursorStart = pTableSort.Rows
                    If pCursorStart IsNot Nothing Then comReleaser.ManageLifetime(pCursorStart)
                    pRow = pCursorStart.NextRow
                    ' The feature is fetched by OID so that its DrawOrder can be set and stored.
                    pfeature = pFeatCls.GetFeature(pRow.OID)
                    sDateStart = CStr(pfeature.Value(siDateField))
                    sTimeStart = CStr(pfeature.Value(siTimeField))
                    ' A second cursor over the same sort, so pCursorStart stays on the first row
                    ' for the numbering loop.
                    pCursor = pTableSort.Rows
                    If pCursorStart IsNot Nothing Then comReleaser.ManageLifetime(pCursor)
                    pRowOrder = pCursor.NextRow
                    pFeatureOrder = pFeatCls.GetFeature(pRowOrder.OID)
                    iOrderChange = 0
                    While pRowOrder IsNot Nothing
                        comReleaser.ManageLifetime(pRowOrder)
                        comReleaser.ManageLifetime(pFeatureOrder)
                        ' Counts rows whose date and time both differ from the previous row; on
                        ' the first pass the first row is compared with itself, so nothing is
                        ' added.
                        If pFeatureOrder.Value(siDateField) <> sDateStart And pFeatureOrder.Value(siTimeField) <> sTimeStart Then
                            iOrderChange = iOrderChange + 1
                        End If

                        pRowOrder = pCursor.NextRow
                        sDateStart = CStr(pFeatureOrder.Value(siDateField))
                        sTimeStart = CStr(pFeatureOrder.Value(siTimeField))
                        If pRowOrder IsNot Nothing Then
                            pFeatureOrder = pFeatCls.GetFeature(pRowOrder.OID)
                        Else
                            Exit While
                        End If

                    End While
                    pCursor = Nothing
                    sDate = CStr(pfeature.Value(siDateField))
                    sTime = CStr(pfeature.Value(siTimeField))
                    sAcres = 0
                    ' Draw orders start at 1; the first feature is stamped and stored here, and
                    ' the loop visits it again and stamps the same value.
                    iOrder = 1

                    If pRow IsNot Nothing Then
                        ' set draw order
                        pfeature.Value(pfeature.Fields.FindField("DrawOrder")) = iOrder

                        sDate = CStr(pfeature.Value(siDateField))
                        sTime = CStr(pfeature.Value(siTimeField))
                        sAcres = 0

                        pfeature.Store()
                    End If
                    ' Example: sorted rows (D1, 0800, 10 acres), (D1, 0800, 5), (D1, 1400, 3). The
                    ' first two match the running date and time, get DrawOrder 1 and sum to 15
                    ' acres. The third differs, so key "1" gets the D1 08:00 label with 15 acres,
                    ' iOrder becomes 2, the acres restart, and that row gets DrawOrder 2 and 3
                    ' acres.
                    While pRow IsNot Nothing
                        comReleaser.ManageLifetime(pRow)
                        comReleaser.ManageLifetime(pfeature)
                        ' A new group starts when either field differs from the previous row, so
                        ' two snapshots on the same day at different times get separate orders.
                        If pfeature.Value(siDateField) = sDate AndAlso pfeature.Value(siTimeField) = sTime Then
                            ' set draw order
                            pfeature.Value(pfeature.Fields.FindField("DrawOrder")) = iOrder
                        Else
                            ' get label
                            dLabels.Add(CStr(iOrder), StringDateTime(sDate, sTime, sAcres))
                            iOrder = iOrder + 1
                            sAcres = 0
                            ' set draw order
                            pfeature.Value(pfeature.Fields.FindField("DrawOrder")) = iOrder
                        End If
                        sDate = CStr(pfeature.Value(siDateField))
                        sTime = CStr(pfeature.Value(siTimeField))
                        ' Acres are added after the group test, so a row's area counts toward the
                        ' group it was just put in.
                        sAcres = sAcres + pfeature.Value(CInt(sAcresField))
                        ' save edit
                        pfeature.Store()
                        ' get next unsorted row
                        pRow = pCursorStart.NextRow
                        If pRow Is Nothing Then
                            Exit While
                        End If
                        pfeature = pFeatCls.GetFeature(pRow.OID)

                    End While
                    'set label for last value
                    dLabels.Add(CStr(iOrder), StringDateTime(sDate, sTime, sAcres))

                End Using
                ' The group count becomes the class count, which gives one colour per snapshot.
                CreateRenderer(pDoc, pFLayer, iOrder, dLabels)
                pFLayer = Nothing
                pCursorStart = Nothing
                pTable = Nothing

                ' make the new layer visible and refresh the screen
                pDoc.UpdateContents()
                pDoc.ActiveView.Refresh()
            Else
                MsgBox("There are currently no features in the " & ControlChars.CrLf & _
                    "Perimeter History layer.", MsgBoxStyle.Information, "Draw History")
            End If

        Catch ex As Exception
            LogError(ex.ToString)

        End Try
    End Sub

    ''' <summary>
    ''' An empty query filter counts every feature; a failed count is logged and treated as no
    ''' features.
    ''' </summary>
    Private Function HaveFeatures(ByRef pFeatCls As IFeatureClass) As Boolean
        Try
            Dim pFilter As IQueryFilter
            pFilter = New QueryFilterClass
            If pFeatCls.FeatureCount(pFilter) > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            LogError(ex.ToString)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The loop reads lClasses + 1 break values, using vBreakVals(0) as the lowest bound and each
    ''' following entry as a class's upper break.
    ''' </summary>
    Private Sub CreateRenderer(ByRef pMXDoc As IMxDocument, ByRef pFLayer As IFeatureLayer, _
        ByRef lClasses As Integer, ByRef dLabels As ListDictionary)
        Try
            Dim pFC As IFeatureClass = pFLayer.FeatureClass
            Dim pTable As ITable = CType(pFC, ITable)
            Dim pGFLayer As IGeoFeatureLayer = CType(pFLayer, IGeoFeatureLayer)
            Dim pClassify As IClassifyGEN = New NaturalBreaksClass()
            Dim pColorRamp As IMultiPartColorRamp
            Dim pEnumColors As IEnumColors
            Dim pHist As IHistogram
            Dim vBreaks As Object
            Dim vStat As Object
            Dim pClassBreaksRend As IClassBreaksRenderer
            Dim pSimpleFillSym As ISimpleFillSymbol
            Dim pMapLevel As IMapLevel
            Dim pTableHist As ITableHistogram
            Dim pCBUIProps As IClassBreaksUIProperties 'added 2 August 2011
            Dim vBreakVals As Object

            'use histogram interface to extract the data values
            pTableHist = New TableHistogramClass()
            ' The histogram supplies the DrawOrder values and their frequencies to the
            ' natural-breaks classifier.
            pHist = CType(pTableHist, IHistogram)

            'set table histogram properties
            pTableHist.Field = "DrawOrder"
            pTableHist.Table = pTable

            'calculate class breaks
            vStat = Nothing
            vBreaks = Nothing
            pHist.GetHistogram(vBreaks, vStat)
            pClassify.Classify(vBreaks, vStat, lClasses)

            'Create a new Classified Renderer
            pClassBreaksRend = New ClassBreaksRenderer
            vBreakVals = pClassify.ClassBreaks
            pClassBreaksRend.Field = "DrawOrder"
            pClassBreaksRend.BreakCount = lClasses
            pClassBreaksRend.SortClassesAscending = True

            pColorRamp = GetFillSymbol(pMXDoc)
            ' The ramp is stretched to exactly one colour per class, and pEnumColors then hands
            ' the colours out in class order.
            pColorRamp.Size = lClasses
            pColorRamp.CreateRamp(True)
            pEnumColors = pColorRamp.Colors
            pEnumColors.Reset()

            'Step through the remaining classes setting their symbol and assigning
            'values to break value array
            pCBUIProps = CType(pClassBreaksRend, IClassBreaksUIProperties)
            ' this allows the renderer to follow the color ramp that we assigned to it
            pCBUIProps.ColorRamp = "Custom"
            For lCount As Integer = 0 To lClasses - 1
                pCBUIProps.LowBreak(lCount) = CDbl(vBreakVals(lCount))
                pSimpleFillSym = New SimpleFillSymbol()
                pSimpleFillSym.Color = pEnumColors.Next
                pMapLevel = pSimpleFillSym
                ' Example with 3 classes: map levels 2, 1 and 0, so the earliest snapshot gets the
                ' highest level; the levels apply only because UseSymbolLevels is turned on below.
                pMapLevel.MapLevel = lClasses - 1 - lCount
                pClassBreaksRend.Symbol(lCount) = pSimpleFillSym
                pClassBreaksRend.Break(lCount) = CDbl(vBreakVals(lCount + 1))
                ' set label
                pClassBreaksRend.Label(lCount) = GetDictLabel(dLabels, CStr(vBreakVals(lCount + 1)))
            Next lCount
            ' added 20 June 2008
            pGFLayer.Renderer = CType(pClassBreaksRend, IFeatureRenderer)
            Dim pSymLevel As ISymbolLevels = CType(pGFLayer, ISymbolLevels)
            pSymLevel.UseSymbolLevels = True
            pGFLayer = Nothing
            pTable = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the Fire Progression 2 ramp from the Fire category of the FIMT style, or Nothing
    ''' when it is absent or the lookup fails; under Option Compare Text the name test ignores case.
    ''' </summary>
    Private Function GetFillSymbol(ByRef pDoc As IMxDocument) As IColorRamp
        ' get next fill symbol in the style
        Try
            Dim pColor As IColorRamp
            Dim pStyleGalleryItem As IStyleGalleryItem
            Dim pEnumStyleGalleryItem As IEnumStyleGalleryItem
            Dim pStyleGallery As IStyleGallery = pDoc.StyleGallery
            ' get the fill symbols
            pEnumStyleGalleryItem = pStyleGallery.Items("Color Ramps", ResourceFolder & "Styles\FIMT Fire Mapping.style", "Fire")
            pStyleGalleryItem = pEnumStyleGalleryItem.Next()
            pColor = Nothing
            While pStyleGalleryItem IsNot Nothing
                If pStyleGalleryItem.Name = "Fire Progression 2" Then
                    pColor = CType(pStyleGalleryItem.Item, IColorRamp)
                    Exit While
                Else
                    pStyleGalleryItem = pEnumStyleGalleryItem.Next
                End If
            End While
            Return pColor
        Catch ex As Exception
            LogError(ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs the same search as GetFillSymbol but only reports whether the ramp was found, so both
    ''' must change together if the style path or the ramp name changes.
    ''' </summary>
    Private Function StyleIsInstalled(ByRef pDoc As IMxDocument) As Boolean
        Try
            Dim pColor As IColorRamp = Nothing
            Dim pStyleGalleryItem As IStyleGalleryItem = Nothing
            Dim pEnumStyleGalleryItem As IEnumStyleGalleryItem
            Dim pStyleGallery As IStyleGallery = pDoc.StyleGallery
            ' get the fill symbols
            pEnumStyleGalleryItem = pStyleGallery.Items("Color Ramps", ResourceFolder & "Styles\FIMT Fire Mapping.style", "Fire")
            pStyleGalleryItem = pEnumStyleGalleryItem.Next()
            pColor = Nothing
            While pStyleGalleryItem IsNot Nothing
                If pStyleGalleryItem.Name = "Fire Progression 2" Then
                    pColor = CType(pStyleGalleryItem.Item, IColorRamp)
                    Exit While
                Else
                    pStyleGalleryItem = pEnumStyleGalleryItem.Next
                End If
            End While
            If pColor IsNot Nothing Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            LogError(ex.ToString)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Examples: date D, time "0830" and 15.6 acres give "D 08:30 - 16 acres"; time "083015" gives
    ''' "D 08:30:15". A time of any other length is appended unchanged, zero acres add no acres
    ''' text, and the final Trim drops the trailing space when the time is empty.
    ''' </summary>
    Private Function StringDateTime(ByVal sDate As String, ByVal sTime As String, ByVal sAcres As Double) As String
        Try
            Dim sLabel As String
            sLabel = sDate & " "
            If Len(sTime) = 4 Then
                sLabel = sLabel & Left(sTime, 2) & ":" & Right(sTime, 2)
            ElseIf Len(sTime) = 6 Then
                ' added 30 April 2009
                sLabel = sLabel & Left(sTime, 2) & ":" & Mid(sTime, 3, 2) & ":" & Right(sTime, 2)
            Else
                sLabel = sLabel & sTime
            End If
            If sAcres > 0 Then
                sLabel = sLabel & String.Format(" - {0:0} acres", sAcres)
            End If
            Return Trim(sLabel)
        Catch ex As Exception
            LogError(ex.ToString)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' A missing key gives an empty string, because the lookup yields Nothing and CStr turns that
    ''' into an empty string.
    ''' </summary>
    Private Function GetDictLabel(ByRef dLabels As ListDictionary, ByRef sKey As String) As String
        ' get the label with the key
        Try
            Dim sValue As String
            sValue = CStr(dLabels(sKey))
            Return sValue
        Catch ex As Exception
            LogError(ex.ToString)
            Return ""
        End Try
    End Function
End Class
