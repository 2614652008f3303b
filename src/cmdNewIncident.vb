' Adds an ArcMap command that collects incident details from a form, builds a new geodatabase from
' the FIMT_Template.mdb resource, and loads incident layers into the focus map. OnClick shows
' frmFIMTInfo and then calls CreateDataBase, which copies the template's domains, feature
' datasets, feature classes, annotation classes and tables into the new workspace under the user's
' spatial reference. The returned workspace and the form values then fill the object from
' GetIncidentInfo before LoadFIMTlayers and RefreshCaption run. CreateDataBase uses
' SetAliasAndModel, AddFields and MakeTextSymbol for per-class, per-row and per-symbol copying.
' Text comparison makes string tests such as the workspace type check case-insensitive.
Option Compare Text
Option Strict Off
Imports System.IO
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Display

''' <summary>
''' m_application holds the hook passed to OnCreate, and both Enabled and OnClick read it, so
''' OnCreate must run before either of them.
''' </summary>
Public NotInheritable Class cmdNewIncident
    Inherits BaseCommand

    ' ArcGIS Snippet Title: 
    ' Command to Create a New Incident
    '
    ' Long Description:
    ' This procedure contains functions to create a new FIMT incident
    ' It also provides the ability to create the initial site layers as annotation

    ' A class that implements a new command button to create a new FIMT incident.
    ' To learn more about menus go to http://help.arcgis.com/en/arcgisdesktop/10.0/help/index.html#//003n00000032000000
    ' To learn more about the creation of Incident Databases go to http://www.arcgis.com/home/item.html?id=b735ea9078d54fefa9b7c06039a1615d

    Private m_application As IApplication

    Public Sub New()
        MyBase.m_caption = "New Incident"
        MyBase.m_message = "Create a New FIMT incident."
        MyBase.m_toolTip = "New Incident"
        MyBase.m_name = "FIMTUtilitiesNET_cmdNewIncident"

        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"

        Catch ex As Exception
            Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try

    End Sub

