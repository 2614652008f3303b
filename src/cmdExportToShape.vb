' Exports every layer of the current incident to shapefiles in a folder the user picks, and the
' command is usable only inside ArcMap while the global g_HasFimtWorkSpace flag is set. OnClick
' gets a folder from GetOutputFolder, passes it through GstopNaming.EnsureExportPath, and hands
' the result to ExportAll. For each current and historical layer that has features, ExportAll
' calls CopyShapeFile to copy a template shapefile from ResourceFolder's ShapeTemplates folder
' into the output folder under a new name. It then calls CopySpatialReference to give the copy the
' source layer's spatial reference, and CopyFeatures to fill it, mapping fields through the
' incident's field dictionary. Every step logs its errors instead of raising them and returns a
' neutral value, so ExportAll counts only files whose features were written.
Option Compare Text
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Imports System.Collections.Specialized
Imports System.Runtime.InteropServices
Imports System.IO

Public NotInheritable Class cmdExportToShape

    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand
    ''' <summary>
    ''' Set from the hook in OnCreate. The first instance created also publishes it as the shared
    ''' g_App.
    ''' </summary>
    Private m_application As IApplication

    Public Sub New()
        MyBase.New()

        m_caption = "Export Incident to Shape Files"
        m_message = "Exports the current FIMT incident data to shape files."
        m_toolTip = "Export Incident to Shape Files"
        m_name = "FIMTUtilitiesNET_cmdExportToShape"

        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"

        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then Exit Sub
        m_application = CType(hook, IApplication)

        ' Only the first command to be created fills g_App. Later ones leave the existing value
        ' alone.
        If g_App Is Nothing Then g_App = m_application

        'Disable if it is not ArcMap
        If TypeOf hook Is IMxApplication Then
            ' m_enabled becomes MyBase.Enabled, which the Enabled property combines with the
            ' workspace flag.
            m_enabled = True
        Else
            m_enabled = False
        End If

        Exit Sub
    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try
                ' Enabled only when the host is ArcMap and g_HasFimtWorkSpace is set. Any
                ' exception reading these disables the command.
                Dim bRtnVal As Boolean = MyBase.Enabled
                If bRtnVal Then bRtnVal = g_HasFimtWorkSpace
                Return bRtnVal
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property


    Public Overrides Sub OnClick()
        Try
            Dim OutPath As String
            ' An empty result means the dialog was cancelled or failed, and nothing is exported.
            OutPath = Trim$(GetOutputFolder())
            If Len(OutPath) > 0 Then
                ' Export goes to the folder EnsureExportPath returns, which need not be the folder
                ' the user chose.
                OutPath = GstopNaming.EnsureExportPath(OutPath)
                'Copy over the files
                ExportAll(OutPath)
            End If
            Exit Sub
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub
    Private Function GetOutputFolder() As String
        Try
            Dim RtnVal As String = ""
            Dim pEnumGx As IEnumGxObject = Nothing
            Dim pDialog As IGxDialog = New GxDialog
            Dim pGxObjectFilter As IGxObjectFilter = New GxFilterBasicTypes

            ' Single selection, so only one destination folder can come back.
            With pDialog
                .RememberLocation = True
                .ObjectFilter = pGxObjectFilter
                .AllowMultiSelect = False
                .Title = "Destination Folder (choose a top-level folder)"
                .ButtonCaption = "Open"
            End With
            ' DoModalOpen returns False on cancel, which leaves RtnVal as "" and tells OnClick to
            ' stop.
            If pDialog.DoModalOpen(0, pEnumGx) Then
                Dim pGxObject As IGxObject = pEnumGx.Next()
                RtnVal = pGxObject.FullName
            End If

            Return RtnVal

        Catch ex As Exception
            LogError(ex.ToString)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Counts the shapefiles actually filled in i and reports that count once at the end. A layer
    ''' adds to the count only when the template copy and the feature copy both succeed.
    ''' </summary>
    Private Sub ExportAll(ByRef Outpath As String)
        Dim pMouseCursor As IMouseCursor = New MouseCursor
        Try
            ' The cursor set here is restored in Finally, so it is reset even when the export
            ' throws.
            pMouseCursor.SetCursor(2)
            'Get the frmincident info object
            Dim pIncInfo As IIncidentInfo = GetIncidentInfo(), clyr As clsFIMTLayerInfo
            Dim IncLayers As Dictionary(Of String, clsFIMTLayerInfo) = pIncInfo.LayerDict
            Dim SysKeys As ICollection, SysEnum As IEnumerator, o As Object
            Dim fldDict As ListDictionary
            Dim pLayer As IFeatureLayer = Nothing, FileName As String
            Dim pFeatClass As IFeatureClass
            Dim pGeoDataset As IGeoDataset
            Dim i As Short = 0, shapefolder As String
            ' Each layer's ShapeFileName and HistShapeFileName name a template expected in this
            ' folder.
            shapefolder = ResourceFolder + "ShapeTemplates\"
            ' With an empty layer dictionary, i stays 0 and the "No shape files were written"
            ' message is shown.
            If IncLayers.Count > 0 Then
                fldDict = pIncInfo.FieldDict
                SysKeys = CType(IncLayers.Keys, Collections.ICollection)
                SysEnum = CType(SysKeys.GetEnumerator(), Collections.IEnumerator)

                ' Keys are walked and each one is looked up again in the dictionary to get its
                ' clsFIMTLayerInfo.
                While (SysEnum.MoveNext())
                    o = SysEnum.Current
                    clyr = CType(IncLayers(CType(o, String)), clsFIMTLayerInfo)
                    pLayer = clyr.CurrentLayer
                    ' A missing current layer, or one without features, is skipped and not
                    ' counted.
                    If Not (pLayer Is Nothing) Then
                        If LayerHasFeatures(pLayer) Then
                            FileName = GstopNaming.GetExportFileName(pIncInfo, pLayer)
                            ' CopyShapeFile returns Nothing when the template is missing or the
                            ' copy fails. The layer is then left out of the count.
                            pFeatClass = CopyShapeFile(shapefolder, clyr.ShapeFileName, Outpath, FileName)
                            pGeoDataset = CType(pLayer.FeatureClass, IGeoDataset)
                            If pFeatClass IsNot Nothing Then
                                ' The spatial reference is set on the empty copy before any
                                ' features are inserted.
                                CopySpatialReference(pLayer.FeatureClass, pFeatClass)
                                ' Example: two layer entries, each with a current and a historical
                                ' layer holding features, give i = 4 if every copy succeeds.
                                If CopyFeatures(pLayer.FeatureClass, pFeatClass, Outpath, fldDict) Then i += CType(1, Short)
                            End If
                        End If
                    End If
                    'Now do the Historical feature 
                    pLayer = clyr.CurrentHistLayer
                    ' The historical layer goes through the same steps, with HistShapeFileName as
                    ' its template.
                    If Not (pLayer Is Nothing) Then
                        If LayerHasFeatures(pLayer) Then
                            FileName = GstopNaming.GetExportFileName(pIncInfo, pLayer)
                            pFeatClass = CopyShapeFile(shapefolder, clyr.HistShapeFileName, Outpath, FileName)
                            If pFeatClass IsNot Nothing Then
                                CopySpatialReference(pLayer.FeatureClass, pFeatClass)
                                If CopyFeatures(pLayer.FeatureClass, pFeatClass, Outpath, fldDict) Then i += CType(1, Short)
                            End If
                        End If
                    End If
                End While
            End If
            ' The message reports the count of files filled, not the number of layers visited.
            If i > 0 Then
                MsgBox(CStr(i) & " Shape files were written to " & vbCrLf & Outpath & ".", MsgBoxStyle.Information, "Export To Shapefile")
            Else
                MsgBox("No shape files were written.  The incident layers may all be empty,or some error has occurred writing the files.", MsgBoxStyle.Information, "Export To Shapefile")
            End If
            pLayer = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
        Finally
            pMouseCursor.SetCursor(1)
        End Try
    End Sub


    ''' <summary>
    ''' Appends every source feature to pToFC inside one edit session on DestFolder. Field rules:
    ''' null values are skipped, and the OID is left for the target to assign. A field with no
    ''' FieldDict entry goes to the same-named target field. A field with an entry goes to its
    ''' ShapeFieldName. Target fields that are not found are dropped.
    ''' Returns False when a step fails, so that file is not counted as written.
    ''' </summary>
    Private Function CopyFeatures(ByRef pFromFC As IFeatureClass, ByRef pToFC As IFeatureClass, ByRef DestFolder As String, ByRef FieldDict As ListDictionary) As Boolean
        ' Any exception below is logged and yields False, so ExportAll does not count this file.
        Try
            Dim pOutWrksp As IWorkspace
            Dim pOutWrkspEdit As IWorkspaceEdit
            Dim domain As IDomain
            ' The shapefile workspace factory's type comes from its ProgID and is then created
            ' through Activator.
            Dim comType As Type = CreateObject("esriDataSourcesFile.ShapefileWorkspaceFactory").GetType()
            Dim pFromFeat As IFeature
            Dim pFromFC_Cursor As IFeatureCursor = Nothing
            Dim pToFeat As IFeature
            Dim pToFeatBuf As IFeatureBuffer = Nothing
            Dim pInsertCursor As IFeatureCursor = Nothing
            Dim pOutWrkspFact As IWorkspaceFactory = CType(System.Activator.CreateInstance(comType), IWorkspaceFactory)
            Dim i As Integer, FromFldName As String, CodeFldPos As Integer
            Dim pDoms As String, CodeValueFromGrp As String, ToFld As IField
            Dim tempFIMTFieldInfo As clsFIMTFieldInfo, tempToFldPos As Integer, DomainFldPos As Integer

            pOutWrksp = Nothing
            pOutWrkspEdit = Nothing
            pToFeatBuf = Nothing
            pOutWrkspEdit = Nothing
            ' DestFolder is opened as a shapefile workspace. pToFC is expected to live in it for
            ' the edit session to cover the inserts.
            pOutWrksp = pOutWrkspFact.OpenFromFile(DestFolder, 0)
            pOutWrkspEdit = CType(pOutWrksp, IWorkspaceEdit)

            ' Editing starts without undo/redo, and one edit operation wraps every insert. Both
            ' are closed only after the Using block has flushed.
            pOutWrkspEdit.StartEditing(False)
            pOutWrkspEdit.StartEditOperation()

            Using RC As New ComReleaser
                ' The insert cursor buffers rows, and they reach the file only at the Flush below.
                pInsertCursor = pToFC.Insert(True)
                If pInsertCursor IsNot Nothing Then
                    RC.ManageLifetime(pInsertCursor)
                End If
                ' A recycling cursor over all features with no filter, so NextFeature keeps
                ' handing back the same feature object.
                pFromFC_Cursor = pFromFC.Search(Nothing, True)
                If pFromFC_Cursor IsNot Nothing Then
                    RC.ManageLifetime(pFromFC_Cursor)
                End If
                pFromFeat = pFromFC_Cursor.NextFeature
                ToFld = Nothing
                Dim firstGo As Boolean = False
                While Not pFromFeat Is Nothing
                    ' Because the cursor recycles one object, registering the first feature once
                    ' is enough for the ComReleaser to release it.
                    If Not firstGo Then
                        firstGo = True
                        RC.ManageLifetime(pFromFeat)
                    End If
                    ' A new feature buffer for each row, so a null field is not given the
                    ' previous row's value.
                    pToFeatBuf = pToFC.CreateFeatureBuffer
                    pToFeat = CType(pToFeatBuf, IFeature)
                    For i = 0 To pFromFeat.Fields.FieldCount - 1
                        ' A null source value leaves the target field at the fresh buffer's
                        ' default.
                        If Not (IsDBNull(pFromFeat.Value(i))) Then
                            ToFld = pFromFeat.Fields.Field(i)
                            If (ToFld.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGeometry) Then
                                pToFeat.Shape = pFromFeat.ShapeCopy
                            ElseIf ToFld.Type <> ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeOID Then
                                FromFldName = pFromFeat.Fields.Field(i).Name
                                tempFIMTFieldInfo = Nothing
                                ' The lookup is an exact key match in the ListDictionary on the
                                ' source field name.
                                If FieldDict.Contains(FromFldName) Then
                                    tempFIMTFieldInfo = CType(FieldDict(FromFldName), clsFIMTFieldInfo)
                                End If

                                If tempFIMTFieldInfo Is Nothing Then
                                    tempToFldPos = pToFeat.Fields.FindField(FromFldName)
                                Else
                                    tempToFldPos = pToFeat.Fields.FindField(tempFIMTFieldInfo.ShapeFieldName)
                                End If
                                If tempToFldPos <> -1 Then
                                    If tempFIMTFieldInfo IsNot Nothing Then
                                        ' A field with a domain gets the name that GetNameForCode
                                        ' returns for the source value in its ShapeFieldName. The
                                        ' raw source value goes to CodeFieldName when the target
                                        ' has that field. Example: a source code c writes the name
                                        ' for c to ShapeFieldName and c itself to CodeFieldName.
                                        If tempFIMTFieldInfo.Domain IsNot Nothing Then
                                            domain = tempFIMTFieldInfo.Domain
                                            pDoms = ""
                                            If Not (IsDBNull(pFromFeat.Value(i))) Then
                                                CodeValueFromGrp = GetNameForCode(domain, pFromFeat.Value(i))
                                                pDoms = CodeValueFromGrp
                                            End If
                                            pToFeat.Value(tempToFldPos) = pDoms
                                            CodeFldPos = pToFeat.Fields.FindField(tempFIMTFieldInfo.CodeFieldName)
                                            If CodeFldPos <> -1 Then
                                                pToFeat.Value(CodeFldPos) = pFromFeat.Value(i)
                                            End If
                                        Else
                                            pToFeat.Value(tempToFldPos) = pFromFeat.Value(i)
                                        End If
                                    Else
                                        pToFeat.Value(tempToFldPos) = pFromFeat.Value(i)
                                    End If
                                End If
                            End If
                        End If
                    Next
                    ' Each row is inserted from its own buffer. The rows stay buffered until the
                    ' Flush after the loop.
                    DomainFldPos = CInt(pInsertCursor.InsertFeature(pToFeatBuf))

                    pFromFeat = pFromFC_Cursor.NextFeature
                End While
                If pInsertCursor IsNot Nothing Then
                    ' Errors in writing the buffered rows surface here, inside the Try, and yield
                    ' False.
                    pInsertCursor.Flush()
                End If
            End Using

            If Not pOutWrkspEdit Is Nothing Then
                pOutWrkspEdit.StopEditOperation()
                ' Passing True to StopEditing saves the edits to the shapefile.
                pOutWrkspEdit.StopEditing(True)
            End If
            pFromFC_Cursor = Nothing
            pInsertCursor = Nothing
            pToFeatBuf = Nothing
            pOutWrkspEdit = Nothing
            pOutWrksp = Nothing
            Return True
        Catch ex As Exception
            LogError(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies the template SourceShapefile from SourceFolder into DestFolder, then renames the copy
    ''' to ChgFileName and returns it as a feature class. It returns Nothing when the template is
    ''' absent or any step throws.
    ''' </summary>
    Private Function CopyShapeFile(ByRef SourceFolder As String, _
                                    ByRef SourceShapefile As String, _
                                    ByRef DestFolder As String, _
                                    ByRef ChgFileName As String) As IFeatureClass
        Dim outDataset As IDataset = Nothing
        Try
            Dim comType As Type = CreateObject("esriDataSourcesFile.ShapefileWorkspaceFactory").GetType()
            Dim pInShapeFC As IFeatureClass          'create a new object
            Dim pOutShapeFC As IFeatureClass
            Dim pInDataset As IDataset          'create a new object
            Dim pWorkspaceFct As IWorkspaceFactory = CType(System.Activator.CreateInstance(comType), IWorkspaceFactory)
            Dim pInWorkspace As IWorkspace 'set workspaces to the incoming and outgoing files
            Dim pOutWorkspace As IWorkspace
            Dim pInFeatWorkspace As IFeatureWorkspace
            Dim pOutFeatWorkspace As IFeatureWorkspace

            ' Both folders are opened as shapefile workspaces through the same factory.
            pInWorkspace = pWorkspaceFct.OpenFromFile(SourceFolder, 0)
            pOutWorkspace = pWorkspaceFct.OpenFromFile(DestFolder, 0)
            pInFeatWorkspace = CType(pInWorkspace, IFeatureWorkspace)
            pOutFeatWorkspace = CType(pOutWorkspace, IFeatureWorkspace)

            outDataset = Nothing
            ' Without the template there is no copy, and Nothing tells ExportAll to skip this
            ' layer.
            If ShapeFileExists(SourceFolder, SourceShapefile) Then
                pInShapeFC = pInFeatWorkspace.OpenFeatureClass(SourceShapefile)
                pInDataset = CType(pInShapeFC, IDataset)

                'First remove existing file if called-for
                If ShapeFileExists(DestFolder, SourceShapefile) Then
                    ' The copy is first made under the template's name, so a leftover file with
                    ' that name in the destination is deleted to make room.
                    outDataset = CType(pOutFeatWorkspace.OpenFeatureClass(SourceShapefile), IDataset)
                    outDataset.Delete()
                End If

                outDataset = pInDataset.Copy(SourceShapefile, pOutWorkspace)
                ' Read-only attributes on the copied files are cleared before the copy is renamed
                ' and later edited.
                MakeShpFilesRW(DestFolder, SourceShapefile)
                ' If renaming is not allowed, the returned class keeps the template's name.
                If outDataset.CanRename Then
                    outDataset.Rename(ChgFileName)
                End If
                pOutShapeFC = CType(outDataset, IFeatureClass)
            Else
                pOutShapeFC = Nothing
            End If
            Return pOutShapeFC
        Catch ex As Exception
            LogError(ex.ToString)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Tests for Folder\ShapeName.shp only. For example, "C:\Out" and "Perim" check
    ''' "C:\Out\Perim.shp". If the check throws, it reports True.
    ''' </summary>
    Private Function ShapeFileExists(ByRef Folder As String, ByRef ShapeName As String) As Boolean
        Try

            Dim Newpath As String = Folder + "\" + ShapeName + ".shp"
            Dim shapeInfo As FileInfo = New FileInfo(Newpath)
            Return shapeInfo.Exists
        Catch ex As Exception
            LogError(ex.ToString)
            Return True
        End Try
    End Function
    ''' <summary>
    ''' Clears the read-only flag on every file in FolderPath whose full path contains ShapeName,
    ''' ignoring case. That covers all of the shapefile's component files and any other file whose
    ''' path holds that text.
    ''' </summary>
    Private Sub MakeShpFilesRW(ByRef FolderPath As String, ByRef ShapeName As String)
        Try
            Dim foldInfo As New DirectoryInfo(FolderPath)
            Dim aFiles As FileInfo() = foldInfo.GetFiles()
            For Each aFile As FileInfo In aFiles
                If aFile.IsReadOnly Then
                    Dim sPath As String = aFile.FullName
                    'does it belong to the shapefile?
                    If InStr(sPath, ShapeName, CompareMethod.Text) > 0 Then
                        File.SetAttributes(sPath, FileAttributes.Normal)
                    End If
                End If
            Next
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Gives DestClass the source class's spatial reference when the schema edit allows it.
    ''' Otherwise the copy keeps the template's reference. Failures are only logged.
    ''' </summary>
    Private Sub CopySpatialReference(ByRef SourceClass As IFeatureClass, ByRef DestClass As IFeatureClass)
        Try
            Dim pInputGeoDS As IGeoDataset = CType(SourceClass, IGeoDataset)
            Dim pOutputGeoDS As IGeoDataset = CType(DestClass, IGeoDataset)
            Dim pOutputSchemaEdit As IGeoDatasetSchemaEdit = CType(pOutputGeoDS, IGeoDatasetSchemaEdit)
            Dim pInputSpatialRef As ISpatialReference2 = CType(pInputGeoDS.SpatialReference, ISpatialReference2)

            If pOutputSchemaEdit.CanAlterSpatialReference Then
                pOutputSchemaEdit.AlterSpatialReference(pInputSpatialRef)
            End If
        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub

End Class
