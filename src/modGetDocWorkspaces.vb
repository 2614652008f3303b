Option Compare Text

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.GeoDatabaseDistributed
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geoprocessing
Imports System
Imports System.Math
Imports System.Runtime.InteropServices.Marshal

Module modGetDocWorkspaces
    '************************************************************************************************************
    ' Description:   Return a collection of all workspaces present in the current document
    '************************************************************************************************************
    Friend Function GetDocWorkspaces(ByRef MXDoc As IMxDocument) As ISet
        ' Returns each workspace once, even when several datasets in the document share it.
        ' Datasets without a workspace are skipped. Any error is logged and Nothing is returned.
        Try
            Dim pEnumDs As IEnumDataset
            Dim pDs As IDataset
            Dim pWs As IWorkspace = Nothing
            Dim pSet As ISet = Nothing
            Dim docDatasets As ESRI.ArcGIS.CatalogUI.IDocumentDatasets

            '   Open IMxDocument Interface on Current MapDocument
            docDatasets = CType(MXDoc, IDocumentDatasets)

            '   Return Enumerator of Datasets
            pEnumDs = docDatasets.Datasets
            pSet = New ESRI.ArcGIS.esriSystem.Set

            pEnumDs.Reset()

            '   Create set of workspaces found in datasets
            pDs = pEnumDs.Next
            ' The loop ends when the enumerator returns Nothing.
            While Not pDs Is Nothing
                '   Get workspace object of data object

                If Not pDs.Workspace Is Nothing Then

                    pWs = pDs.Workspace

                    '   Add workspace object to set if not already in set
                    If Not pSet.Find(pWs) Then
                        pSet.Add(pWs)
                    End If

                End If
                pDs = pEnumDs.Next
            End While

            pEnumDs = Nothing
            docDatasets = Nothing
            pDs = Nothing
            pWs = Nothing
            Return pSet
        Catch ex As Exception

            LogError(ex.ToString)
            Return Nothing

        End Try

    End Function

End Module
