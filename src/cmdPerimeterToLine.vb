' Implements an ArcMap command that copies each selected fire perimeter polygon into a polyline
' layer the user chooses, carrying over its label, metadata and unit assignment. Enabled requires
' an edit session, a FIMT workspace and at least one selected feature in the FirePerimeter layer.
' OnClick collects the candidate editable polyline layers, shows a picker dialog, and passes the
' perimeter layer and the chosen target to PerimeterToLine. PerimeterToLine creates the lines
' through FirePerimeterToSectorSet and writes every new feature inside one edit operation.
' OnCreate must run first, because the other members read the application references it stores.
Option Compare Text
Option Explicit On


Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Editor

Public NotInheritable Class cmdPerimeterToLine
    Inherits BaseCommand

    ' #######################################################################################################################
    '   Name: CmdPerimeterToLine
    '   Purpose: Toolbar implementation of Perimeter To Line
    '   Current History: 05/04/2004 - Created
    '   Change History: 02-25-2005 - NAD83 Testing
    '
    ' ############################################ START OF TOOL CODE #######################################################
    Const TOOL_NAME As String = "Convert Perimeter to Line"
    ''' <summary>
    ''' Passed to the base class as the command's message text, while TOOL_NAME serves as caption,
    ''' tooltip and message-box title.
    ''' </summary>
    Const TOOL_MSG As String = "Convert the selected FIMT fire perimeter polygon to a line feature."

    ''' <summary>
    ''' Both fields hold the same hook object under two interfaces. The members shown here read only
    ''' mpApp.
    ''' </summary>
    Private mpApp As IApplication
    Private m_pMxApp As IMxApplication

    Public Sub New()

        MyBase.m_caption = TOOL_NAME
        MyBase.m_message = TOOL_MSG
        MyBase.m_toolTip = TOOL_NAME
        MyBase.m_name = "FIMTEditingNET_PerimToLine"

        Try
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Convert Perimeter to Line Invalid Bitmap")
        End Try

    End Sub

    ''' <summary>
    ''' Any nonzero selection count enables the button, because PerimeterToLine converts every
    ''' selected perimeter, not just the first. LayerHasFeatures is checked first, so an empty layer
    ''' disables the command before its selection is counted.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try
                Dim bEnable As Boolean
                Dim pFIMTPerimInfo As clsFIMTLayerInfo

                bEnable = True

                If bEnable = True Then bEnable = EditInProgress(mpApp)

                If bEnable = True Then bEnable = HasFimtWorkspace()

                If bEnable = True Then
                    pFIMTPerimInfo = GetFIMTLayerInfo(mpApp, "FirePerimeter")

                    ' Returns early because CurrentLayer would otherwise be read from Nothing.
                    If pFIMTPerimInfo Is Nothing Then Return False

                    If bEnable = True Then bEnable = LayerHasFeatures(pFIMTPerimInfo.CurrentLayer)
                    If bEnable = True Then bEnable = (LayerSelectionCount(pFIMTPerimInfo.CurrentLayer) <> 0)
                End If

                pFIMTPerimInfo = Nothing

                Return bEnable

            Catch ex As Exception
                LogError(ex.ToString)
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The hook is cast first to IApplication and then to IMxApplication. If either implicit
    ''' conversion fails, the error is only logged and the remaining field stays Nothing.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then

            ' Further disabled via overriden Enabled() property in this class
            If TypeOf (hook) Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If

        End If
        Try
            mpApp = hook
            m_pMxApp = mpApp
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Protected Overrides Sub Finalize()
        Try
            mpApp = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the list of target layers before asking for the perimeter layer, so the user is told
    ''' there are no polyline layers without any perimeter lookup taking place. The perimeter layer
    ''' is read only after the dialog is confirmed.
    ''' </summary>
    Public Overrides Sub OnClick()

        Try

            Dim Cancelled As Boolean = False
            Dim nFeaLayers As Short
            nFeaLayers = 0
            Dim pUID As ESRI.ArcGIS.esriSystem.UID
            Dim pEnumLayer As ESRI.ArcGIS.Carto.IEnumLayer
            Dim pMXDoc As IMxDocument
            Dim pFeaLayer As IFeatureLayer = Nothing
            Dim pFIMTPerimInfo As clsFIMTLayerInfo
            Dim pFeaLayerCol As New Collection
            Dim pFeaClass As IFeatureClass
            Dim pLineFeatLayer As IFeatureLayer
            Dim pMap As IMap
            Dim pDlgPerim2Line As frmPerimeterToLine

            pUID = New UIDClass
            pMXDoc = mpApp.Document
            pMap = pMXDoc.FocusMap

            'Enumerate all feature layers.  This fixes bug 3007526.
            Dim pPerimFeaLayer As IFeatureLayer = Nothing
            ' Map.Layers returns only layers matching the interface this UID names. Passing True
            ' also makes the enumeration descend into group layers.
            pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"

            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()
            pFeaLayer = pEnumLayer.Next
            While Not pFeaLayer Is Nothing
                'Build list of editable polyline layers
                pFeaClass = pFeaLayer.FeatureClass
                ' A layer is offered only if its class exists, stores polylines and is editable,
                ' and its name neither starts with Hist_ nor equals PerimeterSector. Both name
                ' tests ignore case.
                If Not pFeaClass Is Nothing AndAlso pFeaClass.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline Then
                    If LayerIsEditable(pFeaLayer) Then
                        If Not pFeaLayer.Name.StartsWith("Hist_", System.StringComparison.OrdinalIgnoreCase) Then
                            If Not pFeaLayer.Name.Equals("PerimeterSector", System.StringComparison.OrdinalIgnoreCase) Then
                                ' Keys are the running count as text ("0", "1", ...), so two
                                ' layers with the same name never collide as Collection keys.
                                pFeaLayerCol.Add(pFeaLayer, CStr(nFeaLayers))
                                nFeaLayers = CShort(nFeaLayers + 1)
                            End If
                        End If
                    End If
                End If
                pFeaLayer = pEnumLayer.Next
            End While

            pPerimFeaLayer = Nothing

            'Let the user select the line feature layer to push to.
            If pFeaLayerCol.Count > 0 Then
                pDlgPerim2Line = New frmPerimeterToLine
                With pDlgPerim2Line
                    .LoadFeaLayers(pFeaLayerCol)
                    .ShowDialog()
                    ' Cancelled is copied from the form before the form is closed and disposed
                    ' below.
                    Cancelled = .Cancelled
                    If Not Cancelled Then
                        pLineFeatLayer = .SelectedLineLayer
                        pFIMTPerimInfo = GetFIMTLayerInfo(mpApp, "FirePerimeter")

                        pPerimFeaLayer = pFIMTPerimInfo.CurrentLayer

                        ' If either layer is missing, nothing is converted and no message is
                        ' shown.
                        If Not pPerimFeaLayer Is Nothing AndAlso Not pLineFeatLayer Is Nothing Then
                            PerimeterToLine(pPerimFeaLayer, pLineFeatLayer)
                        End If
                    End If
                End With
                pDlgPerim2Line.Close()
                pDlgPerim2Line.Dispose()
                pDlgPerim2Line = Nothing
            Else
                ' Shown when no layer passes the filters above, even if the map contains polyline
                ' layers that fail those filters.
                MsgBox("The perimeter can not be exported to a line feature because" _
                       & vbCrLf _
                       & "there are no polyline features currently loaded.",
                       MsgBoxStyle.Information, _
                       TOOL_NAME)
            End If

            pMap = Nothing
            pUID = Nothing
            pMXDoc = Nothing
            pEnumLayer = Nothing
            pFeaLayer = Nothing
            pFeaClass = Nothing
            pDlgPerim2Line = Nothing
            pFIMTPerimInfo = Nothing
            pPerimFeaLayer = Nothing

        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Creates new features in pLineFeatLayer for every selected perimeter polygon.
    ''' FirePerimeterToSectorSet makes the features, and this loop fills in their defaults, label,
    ''' metadata and unit assignment before storing each one. Everything runs inside one editor
    ''' operation, which is aborted if any step throws.
    ''' </summary>
    Private Sub PerimeterToLine(ByRef pPerimLayer As IFeatureLayer, ByRef pLineFeatLayer As IFeatureLayer)

        Dim bPerim2LineStartedEditOp As Boolean = False
        Dim pEd As IEditor = Nothing
        Dim nCount As Integer
        Dim iFieldFLName As Integer

        Try
            Dim pFeaCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor = Nothing
            Dim pFeaSel As IFeatureSelection
            Dim pFIMTMD As clsFIMTMetadataNET
            Dim pUID As ESRI.ArcGIS.esriSystem.UID
            pUID = New UIDClass
            Dim pFeaClass As IFeatureClass
            Dim pMXDoc As IMxDocument
            Dim pFeat As IFeature
            Dim pSet As ESRI.ArcGIS.esriSystem.ISet = Nothing
            Dim pTargetFeat As IFeature
            Dim pSelSet As ISelectionSet
            Dim psubTypes As IRowSubtypes
            Dim pLabel As String
            Dim targetInfo As clsUnitAssignmentDH

            Using pComReleaser As New ESRI.ArcGIS.ADF.ComReleaser

                pLabel = ""

                pUID.Value = "esriEditor.Editor"
                pEd = GetEditor()
                'Turn on large feature editing
                pFeaClass = pLineFeatLayer.FeatureClass
                ' Called on the target class before any of its features are created below.
                EnableLargeFeatureEditing(pFeaClass)

                'Determine Fire Line Name field index
                iFieldFLName = pFeaClass.FindField("Label")


                'Get selected feature and change over to polyline
                pFeaSel = pPerimLayer
                pSelSet = pFeaSel.SelectionSet
                ' With recycling False, each NextFeature call returns its own feature object. This
                ' matters because pFeat is kept in use while new features are created from it.
                pSelSet.Search(Nothing, False, pFeaCursor)

                ' The ComReleaser releases the cursor when the Using block ends, including when an
                ' exception leaves it early.
                pComReleaser.ManageLifetime(pFeaCursor)

                pFeat = pFeaCursor.NextFeature

                ' A single operation covers every selected perimeter, so the whole conversion is
                ' one undo step and a failure partway through aborts all of it.
                pEd.StartOperation()
                bPerim2LineStartedEditOp = True

                Do While Not pFeat Is Nothing

                    'Get labels and other metadata from the polygon
                    pFIMTMD = New clsFIMTMetadataNET
                    ' Metadata and the unit assignment are read once for each source polygon, then
                    ' copied to every line made from it.
                    pFIMTMD.GetFeatureMetaData(pFeat)

                    targetInfo = New clsUnitAssignmentDH()
                    targetInfo.GetFeatureAssignment(GetFIMTWorkspace(), pFeat)
                    targetInfo.SetUpdateTrue()

                    'Save off the label.
                    nCount = pFeat.Fields.FindField("Label")
                    ' A DBNull label becomes an empty string. The field index is looked up on each
                    ' source feature, while iFieldFLName was looked up once on the target class.
                    If nCount <> -1 Then pLabel = CStr(IIf(IsDBNull(pFeat.Value(nCount)), "", pFeat.Value(nCount)))

                    'This call now makes a record(s) in the target polyline FC
                    pSet = FirePerimeterToSectorSet(pFeat, pLineFeatLayer)

                    'Transfer labeling, etc. to the newly created polyline(s))

                    'Reset the enumerator
                    pSet.Reset()
                    pTargetFeat = pSet.Next
                    Do While Not pTargetFeat Is Nothing

                        psubTypes = CType(pTargetFeat, IRowSubtypes)
                        ' Defaults are applied before the label, metadata and assignment are
                        ' written, so those values are not overwritten by defaults.
                        psubTypes.InitDefaultValues()

                        If iFieldFLName <> -1 Then
                            ' The label is copied only when the target class has a Label field.
                            pTargetFeat.Value(iFieldFLName) = pLabel
                        End If

                        'Save the Metadata
                        pFIMTMD.SaveMetadata(pTargetFeat)

                        'Save the unit assignment.
                        targetInfo.SaveFeatureAssignment(pTargetFeat)

                        ' Store writes every value set above to the new feature in a single save.
                        pTargetFeat.Store()

                        pTargetFeat = pSet.Next

                    Loop

                    'Get the next feature.
                    pFeat = pFeaCursor.NextFeature()

                Loop

            End Using

            'finish the edit operation.
            pEd.StopOperation("Perimeter Polygon To Polyline")

            'Recalc shape geometry to keep spatial index useful (access only).
            RecalculateSpatialIndices()
            ' The flag is cleared only after StopOperation, so an exception during the edit loop
            ' still reaches the abort in the handler.
            bPerim2LineStartedEditOp = False

            pMXDoc = mpApp.Document
            ' Redraws the view so the new lines appear without the user refreshing manually.
            pMXDoc.ActiveView.Refresh()
            pMXDoc = Nothing

            pFeaCursor = Nothing

        Catch ex As Exception
            ' Aborts only an operation this method started. pEd is checked because GetEditor might
            ' have thrown before assigning it.
            If bPerim2LineStartedEditOp = True Then
                If Not pEd Is Nothing Then pEd.AbortOperation()
            End If

            LogError(ex.ToString)
        End Try

    End Sub

End Class
