' Copies the features of the FirePerimeter layer into a new personal geodatabase (.mdb) in a
' folder the user chooses. OnClick asks for the folder with a catalog dialog, passes the folder
' through GstopNaming.EnsureExportPath, and then calls ExportGDB. ExportGDB names the .mdb with
' GstopNaming.GetExportFileName. It refuses to overwrite an existing file, creates the database,
' adapts the field names to it, and converts the layer's feature class into a class named
' FirePolygon. Enabled also refreshes the shared g_HasFimtWorkSpace flag that other commands read.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Geodatabase

Public NotInheritable Class cmdExportPerimToGDB
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

    Private m_application As IApplication
    Private mMxApp As IMxApplication
    Private mEditor As IEditor

    'class constructor
    Public Sub New()
        MyBase.New()

        MyBase.m_caption = "Export FirePolygon Layer To GeoDatabase"
        MyBase.m_message = "Export FirePolygon Layer To Personal GeoDatabase."
        MyBase.m_toolTip = "Export FirePolygon Layer To GeoDatabase"
        MyBase.m_name = "FIMTUtilitiesNET_cmdExportPerimToGDB"

        Try
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub


    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then Exit Sub
        m_application = hook
        ' TryCast leaves mMxApp as Nothing for hosts that are not ArcMap. Enabled already returns
        ' False in that case through m_enabled.
        mMxApp = TryCast(m_application, ESRI.ArcGIS.ArcMapUI.IMxApplication)
        mEditor = GetEditor()
        If g_App Is Nothing Then
            g_App = m_application
        End If

        If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
            m_enabled = True
        Else
            m_enabled = False
        End If
    End Sub


    'a Perimeter layer must be present in the map for the button to be enabled
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try
                Enabled = MyBase.Enabled


                'Check if a GDB is active and get it.
                If Enabled Then 'we have a GDB
                    ' Writing the global here keeps g_HasFimtWorkSpace current for other commands,
                    ' such as the Edit Incident button, which only read it.
                    g_HasFimtWorkSpace = HasFimtWorkspace()
                    Enabled = g_HasFimtWorkSpace
                End If
                'check if a perimeter layer is present in the map
                If Enabled Then 'we have a GDB
                    Dim pInfo As clsFIMTLayerInfo = GetFIMTLayerInfo(mMxApp, "FirePerimeter")
                    Enabled = Not (pInfo.CurrentLayer Is Nothing)
                    If Enabled Then
                        ' The layer must exist and must also contain at least one feature;
                        ' otherwise there would be nothing to export.
                        Enabled = LayerHasFeatures(pInfo.CurrentLayer)
                    End If

                End If

            Catch
                Enabled = False
            End Try
        End Get
    End Property


    'when clicked, export the perimeter to a personal GDB
    Public Overrides Sub OnClick()

        Try

            Dim OutPath As String
            ' An empty result means the dialog was cancelled or failed, and then nothing is
            ' exported.
            OutPath = Trim(GetOutputFolder)
            If Len(OutPath) > 0 Then
                OutPath = GstopNaming.EnsureExportPath(OutPath)
                ExportGDB(OutPath)
            End If

        Catch error_res As Exception
            LogError(error_res.ToString)
        End Try
    End Sub

    Private Function GetOutputFolder() As String

        Try

            Dim cEnumGxObject As ESRI.ArcGIS.Catalog.IEnumGxObject = Nothing
            Dim cGXDlg As ESRI.ArcGIS.CatalogUI.IGxDialog = New ESRI.ArcGIS.CatalogUI.GxDialogClass()
            Dim cFilter As IGxObjectFilter = New GxFilterBasicTypesClass
            With cGXDlg
                .RememberLocation = True
                .ObjectFilter = cFilter
                .AllowMultiSelect = False
                .Title = "Select Destination Folder"
                .ButtonCaption = "Open"
            End With

            Dim cGXObj As ESRI.ArcGIS.Catalog.IGxObject
            Dim sResultOutputPath As String

            ' The 0 is the parent window handle. Only the first selected object is taken, because
            ' multi-select is turned off.
            If cGXDlg.DoModalOpen(0, cEnumGxObject) = True Then
                cGXObj = cEnumGxObject.Next
                sResultOutputPath = cGXObj.FullName
            Else
                sResultOutputPath = ""
            End If
            Return sResultOutputPath

        Catch error_res As Exception
            LogError(error_res.ToString)
            ' Returning an empty string makes OnClick skip the export.
            Return ""
        End Try
    End Function

    Public Sub ConvertFeatureClass(ByRef pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass, _
                                   ByRef pOutWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace)
        'make a new name for the output dataset
        Try
            Dim pInDataset As IDataset = DirectCast(pFeatureClass, IDataset)
            Dim pInFClassName As IFeatureClassName = DirectCast(pInDataset.FullName, IFeatureClassName)
            Dim pInWorkspace As IWorkspace = pInDataset.Workspace

            Dim pOutDataset As IDataset = DirectCast(pOutWorkspace, IDataset)
            Dim outWorkspaceName As IWorkspaceName = DirectCast(pOutDataset.FullName, IWorkspaceName)
            'Create the output feature class name
            Dim pOutFClassName As IFeatureClassName = New FeatureClassName
            Dim pOutDatasetName As IDatasetName = DirectCast(pOutFClassName, IDatasetName)
            ' The output class is always named NewFeatClass1 in the target workspace, whatever the
            ' input is called.
            pOutDatasetName.Name = "NewFeatClass1"
            pOutDatasetName.WorkspaceName = outWorkspaceName

            'Create qualifed fieldnames
            Dim pFields As IFields = pFeatureClass.Fields
            Dim pNewFields As IFields = Nothing
            Dim pFieldChecker As IFieldChecker = New FieldChecker
            pFieldChecker.InputWorkspace = pInWorkspace
            pFieldChecker.ValidateWorkspace = pOutWorkspace
            ' Validate fills pNewFields with copies of the input fields whose names are adjusted
            ' to be legal in the output workspace. The conversion below uses this adjusted field
            ' set.
            pFieldChecker.Validate(pFields, Nothing, pNewFields)

            Dim pFDC As IFeatureDataConverter = New FeatureDataConverter
            ' The arguments mean no query filter, so every feature is copied. They also set no
            ' feature dataset, no geometry definition, an empty configuration keyword, a flush
            ' every 100 features, and a parent window handle of 0.
            pFDC.ConvertFeatureClass(pInFClassName, Nothing, Nothing, pOutFClassName, Nothing, pNewFields, "", 100, 0)

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub ExportGDB(ByRef OutPath As String)

        Dim pLayerInfo As clsFIMTLayerInfo
        Try
            Dim IncidentInfo As IIncidentInfo = GetIncidentInfo()
            pLayerInfo = GetFIMTLayerInfo(mMxApp, "FirePerimeter")
            Dim PerimFeatureLayer As IFeatureLayer = pLayerInfo.CurrentLayer
            Dim PerimFileName As String = GstopNaming.GetExportFileName(IncidentInfo, PerimFeatureLayer)
            ' The check runs before anything is created. For example, folder D:\out with file name
            ' P checks D:\out\P.mdb, and if that file exists, the export stops.
            If System.IO.File.Exists(OutPath & "\" & PerimFileName & ".mdb") Then
                MsgBox(OutPath & "\" & PerimFileName & ".mdb already exists. FIMT can't overwrite existing MDB files." & vbCrLf & vbCrLf & "Please pick a new output directory.", vbCritical, "FIMT Export Perimeter")
                Exit Sub
            End If
            'Create an access personal geodatabase
            Dim pWSFactoryType As Type = CreateObject("esriDataSourcesGDB.AccessWorkspaceFactory").GetType()
            Dim pWorkspaceFactory As IWorkspaceFactory = DirectCast(Activator.CreateInstance(pWSFactoryType), IWorkspaceFactory)
            ' This creates the new .mdb named PerimFileName inside OutPath and returns its
            ' workspace name.
            Dim pWorkspaceName As IWorkspaceName = pWorkspaceFactory.Create(OutPath, PerimFileName, Nothing, 0)
            'Set the output dataset name.
            Dim pFClassName As IFeatureClassName = New FeatureClassName
            Dim pOutDatasetName As IDatasetName = DirectCast(pFClassName, IDatasetName)
            pOutDatasetName.Name = "FirePolygon"
            pOutDatasetName.WorkspaceName = pWorkspaceName
            Dim pFClass As IFeatureClass = PerimFeatureLayer.FeatureClass
            Dim pDataset As IDataset = pFClass
            Dim pInFCName As IFeatureClassName = pDataset.FullName
            'Execute the FeatureDataConverter
            Dim pNewFields As IFields = Nothing
            Dim pFieldChecker As IFieldChecker = New FieldChecker
            pFieldChecker.InputWorkspace = pDataset.Workspace
            ' The field checker validates against the newly created database, so the field names
            ' fit the target format.
            pFieldChecker.ValidateWorkspace = pWorkspaceFactory.OpenFromFile(pWorkspaceName.PathName, 0)
            pFieldChecker.Validate(pFClass.Fields, Nothing, pNewFields)
            Dim pFeatDataConvert As New FeatureDataConverter
            pFeatDataConvert.ConvertFeatureClass(pInFCName, Nothing, Nothing, pFClassName, Nothing, pNewFields, "", 100, 0)

            ' This message is reached only if the conversion threw nothing; any failure goes to
            ' the log without a message.
            MsgBox("Perimeter Feature Layer created in:" & vbCrLf & OutPath & "\" & PerimFileName & ".mdb   ")

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

End Class
