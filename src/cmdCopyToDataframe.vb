' Adds the current incident's layers to the active data frame, unless that frame already draws
' data from the incident workspace. OnClick reads the incident info and checks the focus map with
' IsIncidentInMap. If the incident is absent, it passes the application, workspace, a title and
' the focus map to LoadFIMTlayers, then refreshes the table of contents, marks the document as
' changed and redraws. Unlike the archive command, this one stays enabled during an edit session.
Option Compare Text
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry

Public NotInheritable Class cmdCopyToDataframe
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

    ''' <summary>
    ''' Set from the hook in OnCreate; OnClick reads the document from it.
    ''' </summary>
    Private m_application As IApplication

    Public Sub New()
        MyBase.New()

        m_caption = "Copy Incident Layers to Dataframe"
        m_message = "Copy the layers for the current FIMT incident into the active data frame."
        m_toolTip = "Copy Incident Layers to Dataframe"
        m_name = "FIMTUtilitiesNET_cmdCopyToDataframe" 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand1")

        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try

    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_application = CType(hook, IApplication)

            'Disable if it is not ArcMap
            If g_App Is Nothing Then g_App = m_application
            If TypeOf hook Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Needs only the base enabled state and a loaded incident workspace; editing state is not
    ''' checked.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try
                Enabled = MyBase.Enabled AndAlso g_HasFimtWorkSpace
            Catch
                Enabled = False
            End Try
        End Get
    End Property

    Public Overrides Sub OnClick()
        Try
            'start wait cursor
            Dim pMxApp As IMxApplication
            Dim pMxDoc As IMxDocument
            Dim pDirty As IDocumentDirty
            Dim sTitle As String
            Dim pWksp As IWorkspace
            Dim pCursor As IMouseCursor
            Dim pIncInfo As IIncidentInfo

            pCursor = New MouseCursor
            pCursor.SetCursor(2)

            pIncInfo = GetIncidentInfo()
            pWksp = pIncInfo.IncidentWorkspace
            ' The focus map is the data frame that is tested and then filled, so the user picks
            ' the target by activating a frame before clicking.
            pMxDoc = CType(m_application.Document, IMxDocument)
            pDirty = CType(pMxDoc, IDocumentDirty)

            'Test to see if this data frame is the one that contains the
            'current FIMT workspace.  If so, remind the user to activate a
            'different data frame and try again.
            If Not (IsIncidentInMap(pMxDoc.FocusMap, pWksp)) Then
                pMxApp = CType(m_application, ESRI.ArcGIS.ArcMapUI.IMxApplication)
                ' Name, unit id and number are joined with "::", so Ridge, CA1 and 0042 give
                ' Ridge::CA1::0042 as the title for LoadFIMTlayers.
                sTitle = pIncInfo.IncidentName & "::" & pIncInfo.IncidentUnitId & "::" & pIncInfo.IncidentNumber
                LoadFIMTlayers(pMxApp, pWksp, sTitle, pIncInfo, pMxDoc.FocusMap)
                ' pMxApp is the same object cast back, so m_application still refers to the host
                ' application.
                m_application = CType(pMxApp, ESRI.ArcGIS.Framework.IApplication)
                pMxDoc.UpdateContents()
                ' Marks the document as changed, so the added layers count as unsaved changes.
                pDirty.SetDirty()
                m_application.RefreshWindow()
            Else
                MsgBox("This data frame already contains the current FIMT Incident.  " & _
                  "Please activate another data frame and try again.", MsgBoxStyle.Critical, "Copy To Dataframe")
            End If

        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Walks every layer of the map, including layers inside group layers (Nothing filter,
    ''' recursive True). Returns True at the first feature layer whose feature class's workspace is
    ''' the same object as pWksp. The test compares references with Is, not paths.
    ''' </summary>
    Private Function IsIncidentInMap( _
          ByRef pMap As IMap, _
          ByRef pWksp As IWorkspace) As Boolean

        Dim bFound As Boolean
        Dim pEnumLayer As IEnumLayer
        Dim pFeatLayer As IFeatureLayer
        Dim pDS As IDataset
        Dim pLayer As ILayer

        Try
            bFound = False
            pLayer = Nothing
            pFeatLayer = Nothing
            ' An empty map skips enumeration and returns False.
            If pMap.LayerCount > 0 Then
                pEnumLayer = pMap.Layers(Nothing, True)
                pEnumLayer.Reset()
                pLayer = pEnumLayer.Next
                Do While Not (pLayer Is Nothing)
                    If TypeOf pLayer Is IFeatureLayer Then
                        pFeatLayer = CType(pLayer, IFeatureLayer)
                        pDS = CType(pFeatLayer.FeatureClass, IDataset)
                        ' A feature layer whose feature class gives no dataset, such as one with a
                        ' broken source, is skipped rather than failing the search.
                        If Not (pDS Is Nothing) AndAlso pDS.Workspace Is pWksp Then
                            bFound = True
                            Exit Do
                        End If
                    End If
                    pLayer = pEnumLayer.Next
                Loop
            End If

            pLayer = Nothing
            pFeatLayer = Nothing
            Return bFound

        Catch ex As Exception
            ' On error the result is False, so OnClick goes on to load the layers.
            LogError(ex.ToString)
            Return False
        End Try

    End Function

End Class