#Region "Overridden Class Methods"

    '''<summary>A callback that is raised when the object is created.</summary>
    ''' <param name="hook">arcmap application interface.</param>
    Public Overrides Sub OnCreate(ByVal hook As Object)

        Try

            ' A Nothing hook leaves m_application unset and m_enabled at its base default.
            If Not hook Is Nothing Then

                m_application = CType(hook, IApplication)

                'Get the global application object if not yet set
                If g_App Is Nothing Then
                    ' Only the first command to reach this point sets g_App; later commands keep
                    ' the existing global.
                    g_App = m_application
                End If

                'Disable if it is not ArcMap
                If TypeOf hook Is IMxApplication Then
                    ' Only an ArcMap host (IMxApplication) enables the command; any other host
                    ' disables it.
                    m_enabled = True
                Else
                    m_enabled = False
                End If

            End If

        Catch ex As Exception
            ' Failures are logged rather than raised, so a bad hook leaves the command in whatever
            ' state it had reached.
            LogError(ex.ToString)
        End Try

    End Sub

    ''' <summary>From the BaseCommand Documentation
    ''' Enables and disables commands and tools dynamically. Overload functionality only if you want to enable/disable a command based on a specific rule
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Dim bResult As Boolean

            Try
                ' The base state is checked first, so a command disabled in OnCreate never queries
                ' the edit state.
                bResult = MyBase.Enabled
                If bResult Then
                    ' If we are in edit mode
                    g_IsEditing = EditInProgress(m_application)
                    ' The edit check is stored in the shared g_IsEditing, which cmdOpenIncident's
                    ' Enabled reads without recomputing; this command is enabled only while no
                    ' edit is in progress.
                    bResult = Not (g_IsEditing)
                End If

                Return bResult

            Catch
                ' Any error while checking the state disables the command instead of raising from
                ' the property getter.
                Return False
            End Try

        End Get

    End Property

    ''' <summary>Occurs when this command is clicked</summary>
    Public Overrides Sub OnClick()

        ' These are declared outside the Try so that Finally can dispose the form and reset the
        ' cursor on every exit path, including the early Exit Sub.
        Dim frm As frmFIMTInfo = Nothing
        Dim pArrowCur As MouseCursor = Nothing

        Try

            frm = New frmFIMTInfo

            ' Force styles to be in the exe folder
            EnsureFimtStyles()

            frm.IncMode = FIMTINFOMODE.FIMTINFOMODE_NEW

            ' This is for testing only
            NewIncidentTestData(frm)

            ' The form is modal, so execution resumes only after the user closes it, and Cancelled
            ' then tells which way it ended.
            frm.ShowDialog()

            With frm
                If .Cancelled Then
                    .Close()
                    ' Cancelling creates nothing; the Finally block still disposes the form.
                    MsgBox("Incident Creation Cancelled!", MsgBoxStyle.Exclamation, "FIMTUtilitiesNET_NewIncidentCmd")

                Else

                    pArrowCur = New MouseCursor
                    ' The cursor set here is reset to 0 both on success and in Finally, so an
                    ' exception cannot leave it changed.
                    pArrowCur.SetCursor(2)
                    Application.DoEvents()

                    ' Now that we have the incident information provided by the user, create the incident.

                    SetMXStatusMsg("Creating incident database...")
                    ' DoEvents lets ArcMap process pending messages, so the status text appears
                    ' before the long database build holds the UI thread.
                    Application.DoEvents()

                    ' Create new incident with information provided by the user
                    Dim opIncInfo As IIncidentInfo = GetIncidentInfo()
                    ' A Nothing result means CreateDataBase has already logged an exception, so
                    ' creation stops before any incident values are set or layers are loaded.
                    Dim pDB As IWorkspace = CreateDataBase(.IncGDBPath, .IncGDBName, .IncGDBType, .IncSpatRef)
                    If pDB Is Nothing Then
                        SetMXStatusMsg("Incident creation failed.")
                        Exit Sub
                    End If
                    ' The incident object receives its workspace and form values only after the
                    ' database exists, so a failed build leaves it untouched.
                    opIncInfo.IncidentWorkspace = pDB
                    opIncInfo.IncidentName = .IncName
                    opIncInfo.IncidentNumber = .IncNumber
                    opIncInfo.IncidentUnitId = .IncUnitId
                    opIncInfo.IncidentAgency = .IncAgency
                    opIncInfo.IncidentContact = .IncContact
                    opIncInfo.IncidentPhone = .IncPhone
                    opIncInfo.IncidentEmail = .IncEmail
                    opIncInfo.IncidentComments = .IncComments
                    opIncInfo.MagneticDeclination = .IncMagDec
                    opIncInfo.IncidentCountry = .IncCountry
                    opIncInfo.CoordinateFormat = .IncCoordFormat
                    opIncInfo.IncidentWrkspcType = .IncGDBType
                    opIncInfo.IncidentSpatialRef = .IncSpatRef

                    Application.DoEvents()

                    SetMXStatusMsg("Creating incident layers...")
                    Application.DoEvents()

                    'Load incident layers
                    Dim pDoc As IMxDocument = m_application.Document

                    ' The third argument joins name, unit ID and number with double colons; for
                    ' example, name North, unit U1 and number 42 give North::U1::42.
                    LoadFIMTlayers(m_application, pDB, .IncName + "::" + .IncUnitId + "::" + .IncNumber, opIncInfo, pDoc.FocusMap)

                    RefreshCaption(m_application)

                    Application.DoEvents()

                    SetMXStatusMsg("Incident created.")
                    Application.DoEvents()

                    .Close()

                    pArrowCur.SetCursor(0)
                    ' Refreshes the table of contents so the layers just added appear.
                    pDoc.UpdateContents()


                End If

            End With

        Catch ex As Exception
            ' Errors anywhere in the click path are logged, not shown, so the user sees only the
            ' last status message that was set.
            LogError(ex.ToString)
        Finally
            If Not pArrowCur Is Nothing Then pArrowCur.SetCursor(0)
            If Not frm Is Nothing Then frm.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Creates a geodatabase named sGDB in folder sPath and copies the template's schema and table
    ''' rows into it, applying pSpatRef to every feature dataset, plain geometry field and
    ''' annotation class. It returns the opened new workspace, or Nothing after logging if any step
    ''' throws.
    ''' </summary>
    Private Function CreateDataBase(ByVal sPath As String, ByVal sGDB As String, ByVal sType As String, ByRef pSpatRef As ISpatialReference) As IWorkspace

        Try

            Application.DoEvents()

            ' The factory types are resolved from their ProgIDs; the Access factory is always
            ' needed because the template is a .mdb file.
            Dim fileGDBFactoryType As System.Type = CreateObject("esriDataSourcesGDB.AccessWorkspaceFactory").GetType()
            Dim fileGDBFileFactoryType As System.Type = CreateObject("esriDataSourcesGDB.FileGDBWorkspaceFactory").GetType()

            Dim pWSF As IWorkspaceFactory
            Dim pTempWSF As IWorkspaceFactory = (CType(Activator.CreateInstance(fileGDBFactoryType), IWorkspaceFactory))

            ' With text comparison, "gdb", "GDB" or "Gdb" all select a file geodatabase, and any
            ' other value, such as "mdb", selects a personal Access geodatabase.
            If (sType = "gdb") Then
                pWSF = (CType(Activator.CreateInstance(fileGDBFileFactoryType), IWorkspaceFactory))
            Else
                pWSF = (CType(Activator.CreateInstance(fileGDBFactoryType), IWorkspaceFactory))
            End If

            Dim pWSName As IWorkspaceName = pWSF.Create(sPath, sGDB, Nothing, 0)
            ' Create returns only a name object, so the workspace is opened from its connection
            ' properties to get a usable IWorkspace.
            Dim pEditWorkspace As IWorkspace = pWSF.Open(pWSName.ConnectionProperties, 0)


            Dim pFeatWork As IFeatureWorkspace = CType(pEditWorkspace, IFeatureWorkspace)

            Dim pPropSet As IPropertySet = New PropertySet
            ' ResourceFolder is concatenated directly, so it must already end with a path
            ' separator.
            pPropSet.SetProperty("DATABASE", ResourceFolder & "FIMT_Template.mdb")

            Dim pDoms As IWorkspace = pTempWSF.Open(pPropSet, 0)
            Dim pWorkspaceDomains As IWorkspaceDomains = CType(pDoms, IWorkspaceDomains)   ' Access
            Dim pWorkspaceDomains2 As IWorkspaceDomains = CType(pFeatWork, IWorkspaceDomains)  ' NEW


            Dim pDomainEnum As IEnumDomain = pWorkspaceDomains.Domains
            If Not pDomainEnum Is Nothing Then

                ' Domains are copied before any class or table is created, so fields that refer to
                ' them find them in the new workspace.
                pDomainEnum.Reset()
                Dim IDomain As IDomain = pDomainEnum.Next
                Dim IClone As IClone
                Do Until IDomain Is Nothing
                    IClone = IDomain
                    ' Each domain is cloned, so the new workspace gets its own copy instead of the
                    ' object that belongs to the template workspace.
                    IDomain = IClone.Clone
                    pWorkspaceDomains2.AddDomain(IDomain)
                    IDomain = pDomainEnum.Next
                    IClone = Nothing
                Loop
            End If

            pDomainEnum = Nothing
            pWorkspaceDomains = Nothing
            pWorkspaceDomains2 = Nothing


            Dim pDSEnum As IEnumDataset
            ' This first pass walks only feature datasets; tables are handled in the second pass
            ' further down.
            pDSEnum = pDoms.Datasets(esriDatasetType.esriDTFeatureDataset)

            pDSEnum.Reset()
            Dim pDataset As IDataset
            Dim pFeatDS As IFeatureDataset
            Dim pFeatDS2 As IFeatureDataset
            Dim pGeoDS As IGeoDataset

            pDataset = pDSEnum.Next

            ' These are declared outside the dataset loop, so the font found for one annotation
            ' class carries over to later ones. Because they start as Nothing, the first
            ' annotation class must hold at least one symbol.
            Dim pFont As stdole.Font = Nothing
            Dim tmpTxtSym As ITextSymbol = Nothing
            Dim pSymbolID As ISymbolIdentifier2 = Nothing

            Do Until pDataset Is Nothing


                If TypeOf pDataset Is IFeatureDataset Then

                    pFeatDS = CType(pDataset, IFeatureDataset)

                    pGeoDS = CType(pFeatDS, IGeoDataset)

                    ' Each template dataset is recreated with the same name but with the user's
                    ' spatial reference instead of the template's.
                    pFeatDS2 = pFeatWork.CreateFeatureDataset(pFeatDS.Name, pSpatRef)

                    ' Now loop through all feature classes in the dataset and create
                    ' an identical new feature class in the new workspace

                    Dim pDsEnm As IEnumDataset
                    pDsEnm = pFeatDS.Subsets
                    pDsEnm.Reset()
                    Dim pDS2 As IDataset
                    Dim pFC As IFeatureClass
                    Dim pFields As IFields
                    Dim pFldsEdit As IFieldsEdit
                    Dim pNewFC As IFeatureClass
                    pDS2 = pDsEnm.Next

                    Do Until pDS2 Is Nothing

                        If TypeOf pDS2 Is IFeatureClass Then

                            pFC = CType(pDS2, IFeatureClass)

                            ' Simple classes are rebuilt field by field, annotation classes take
                            ' the branch below, and any other feature type is skipped.
                            If pFC.FeatureType = esriFeatureType.esriFTSimple Then
                                pFields = New Fields
                                pFldsEdit = pFields
                                ' FieldCount is set up front so that fields can be assigned by
                                ' index, which keeps the template's field order.
                                pFldsEdit.FieldCount = (pFC.Fields.FieldCount)

                                For i As Integer = 0 To pFC.Fields.FieldCount - 1
                                    ' The geometry field is rebuilt as a nullable field named
                                    ' SHAPE, reusing the source geometry definition switched to
                                    ' the incident spatial reference.
                                    If (pFC.Fields.Field(i).Type = esriFieldType.esriFieldTypeGeometry) Then
                                        Dim shapeFldEdit As IFieldEdit = New Field

                                        Dim geoDef As IGeometryDef = pFC.Fields.Field(i).GeometryDef
                                        Dim geoDefEdit As IGeometryDefEdit = geoDef
                                        geoDefEdit.SpatialReference = pSpatRef

                                        With shapeFldEdit
                                            .Name = "SHAPE"
                                            .Type = esriFieldType.esriFieldTypeGeometry
                                            .GeometryDef = geoDef
                                            .IsNullable = True
                                        End With
                                        ' Add geometry field to required field collection.
                                        pFldsEdit.Field(i) = shapeFldEdit
                                    Else
                                        ' Non-geometry fields are cloned, so the new class does
                                        ' not share field objects with the template.
                                        Dim IClone As IClone = pFC.Fields.Field(i)
                                        Dim ifld As IField = IClone.Clone
                                        pFldsEdit.Field(i) = ifld
                                    End If
                                Next

                                ' copy the metadata 
                                Dim DestFCMeta As IMetadata = pFC
                                ' Metadata is read from the template class before the new class is
                                ' created and written onto the new class afterward, which carries
                                ' the documentation over.
                                Dim aStream1 As IPropertySet2 = DestFCMeta.Metadata

                                ' save the metadata
                                pNewFC = pFeatDS2.CreateFeatureClass(pDS2.Name, pFields, pFC.CLSID, pFC.EXTCLSID, pFC.FeatureType, pFC.ShapeFieldName, "")
                                ' Alias and model name are not among CreateFeatureClass's
                                ' arguments, so they are applied to the new class afterward.
                                SetAliasAndModel(pNewFC, pFC)

                                ' add the metadata back
                                Dim DFCMeta As IMetadata = pNewFC
                                Dim Stream As IPropertySet2 = DFCMeta.Metadata
                                DFCMeta.Metadata = aStream1

                            ElseIf pFC.FeatureType = esriFeatureType.esriFTAnnotation Then

                                ' Create Annotation Feature Class

                                ' Standard code to create the annotation class

                                Dim pAnnoFCDesc As IFeatureClassDescription = New AnnotationFeatureClassDescription
                                ' Annotation classes are built from the standard annotation
                                ' description's required fields, not from the template class's
                                ' fields.
                                Dim pAnnoClassDesc As IObjectClassDescription = pAnnoFCDesc

                                Dim pClone As IClone = pAnnoClassDesc.RequiredFields
                                ' The fields are cloned so that editing the shape geometry
                                ' definition does not change the description's own field set.
                                pFields = pClone.Clone

                                Dim pGeoDS2 As IGeoDataset = pFeatDS2
                                Dim pField As IField

                                pField = pFields.Field(pFields.FindField(pAnnoFCDesc.ShapeFieldName))

                                Dim pGDEdit As IGeometryDefEdit = pField.GeometryDef
                                pGDEdit.SpatialReference = pSpatRef
                                ' One spatial index grid is used, sized 0.1 for geographic
                                ' coordinates and 1000 otherwise.
                                pGDEdit.GridCount = 1

                                If TypeOf (pSpatRef) Is IGeographicCoordinateSystem Then
                                    pGDEdit.GridSize(0) = 0.1 ' decimal degrees
                                Else
                                    pGDEdit.GridSize(0) = 1000.0 ' meters or feet
                                End If

                                Dim pLayerScale As IGraphicsLayerScale = New GraphicsLayerScale
                                ' Every annotation class gets a reference scale of 24000 in
                                ' meters, whatever the template class used.
                                pLayerScale.ReferenceScale = 24000.0
                                pLayerScale.Units = esriUnits.esriMeters

                                Dim annoClass As IAnnoClass = pFC.Extension
                                Dim pSC As ISymbolCollection2 = annoClass.SymbolCollection
                                Dim i As Integer

                                ' this copies the font from the Geodatabase_Template
                                For i = 0 To pSC.Count - 1

                                    ' Only the last symbol's font and size survive the loop; a
                                    ' template collection with symbols 0 to 2 yields symbol 2's
                                    ' font.
                                    tmpTxtSym = CType(pSC.Symbol(i), ITextSymbol)
                                    pFont = CType(tmpTxtSym.Font, stdole.Font)

                                Next i

                                ' A fresh symbol is built from the font's name and style flags and
                                ' the text size, instead of reusing the template object.
                                Dim pTextSym As ITextSymbol = MakeTextSymbol(pFont.Name, tmpTxtSym.Size, pFont.Bold, pFont.Italic, pFont.Underline)

                                ' create new SymbolCollection class
                                Dim pNewSC As ISymbolCollection2 = New SymbolCollection

                                ' add symbol to new collection
                                pNewSC.AddSymbol(CType(pTextSym, ISymbol), "Symbol 1", pSymbolID)

                                ' set the old SymbolID to the new Symbol ID
                                Dim pOPposProps As IOverposterProperties = New BasicOverposterProperties
                                Dim pLayerProps As IAnnotateLayerPropertiesCollection = New AnnotateLayerPropertiesCollection
                                Dim pLabelEngineLayerProps As ILabelEngineLayerProperties = New LabelEngineLayerProperties
                                Dim pAnnoLayerProps As IAnnotateLayerProperties = pLabelEngineLayerProps
                                ' A single label class named Class 1 is created.
                                pAnnoLayerProps.Class = "Class 1"
                                pLabelEngineLayerProps.Symbol = pTextSym
                                ' pSymbolID was filled in by AddSymbol above, which links the
                                ' label class to the one symbol in the new collection.
                                pLabelEngineLayerProps.SymbolID = pSymbolID.ID
                                pLayerProps.Add(pAnnoLayerProps)

                                ' Add Annotation Layer to Map
                                Dim pAFact As IAnnotationLayerFactory = New FDOGraphicsLayerFactory

                                ' Create new annotation layer in Feature Dataset
                                Dim pAnnoLayer As IAnnotationLayer = pAFact.CreateAnnotationLayer( _
                                    pFeatDS2.Workspace, _
                                    pFeatDS2, _
                                    pDS2.Name, _
                                    pGDEdit, _
                                    Nothing, _
                                    pLayerProps, _
                                    pLayerScale, _
                                    CType(pNewSC, ISymbolCollection), _
                                    False, False, False, True, pOPposProps, "")


                            End If

                        End If

                        ' References are cleared on each pass, so objects from one subset are not
                        ' carried into the next.
                        pFC = Nothing
                        pFldsEdit = Nothing
                        pFields = Nothing
                        pNewFC = Nothing
                        pDS2 = pDsEnm.Next

                    Loop

                    pDsEnm = Nothing
                    pFeatDS = Nothing
                    pGeoDS = Nothing
                    pFeatDS2 = Nothing

                End If

                pDataset = pDSEnum.Next

            Loop

            pDSEnum = Nothing

            Dim pRowBuffer As IRowBuffer
            Dim pRow As IRow
            Dim pCursor As ICursor
            Dim pCursor2 As ICursor
            Dim pTable As ITable
            Dim pTable2 As ITable
            Dim pFields2 As IFields

            ' This second pass copies standalone tables, both their schema and their rows.
            pDSEnum = pDoms.Datasets(esriDatasetType.esriDTTable)

            pDSEnum.Reset()

            pDataset = pDSEnum.Next

            Do Until pDataset Is Nothing

                If TypeOf pDataset Is ITable Then

                    pTable = CType(pDataset, ITable)
                    pFields2 = pTable.Fields

                    ' Each table reuses the template's field set and CLSID with the Default
                    ' configuration keyword.
                    pTable2 = pFeatWork.CreateTable(pDataset.Name, pFields2, pTable.CLSID, Nothing, "Default")

                    ' Now copy all records of the table
                    Dim bHaveRow As Boolean = False
                    Using rehCur As New ComReleaser
                        ' A recycling cursor reuses one row object for every NextRow, so
                        ' registering the first row with the releaser is enough.
                        pCursor2 = pTable.Search(Nothing, True)

                        If Not pCursor2 Is Nothing Then
                            rehCur.ManageLifetime(pCursor2)
                        End If

                        ' The insert cursor is buffered; ComReleaser releases both cursors when
                        ' the Using block ends.
                        pCursor = pTable2.Insert(True)
                        rehCur.ManageLifetime(pCursor)
                        pRow = pCursor2.NextRow()

                        While Not pRow Is Nothing
                            ' A table with no rows never enters this loop and is left empty.
                            If Not (bHaveRow) Then
                                bHaveRow = True
                                rehCur.ManageLifetime(pRow)
                            End If
                            pRowBuffer = pTable2.CreateRowBuffer()
                            ' Each new buffer receives only the template row's editable, non-OID
                            ' values, so object IDs are assigned fresh in the new table.
                            AddFields(pRowBuffer, pRow)
                            pCursor.InsertRow(pRowBuffer)
                            pRowBuffer = Nothing
                            pRow = pCursor2.NextRow()
                        End While
                    End Using

                End If

                pTable = Nothing
                pFields2 = Nothing
                pTable2 = Nothing
                pDataset = pDSEnum.Next

            Loop

            pDSEnum = Nothing
            pDoms = Nothing
            pCursor = Nothing
            pCursor2 = Nothing

            ' Return editable workspace
            CreateDataBase = pEditWorkspace

        Catch ex As Exception
            LogError(ex.ToString)
            CreateDataBase = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Copies the source class's alias and model name to the target. An empty alias falls back to
    ''' the dataset name, and an empty model name falls back to the alias; for example, alias "  "
    ''' on a dataset named Roads gives both alias and model Roads. Nothing happens if either class
    ''' is Nothing.
    ''' </summary>
    Private Sub SetAliasAndModel(ByRef pTargetClass As IFeatureClass, ByRef pSourceClass As IFeatureClass)

        Try

            Dim pTargetClassSchemaEdit As IClassSchemaEdit
            Dim pCurDataset As IDataset
            Dim pIModelInfo As IModelInfo
            Dim pTargetObjectClass As IObjectClass

            Dim strAliasName As String
            Dim strModelName As String = ""
            Dim pSchemaLock As ISchemaLock

            ' Check Context
            If (Not pTargetClass Is Nothing) And (Not pSourceClass Is Nothing) Then
                ' Get AliasName of Source
                strAliasName = Trim(pSourceClass.AliasName)
                ' Trim makes an all-blank alias count as empty.
                If Len(strAliasName) = 0 Then
                    ' Use table name if no aliasname
                    If TypeOf pSourceClass Is IDataset Then
                        pCurDataset = CType(pSourceClass, IDataset)
                        strAliasName = pCurDataset.Name
                    End If
                End If
                ' Get ModelName of Source (for Oracle?)
                If TypeOf pSourceClass Is IModelInfo Then
                    pIModelInfo = CType(pSourceClass, IModelInfo)
                    strModelName = Trim(pIModelInfo.ModelName)
                End If
                If Len(strModelName) = 0 Then
                    ' Use aliasname if no modelname
                    strModelName = strAliasName
                End If

                ' Set target
                pTargetObjectClass = pTargetClass
                pTargetClassSchemaEdit = pTargetObjectClass
                pSchemaLock = pTargetObjectClass

                ' Set AliasName and Modelname of Destination
                pSchemaLock.ChangeSchemaLock(esriSchemaLock.esriExclusiveSchemaLock)
                ' The alias and model changes need the exclusive schema lock taken just above; the
                ' lock is returned to shared afterward.
                pTargetClassSchemaEdit.AlterAliasName(strAliasName)
                pTargetClassSchemaEdit.AlterModelName(strModelName)
                pSchemaLock.ChangeSchemaLock(esriSchemaLock.esriSharedSchemaLock)

            End If

        Catch ex As Exception
            ' Failures are only logged, so the target keeps whatever alias and model name it had.
            LogError(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Copies values by field name from a source row into a row buffer, skipping the OID field and
    ''' any non-editable field. Source fields with no match in the destination, where FindField
    ''' returns -1, are ignored. The loop index is Short, so field counts must stay within its
    ''' range.
    ''' </summary>
    Private Sub AddFields(ByRef pRowBuffer As IRowBuffer, ByRef pRow As IRow)

        Try

            Dim pDestFields As IFields = pRowBuffer.Fields
            Dim pSourceFields As IFields = pRow.Fields
            Dim iFieldIdx As Integer
            Dim iField As Short

            For iField = 0 To pSourceFields.FieldCount - 1
                Dim pSourceField As IField = pSourceFields.Field(iField)
                If pSourceField.Type <> esriFieldType.esriFieldTypeOID And pSourceField.Editable Then
                    iFieldIdx = pDestFields.FindField(pSourceField.Name)
                    If iFieldIdx <> -1 Then
                        pRowBuffer.Value(iFieldIdx) = pRow.Value(CInt(iField))
                    End If
                End If

            Next

        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Builds a text symbol with the given font name, style flags and size, zero angle,
    ''' left-to-right text and bottom-left alignment. It returns Nothing after logging on failure;
    ''' the ByRef arguments are only read.
    ''' </summary>
    Private Function MakeTextSymbol(ByRef strFont As String, _
                                    ByRef dFontSize As Double, _
                                    ByRef bBold As Boolean, _
                                    ByRef bItal As Boolean, _
                                    ByRef bUndLn As Boolean) As ITextSymbol

        Try

            Dim pRGBColor As IRgbColor
            Dim pFont As stdole.IFontDisp
            Dim pFontSymbol As ISimpleTextSymbol

            pFontSymbol = New TextSymbol
            pFont = New stdole.StdFont

            'Set font properties
            pFont.Name = strFont
            pFont.Bold = bBold
            pFont.Italic = bItal
            pFont.Underline = bUndLn
            pFontSymbol.Font = pFont

            'Set symbol properies
            pRGBColor = New RgbColor
            ' The color is a new RgbColor left at its default values.
            pFontSymbol.Color = pRGBColor
            pFontSymbol.Angle = 0
            pFontSymbol.RightToLeft = False
            pFontSymbol.Size = dFontSize
            pFontSymbol.VerticalAlignment = esriTextVerticalAlignment.esriTVABottom
            pFontSymbol.HorizontalAlignment = esriTextHorizontalAlignment.esriTHALeft

            MakeTextSymbol = CType(pFontSymbol, ITextSymbol)

        Catch ex As Exception
            LogError(ex.ToString)
            MakeTextSymbol = Nothing
        End Try

    End Function

#End Region

End Class
