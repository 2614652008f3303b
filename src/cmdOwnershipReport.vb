' Builds a land-ownership breakdown of a fire perimeter as ArcMap command text. OnClick collects
' an ownership layer, a summary field and an output path from a dialog, then calls CompileRept.
' CompileRept clips the ownership polygons to the perimeter, adds and calculates acre and hectare
' fields, and summarizes them per owner with the Statistics tool. It then scales each owner's
' share to the perimeter totals that PerimeterAreaCalc reads, and the text goes to a report form.
' Enabled decides availability from the workspace and the perimeter layer, and m_application
' carries the ArcMap application into every step. Under Option Compare Text, every = comparison of
' strings in this file ignores case, including the layer-name and dataset-category checks.
Option Compare Text

Imports System.IO
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.AnalysisTools
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Display

''' <summary>
''' An ArcMap command. The framework calls OnCreate once with the application hook, polls Enabled to
''' grey the button, and calls OnClick when the user presses it.
''' </summary>
Public NotInheritable Class cmdOwnershipReport
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

    ''' <summary>
    ''' Set only in OnCreate and only from a non-null hook. Enabled, OnClick, CompileRept and
    ''' PerimeterAreaCalc all read the document, window handle and status bar through it.
    ''' </summary>
    Private m_application As IApplication

    ''' <summary>
    ''' Caption, message, tooltip and name are the texts and identifier the framework shows and
    ''' registers for this command.
    ''' </summary>
    Public Sub New()
        MyBase.m_caption = "Ownership Report"
        MyBase.m_message = "Generate a report of Land Ownership of the fire perimeter."
        MyBase.m_toolTip = "Ownership Report"
        MyBase.m_name = "FIMTReportingNET_cmdOwnershipReport"
        ' Any exception while forming the bitmap name is only written to the trace output under
        ' the category "Invalid Bitmap", so construction still completes.
        Try
            Dim bmpPath As String = Me.GetType.Name & ".bmp"
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    ''' <summary>
    ''' A non-IApplication hook makes CType throw here. A null hook leaves m_application Nothing and
    ''' m_enabled at the base default. Only an ArcMap (IMxApplication) host turns the command on.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not (hook Is Nothing) Then
            m_application = CType(hook, IApplication)
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each check runs only if the one before it passed: base enabled state, then a FIMT workspace,
    ''' then a FirePerimeter layer, then at least one feature in it. Any exception, such as a
    ''' Nothing layer-info object, makes the command disabled rather than failing the poll.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try
                Dim bRtn As Boolean = MyBase.Enabled

                'see if we have a workspace
                If bRtn Then
                    ' The shared flag g_HasFimtWorkSpace is refreshed every time the framework
                    ' polls, so other code reading it sees the result of the latest poll.
                    g_HasFimtWorkSpace = HasFimtWorkspace()
                    bRtn = g_HasFimtWorkSpace
                End If

                'look for incident layer
                If bRtn Then
                    Dim pLyrInfo As clsFIMTLayerInfo = GetFIMTLayerInfo(m_application, "FirePerimeter")
                    ' A located layer alone is not enough; LayerHasFeatures must also report
                    ' features, so an empty perimeter keeps the command disabled.
                    bRtn = Not (pLyrInfo.CurrentLayer Is Nothing)
                    If bRtn Then
                        bRtn = LayerHasFeatures(pLyrInfo.CurrentLayer)
                    End If
                End If

                Return bRtn
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs in this order: stop any edit session, take inputs from frmOwnerRept, build the report
    ''' with a changed cursor, then show it in frmReport. Errors are logged and the cursor and
    ''' progress animation are reset.
    ''' </summary>
    Public Overrides Sub OnClick()
        Try

            ' Editing is ended first so the geoprocessing tools below do not run against data
            ' still open in an edit session.
            If g_IsEditing Then
                Dim pCmd As New cmdStopEditIncident
                pCmd.StopEditing()
            End If

            Dim pActMap As IMxDocument
            pActMap = CType(m_application.Document, IMxDocument)

            Dim frmRept As New frmOwnerRept
            Dim sLayer As String = ""
            Dim sField As String = ""
            Dim sFCPath As String = ""
            Dim bGeoPr As Boolean
            Dim bAddToMap As Boolean
            ' The five dialog values are copied only when the user did not cancel; otherwise they
            ' keep their empty or False defaults.
            With frmRept
                .ActMap = pActMap.FocusMap
                .ShowDialog()
                If Not .Cancelled Then
                    sLayer = .OwnLayName
                    sField = .SumField
                    sFCPath = .OutPath
                    bGeoPr = .AddGeoPr
                    bAddToMap = .AddToMap
                End If
            End With
            ' Cancelled is checked again outside the With block so the form is disposed on both
            ' paths, and the cancelled path leaves before any processing.
            If frmRept.Cancelled Then
                frmRept.Dispose()
                Exit Sub
            End If
            frmRept.Dispose()

            ' The cursor is changed for the duration of CompileRept. DoEvents lets the change
            ' paint before the long, blocking work starts.
            Dim pCursor As IMouseCursor = New MouseCursor
            pCursor.SetCursor(2)
            Application.DoEvents()

            Dim sRept As String
            sRept = CompileRept(sLayer, sField, sFCPath, bGeoPr, bAddToMap)

            pCursor.SetCursor(0)
            Application.DoEvents()

            ' The incident details are fetched again here only to give frmReport its header
            ' information alongside the finished text.
            Dim pIncident As IIncidentInfo = GetIncidentInfo()

            Using frmR As New frmReport(pIncident, sRept, "Ownership Report")
                frmR.ShowDialog()
            End Using
        Catch ex As Exception
            ' Logging comes first; the status-bar animation and cursor are then reset so the UI
            ' does not stay in its busy state after a failure.
            LogError(ex.ToString)
            Me.m_application.StatusBar.PlayProgressAnimation(False)
            Dim pMouseCursor As IMouseCursor = New MouseCursor
            pMouseCursor.SetCursor(0)
        End Try

    End Sub

    ''' <summary>
    ''' Returns a finished report, a short message on an early stop, or an error text; failures
    ''' inside the Try come back as text instead of exceptions. sField is ByRef, so truncating it
    ''' for shapefiles also changes the caller's variable.
    ''' </summary>
    Private Function CompileRept( _
                        ByRef sLayer As String, _
                        ByRef sField As String, _
                        ByRef sFCPath As String, _
                        ByRef bGeoPr As Boolean, _
                        ByVal addToMap As Boolean) As String
        Dim bContinue As Boolean
        Dim sRept As String
        Dim GP As ESRI.ArcGIS.Geoprocessor.Geoprocessor

        Dim pTrackCancel As ITrackCancel

        Dim pProgDlgFact As IProgressDialogFactory
        Dim pProgressDlg As IProgressDialog2
        Dim pStepProg As IStepProgressor

        ' The cancel tracker is passed to every GP.Execute, so pressing Cancel in this dialog
        ' makes pTrackCancel.Continue() return False; that is checked after each tool. The bar
        ' runs from 0 to 10 in steps of 1, and the code steps it five times.
        pTrackCancel = New CancelTracker
        pProgDlgFact = New ProgressDialogFactory
        pProgressDlg = pProgDlgFact.Create(pTrackCancel, m_application.hWnd)
        pProgressDlg.CancelEnabled = True
        pProgressDlg.Description = "Please Wait..."
        pProgressDlg.Title = "Geoprocessing"
        pProgressDlg.Animation = esriProgressAnimationTypes.esriDownloadFile
        pStepProg = CType(pProgressDlg, IStepProgressor)
        pStepProg.MinRange = 0
        pStepProg.MaxRange = 10
        pStepProg.StepValue = 1
        pStepProg.Message = "Initializing GeoProcessor..."
        pStepProg.Step()
        Application.DoEvents()

        GP = New ESRI.ArcGIS.Geoprocessor.Geoprocessor
        Dim sGPMsg As String = ""

        Try
            bContinue = True

            Dim sMsg As String

            Application.DoEvents()

            Dim pIncident As IIncidentInfo = GetIncidentInfo()

            ' The unit id and incident number are joined with no separator, so unit "ABC" and
            ' number "0012" print as "(ABC0012)". The timestamp uses the full date/time pattern
            ' "F" in the current culture.
            sMsg = "FIRE OWNERSHIP REPORT: " & pIncident.IncidentName & " (" & pIncident.IncidentUnitId & pIncident.IncidentNumber & ") " & vbNewLine
            sMsg = sMsg & "     " & Now.ToString("F") & vbNewLine & vbNewLine
            sMsg = sMsg & New String("-"c, 40) & vbNewLine & vbNewLine

            'Get the Active Map
            Dim pDoc As IMxDocument
            pDoc = CType(m_application.Document, IMxDocument)
            Dim pMap As IMap
            pMap = pDoc.FocusMap

            Dim pPerimLyr As IFeatureLayer = Nothing
            ' This perimeter layer becomes the clip feature. If FindFIMTLayer returns Nothing, the
            ' property chain on the next line throws and the outer Catch returns the error report.
            pPerimLyr = FindFIMTLayer(pMap, "FirePolygon", pIncident.IncidentWorkspace)
            Dim sPerim As String = pPerimLyr.FeatureClass.FeatureDataset.Workspace.PathName & "\" & pPerimLyr.FeatureClass.FeatureDataset.Name & "\" & pPerimLyr.Name
            Dim sFind As String
            Dim pFL As IFeatureLayer = Nothing
            sFind = sLayer
            ' GetFeatureLayer matches the chosen layer by name. With no match, a one-line message
            ' is returned before any tool runs, and the Finally block still hides the progress
            ' dialog.
            pFL = GetFeatureLayer(pMap, sFind)
            If pFL Is Nothing Then
                sMsg = sMsg & "The Input Layer (" & sLayer & ") was not found."
                CompileRept = sMsg
                Try
                    GP = Nothing
                Catch
                End Try
                Exit Function
            End If

            'Don't ask to overwrite output
            GP.OverwriteOutput = True
            ' The geoprocessor's AddOutputsToMap setting is saved so it can be restored on the
            ' success path. While the tools run, their outputs are kept off the map and out of
            ' temporary layers; adding the clip is handled explicitly at the end.
            Dim bDump As Boolean
            bDump = GP.AddOutputsToMap
            GP.AddOutputsToMap = False
            GP.TemporaryMapLayers = False

            Dim pMapSR As ISpatialReference
            pMapSR = pMap.SpatialReference
            ' Every tool output is written in the incident's coordinate system, identified by its
            ' factory code.
            GP.SetEnvironmentValue("outputCoordinateSystem", pIncident.IncidentSpatialRef.FactoryCode)

            Dim pPrjCoor As IProjectedCoordinateSystem
            Dim pLnrUnit As ILinearUnit
            Dim dcoUnits As Double
            Dim dcoUnitsSq As Double
            ' Only a projected map coordinate system lets the report continue. Any other kind ends
            ' it with an explanatory message before any tool has run.
            If TypeOf pMapSR Is ProjectedCoordinateSystem Then
                pPrjCoor = CType(pMapSR, IProjectedCoordinateSystem)
                pLnrUnit = pPrjCoor.CoordinateUnit
                dcoUnits = pLnrUnit.MetersPerUnit
                dcoUnitsSq = dcoUnits * dcoUnits
            Else

                sMsg = sMsg & "The Incident must be set to a projected" & vbNewLine & _
                                    "coordinate system to calculate Acres" & vbNewLine & _
                                    "and Hectares correctly."
                CompileRept = sMsg
                Try
                    pFL = Nothing
                    pDoc = Nothing
                    pMap = Nothing
                    pPerimLyr = Nothing
                    GP = Nothing
                Catch
                End Try
                Exit Function
            End If

            ' sGPMsg collects the messages of each successful step. It is appended to the report
            ' only when the user asked for it, and is always included in the error text.
            sGPMsg = sGPMsg & vbNewLine & vbNewLine & "GEOPROCESSOR MESSAGES:" & vbNewLine & vbNewLine

            sGPMsg = sGPMsg & GetGeoProcMsg(GP)

            'Clip the Selected Feature Layer
            Dim pClipTool As New ESRI.ArcGIS.AnalysisTools.Clip
            ' The ownership polygons are cut to the perimeter shape. OverwriteOutput was set
            ' above, so an existing dataset at sFCPath is replaced.
            With pClipTool
                .in_features = pFL
                .clip_features = pPerimLyr
                .out_feature_class = sFCPath
            End With

            Dim pGPResult As IGeoProcessorResult = Nothing
            Dim vRtn As Object

            pGPResult = CType(GP.Execute(pClipTool, pTrackCancel), IGeoProcessorResult)

            ' Cancellation is checked before the job status, so a run the user stopped is reported
            ' as cancelled rather than as a failed clip.
            bContinue = pTrackCancel.Continue()
            If Not bContinue Then
                sMsg = sMsg & "The report was cancelled." & vbNewLine
                sMsg = sMsg & GetGeoProcMsg(GP)
                CompileRept = sMsg
                Try
                    GP = Nothing
                Catch
                End Try
                Exit Function
            End If

            If pGPResult.Status <> esriJobStatus.esriJobSucceeded Then
                sMsg = sMsg & "Failed to run the ownership clip." & vbNewLine
                sMsg = sMsg & GetGeoProcMsg(GP)
                CompileRept = sMsg
                Try
                    GP = Nothing
                Catch
                End Try
                Exit Function
            Else
                sGPMsg = sGPMsg & GetGeoProcMsg(GP)
            End If
            pStepProg.Step()
            pStepProg.Message = "Clipping ownership..."
            Application.DoEvents()

            'Run Add Field
            Dim sName As String
            ' Keeps the text after the last backslash: "C:\work\fire.gdb\own_clip" gives
            ' "own_clip", and "C:\work\own.shp" gives "own.shp". A path with no backslash is kept
            ' whole, because InStrRev returns 0.
            sName = Right(sFCPath, Len(sFCPath) - InStrRev(sFCPath, "\"))

            Dim pFCOut As IGPValue
            ' The clip output's path is reopened as a FeatureClass. That same object is the input
            ' to the field tools, the statistics tool, and the optional map layer at the end.
            pFCOut = pGPResult.GetOutput(0)

            Dim pFC As FeatureClass
            pFC = CType(GP.Open(pFCOut.GetAsText), FeatureClass)

            ' Two double fields, ClipAc and ClipHa, hold the clipped area of each polygon. For
            ' these steps only cancellation is checked, not the tool status.
            Dim pAddFieldAc As New AddField
            pAddFieldAc.in_table = pFC
            pAddFieldAc.field_name = "ClipAc"
            pAddFieldAc.field_type = "Double"

            vRtn = GP.Execute(pAddFieldAc, pTrackCancel)
            bContinue = pTrackCancel.Continue()
            If Not bContinue Then
                sMsg = sMsg & "The report was cancelled." & vbNewLine
                sMsg = sMsg & GetGeoProcMsg(GP)
                CompileRept = sMsg
                Try
                    GP = Nothing
                Catch
                End Try
                Exit Function
            Else
                sGPMsg = sGPMsg & GetGeoProcMsg(GP)
            End If
            pStepProg.Message = "Calculating fields..."
            pStepProg.Step()
            Application.DoEvents()

            Dim pAddFieldHa As New AddField
            pAddFieldHa.in_table = pFC
            pAddFieldHa.field_name = "ClipHa"
            pAddFieldHa.field_type = "Double"

            vRtn = GP.Execute(pAddFieldHa, pTrackCancel)
            bContinue = pTrackCancel.Continue()
            If Not bContinue Then
                sMsg = sMsg & "The report was cancelled." & vbNewLine
                sMsg = sMsg & GetGeoProcMsg(GP)
                CompileRept = sMsg
                Try
                    GP = Nothing
                Catch
                End Try
                Exit Function
            Else
                sGPMsg = sGPMsg & GetGeoProcMsg(GP)
            End If
            Application.DoEvents()

            'Run Calculate Field to calculate the area in Acres
            Dim pCalcFieldAc As New CalculateField
            ' The Python geometry token !shape.area@acres! converts each polygon's area to acres
            ' whatever the coordinate units are, so the linear-unit values computed above are not
            ' needed for it.
            With pCalcFieldAc
                .in_table = pFC
                .field = "ClipAc"
                .expression = "!shape.area@acres!"
                .expression_type = "PYTHON"
            End With

            vRtn = GP.Execute(pCalcFieldAc, pTrackCancel)

            sGPMsg = sGPMsg & GetGeoProcMsg(GP)

            bContinue = pTrackCancel.Continue()
            If Not bContinue Then
                sMsg = sMsg & "The report was cancelled." & vbNewLine
                sMsg = sMsg & GetGeoProcMsg(GP)
                CompileRept = sMsg
                Try
                    GP = Nothing
                Catch
                End Try
                Exit Function
            End If
            pStepProg.Step()
            pStepProg.Message = "Summarizing ownership..."
            Application.DoEvents()

            'Run Calculate Field to calculate the area in Hectares
            Dim pCalcFieldHa As New CalculateField
            ' Hectares are calculated the same way into ClipHa, giving the statistics step both
            ' sums to total per owner.
            With pCalcFieldHa
                .in_table = pFC
                .field = "ClipHa"
                .expression = "!shape.area@hectares!"
                .expression_type = "PYTHON"
            End With

            vRtn = GP.Execute(pCalcFieldHa, pTrackCancel)

            sGPMsg = sGPMsg & GetGeoProcMsg(GP)

            bContinue = pTrackCancel.Continue()
            If Not bContinue Then
                sMsg = sMsg & "The report was cancelled." & vbNewLine
                sMsg = sMsg & GetGeoProcMsg(GP)
                CompileRept = sMsg
                Try
                    GP = Nothing
                Catch
                End Try
                Exit Function
            End If
            Application.DoEvents()

            'Setup Statistics and get the output location
            Dim pDS As IDataset
            ' The category text decides the output naming. The comparison ignores case because of
            ' Option Compare Text.
            pDS = CType(pFC, IDataset)
            Dim oWks As Object
            oWks = pDS.Workspace.PathName
            Dim sOut As String
            ' dBASE field names hold at most 10 characters, so the summary field is cut to match
            ' the shapefile's stored name. For example, "own.shp" yields "own_sum.dbf" in the same
            ' folder; any other category yields "own_clip_sum" in the same workspace.
            If pDS.Category = "Shapefile Feature Class" Then
                sField = Left(sField, 10)
                sOut = sName
                sOut = sOut.Replace(".shp", "") & "_sum.dbf"
            Else
                sOut = sName & "_sum"
            End If

            'Run the Statistics Command (Summarize)
            Dim pStats As New Statistics
            ' Statistics writes one row per distinct value of the case field, with summed columns
            ' that are read back below as Sum_ClipAc and Sum_ClipHa.
            With pStats
                .in_table = pFC
                .out_table = oWks & "\" & sOut
                .case_field = sField
                .statistics_fields = "ClipAc SUM;ClipHa SUM"
            End With

            Dim pGPStats As IGeoProcessorResult = Nothing
            pGPStats = CType(GP.Execute(pStats, pTrackCancel), IGeoProcessorResult)

            bContinue = pTrackCancel.Continue()
            If Not bContinue Then
                sMsg = sMsg & "The report was cancelled." & vbNewLine
                sMsg = sMsg & GetGeoProcMsg(GP)
                CompileRept = sMsg
                Try
                    GP = Nothing
                Catch
                End Try
                Exit Function
            End If
            If pGPStats.Status <> esriJobStatus.esriJobSucceeded Then
                sMsg = sMsg & "Failed to run Statistics." & vbNewLine
                sMsg = sMsg & GetGeoProcMsg(GP)
                CompileRept = sMsg
                Try
                    GP = Nothing
                Catch
                End Try
                Exit Function
            End If

            sGPMsg = sGPMsg & GetGeoProcMsg(GP)
            pStepProg.Step()
            Application.DoEvents()

            Dim pTb As ITable = Nothing
            Dim pCursor As ICursor = Nothing
            Dim dbTot As Object
            Dim dbTotHa As Double
            ' pFCOut is reused to hold the path of the statistics table rather than the clip
            ' output.
            pFCOut = pGPStats.GetOutput(0)
            ' Cursors and rows registered with the ComReleaser are released when the Using block
            ' ends, which frees their COM references before the map is touched.
            Using comReleaser As New ComReleaser
                pTb = CType(GP.Open(pFCOut.GetAsText), ITable)
                If pTb IsNot Nothing Then
                    comReleaser.ManageLifetime(pTb)
                End If
                Dim iFlds As Short = CType(pTb.Fields.FieldCount, Short)
                Dim pFld As IField
                Dim pFldEd As IFieldEdit2
                ' Three double fields are added straight to the summary table. PerTotal holds the
                ' percent share, and FimtAc and FimtHa hold that share applied to the perimeter
                ' totals.
                pFld = New Field
                pFldEd = CType(pFld, IFieldEdit2)
                With pFldEd
                    .Name = "PerTotal"
                    .Type = esriFieldType.esriFieldTypeDouble
                End With
                pTb.AddField(pFld)
                pFld = New Field
                pFldEd = CType(pFld, IFieldEdit2)
                With pFldEd
                    .Name = "FimtAc"
                    .Type = esriFieldType.esriFieldTypeDouble
                End With
                pTb.AddField(pFld)
                pFld = New Field
                pFldEd = CType(pFld, IFieldEdit2)
                With pFldEd
                    .Name = "FimtHa"
                    .Type = esriFieldType.esriFieldTypeDouble
                End With
                pTb.AddField(pFld)

                Application.DoEvents()

                Dim bStarted As Boolean = False
                ' The first pass, with a recycling cursor, only reads rows, summing the clipped
                ' acres and hectares over all owners to form the denominators used below.
                pCursor = pTb.Search(Nothing, True)
                If pCursor IsNot Nothing Then
                    comReleaser.ManageLifetime(pCursor)
                End If
                Dim pRow As IRow = pCursor.NextRow
                Dim pTotSum As Object = 0
                Dim pTotSumHa As Double = 0
                Do Until pRow Is Nothing
                    If Not bStarted Then
                        bStarted = True
                        comReleaser.ManageLifetime(pRow)
                    End If
                    pTotSum = pTotSum + pRow.Value(pRow.Fields.FindField("Sum_ClipAc"))
                    pTotSumHa = pTotSumHa + CDbl(pRow.Value(pRow.Fields.FindField("Sum_ClipHa")))
                    pRow = pCursor.NextRow
                Loop

                ' PerimeterAreaCalc returns "acres,hectares". If it returns an empty string,
                ' pArea(0) is empty, Double.Parse throws, and the outer Catch returns the error report.
                Dim sArea As String = PerimeterAreaCalc()
                Dim pArea() As String = sArea.Split(","c)

                ' The second pass needs a non-recycling cursor (False) because every row is edited
                ' and written back with Store.
                pCursor = pTb.Search(Nothing, False)
                If pCursor IsNot Nothing Then
                    comReleaser.ManageLifetime(pCursor)
                End If
                bStarted = False
                pRow = pCursor.NextRow
                Do Until pRow Is Nothing
                    If Not bStarted Then
                        bStarted = True
                        comReleaser.ManageLifetime(pRow)
                    End If
                    ' Two owners with 300 and 100 clipped acres give pTotSum = 400 and shares of
                    ' 0.75 and 0.25, so PerTotal becomes 75 and 25. With perimeter AutoAcres
                    ' totalling 420, FimtAc becomes 315 and 105. Clipped geometry thus supplies
                    ' only the proportions, and the acre figures follow the perimeter's recorded
                    ' totals.
                    Dim dbPer As Double = CDbl(pRow.Value(pRow.Fields.FindField("Sum_ClipAc")) / pTotSum)
                    Dim dbPerHa As Double = CDbl(pRow.Value(pRow.Fields.FindField("Sum_ClipHa")) / pTotSumHa)
                    pRow.Value(pRow.Fields.FindField("PerTotal")) = dbPer * 100
                    ' pArea(0) is acres and pArea(1) is hectares. Both are parsed with the
                    ' invariant culture to match how PerimeterAreaCalc formatted them.
                    pRow.Value(pRow.Fields.FindField("FimtAc")) = dbPer * Double.Parse(pArea(0), System.Globalization.CultureInfo.InvariantCulture)
                    pRow.Value(pRow.Fields.FindField("FimtHa")) = dbPerHa * Double.Parse(pArea(1), System.Globalization.CultureInfo.InvariantCulture)
                    pRow.Store()
                    pRow = pCursor.NextRow
                Loop

                dbTot = 0
                dbTotHa = 0
                ' The third pass writes one block per owner. FormatNumber shows a leading zero, no
                ' parentheses for negatives and digit grouping in the current culture, with 2
                ' decimals for acres and 3 for hectares.
                pCursor = pTb.Search(Nothing, True)
                If pCursor IsNot Nothing Then
                    comReleaser.ManageLifetime(pCursor)
                End If
                bStarted = False
                pRow = pCursor.NextRow

                Do Until pRow Is Nothing
                    If Not bStarted Then
                        bStarted = True
                        comReleaser.ManageLifetime(pRow)
                    End If
                    sMsg = sMsg & "OWNERSHIP CODE = " & pRow.Value(pRow.Fields.FindField(sField)) & vbNewLine & vbNewLine
                    ' The totals add up the scaled FimtAc and FimtHa values. Because the shares
                    ' sum to one, these totals match the perimeter's recorded acres and hectares
                    ' apart from rounding.
                    dbTot = dbTot + pRow.Value(pRow.Fields.FindField("FimtAc"))
                    sMsg = sMsg & "     ACRES = " & FormatNumber(pRow.Value(pRow.Fields.FindField("FimtAc")), 2, TriState.True, TriState.False, TriState.True) & vbNewLine
                    dbTotHa = dbTotHa + CDbl(pRow.Value(pRow.Fields.FindField("FimtHa")))
                    sMsg = sMsg & "     HECTARES = " & FormatNumber(pRow.Value(pRow.Fields.FindField("FimtHa")), 3, TriState.True, TriState.False, TriState.True) & vbNewLine
                    sMsg = sMsg & "     Percent Total = " & FormatNumber(pRow.Value(pRow.Fields.FindField("PerTotal")), 2, TriState.True, TriState.False, TriState.True) & vbNewLine & vbNewLine
                    pRow = pCursor.NextRow
                Loop
            End Using

            sMsg = sMsg & "AREA TOTALS" & vbNewLine & vbNewLine
            sMsg = sMsg & "     ACRES = " & FormatNumber(dbTot, 2, TriState.True, TriState.False, TriState.True) & vbNewLine
            sMsg = sMsg & "     HECTARES = " & FormatNumber(dbTotHa, 3, TriState.True, TriState.False, TriState.True) & vbNewLine & vbNewLine
            sMsg = sMsg & New String("-"c, 40) & vbNewLine & vbNewLine

            ' On the success path the dialog is hidden and pProgressDlg is set to Nothing below,
            ' so the Finally block does not hide it again.
            pProgressDlg.HideDialog()
            m_application.StatusBar.Message(0) = "Completed ownership report..."
            Application.DoEvents()

            pCursor = Nothing
            pTb = Nothing
            pProgDlgFact = Nothing
            pProgressDlg = Nothing
            pStepProg = Nothing
            pTrackCancel = Nothing
            pGPStats = Nothing
            pGPResult = Nothing
            pPerimLyr = Nothing
            pFL = Nothing

            ' The geoprocessor setting saved earlier is restored only here; the early exits and
            ' the Catch path leave it unchanged.
            GP.AddOutputsToMap = bDump
            GP = Nothing

            If bGeoPr Then
                sMsg = sMsg & sGPMsg
            End If

            ' The clipped feature class is added to the focus map under the name taken from the
            ' output path, since the geoprocessor itself was told not to add outputs.
            If addToMap Then
                Dim pFLNew As IFeatureLayer = New FeatureLayer
                pFLNew.FeatureClass = pFC
                pFLNew.Name = sName
                My.ArcMap.Document.FocusMap.AddLayer(pFLNew)
            End If

            CompileRept = sMsg

        Catch ex As Exception

            ' The error text combines the messages collected from the successful steps, the
            ' geoprocessor's current messages and the full exception. The user sees where
            ' processing stopped.
            pProgressDlg.HideDialog()
            pTrackCancel = Nothing
            pStepProg = Nothing
            pProgressDlg = Nothing

            m_application.StatusBar.Message(0) = "Error running ownership report..."
            Application.DoEvents()

            Dim sErr As String = "------------------ GEOPROCESSOR ERROR --------------------" & vbNewLine & vbNewLine
            sErr = sErr & "Please try the command again. If it doesn't work, check your input layers." & vbNewLine & vbNewLine
            sErr = sErr & sGPMsg & GetGeoProcMsg(GP) & vbNewLine & vbNewLine & ex.ToString
            CompileRept = sErr
            GP = Nothing

        Finally
            ' Finally also runs after every early Exit Function inside the Try, so each of those
            ' exits still closes the progress dialog.
            If pProgressDlg IsNot Nothing Then
                pProgressDlg.HideDialog()
            End If
        End Try

    End Function

    ''' <summary>
    ''' The UID filter with recursion True makes Layers enumerate matching layers inside group
    ''' layers as well. The first FeatureLayer whose name equals sLayer, ignoring case, is returned;
    ''' with no match or on an error the result is Nothing.
    ''' </summary>
    Private Function GetFeatureLayer(ByRef pMap As IMap, ByRef sLayer As String) As IFeatureLayer
        Try
            Dim pLayer As ILayer = Nothing
            Dim pFeatureLayer As IFeatureLayer = Nothing
            Dim pUID As UID = New UIDClass
            pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"

            Dim pEnumLayer As IEnumLayer
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()
            pLayer = pEnumLayer.Next
            pFeatureLayer = Nothing
            Do Until pLayer Is Nothing
                If TypeOf pLayer Is FeatureLayer Then
                    If pLayer.Name = sLayer Then
                        pFeatureLayer = CType(pLayer, IFeatureLayer)
                        Exit Do
                    End If
                End If
                pLayer = pEnumLayer.Next
            Loop
            GetFeatureLayer = pFeatureLayer
        Catch ex As Exception
            LogError(ex.ToString)
            GetFeatureLayer = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Tables are walked in index order and the loop stops at the first one whose name equals sTab,
    ''' ignoring case. With no standalone tables in the map the result is Nothing.
    ''' </summary>
    Private Function GetStandaloneTable(ByRef pMap As IMap, ByRef sTab As String) As IStandaloneTable
        Try
            Dim pStTabCont As IStandaloneTableCollection
            pStTabCont = CType(pMap, IStandaloneTableCollection)

            Dim pStandaloneTable As IStandaloneTable = Nothing
            Dim iTab As Integer
            For iTab = 0 To pStTabCont.StandaloneTableCount - 1
                pStandaloneTable = pStTabCont.StandaloneTable(iTab)
                If pStandaloneTable.Name = sTab Then
                    Exit For
                End If
            Next

            GetStandaloneTable = pStandaloneTable
        Catch ex As Exception
            LogError(ex.ToString)
            GetStandaloneTable = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Every message currently held by the geoprocessor is put on its own line, followed by two
    ''' blank lines. Any exception, including a Nothing geoprocessor, is logged and an empty string
    ''' is returned.
    ''' </summary>
    Private Function GetGeoProcMsg(ByRef GP As ESRI.ArcGIS.Geoprocessor.Geoprocessor) As String
        Try
            Dim iMsg As Integer
            GetGeoProcMsg = ""
            For iMsg = 0 To GP.MessageCount - 1
                GetGeoProcMsg = GetGeoProcMsg & GP.GetMessage(iMsg) & vbNewLine
            Next

            GetGeoProcMsg = GetGeoProcMsg & vbNewLine & vbNewLine
        Catch ex As Exception
            LogError(ex.ToString)
            GetGeoProcMsg = ""
        End Try

    End Function

    ''' <summary>
    ''' Sums the AutoAcres and AutoHectares attributes of every row in the FirePerimeter feature
    ''' class, because the empty QueryFilter selects all rows. Acres 1250.5 and hectares 506.07
    ''' return "1250.5,506.07" in the invariant culture. A missing layer or any error returns "".
    ''' </summary>
    Private Function PerimeterAreaCalc() As String
        Try

            Dim pFC As IFeatureClass
            Dim pFL As IFeatureLayer = Nothing
            Dim lyrInfo As clsFIMTLayerInfo = GetFIMTLayerInfo(CType(m_application, IMxApplication), "FirePerimeter")
            pFL = lyrInfo.CurrentLayer
            If pFL Is Nothing Then
                Return ""
            End If

            pFC = pFL.FeatureClass
            pFL = Nothing

            Dim pTB As ITable = Nothing
            Dim pCur As ICursor = Nothing
            pTB = CType(pFC, ITable)
            Dim qf As IQueryFilter = New QueryFilter
            Dim tot As Double
            Dim totHa As Double
            Dim rtnVal As String = ""
            Dim bStarted As Boolean = False

            Using comReleaser As New ComReleaser
                pCur = pTB.Search(qf, True)
                If pCur IsNot Nothing Then
                    comReleaser.ManageLifetime(pCur)
                End If
                Dim pRow As IRow = pCur.NextRow
                ' The field indexes come from the first row. An empty class leaves pRow Nothing so
                ' this line throws, and a missing field gives index -1 so reading it throws; both
                ' end in the Catch and return "".
                Dim indx As Integer = pRow.Fields.FindField("AutoAcres")
                Dim indxHa As Integer = pRow.Fields.FindField("AutoHectares")
                Do Until pRow Is Nothing
                    If Not bStarted Then
                        bStarted = True
                        comReleaser.ManageLifetime(pRow)
                    End If
                    ' Null area values count as zero, so features without recorded acres or
                    ' hectares do not stop the total.
                    tot = tot + CDbl(IIf(IsDBNull(pRow.Value(indx)), 0, pRow.Value(indx)))
                    totHa = totHa + CDbl(IIf(IsDBNull(pRow.Value(indxHa)), 0, pRow.Value(indxHa)))
                    pRow = pCur.NextRow
                Loop
            End Using

            pCur = Nothing
            pTB = Nothing

            rtnVal = tot.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & totHa.ToString(System.Globalization.CultureInfo.InvariantCulture)

            Return rtnVal
        Catch ex As Exception
            LogError(ex.ToString)
            Return ""
        End Try
    End Function
End Class
