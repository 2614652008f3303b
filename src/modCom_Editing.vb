' Reports whether an ArcMap edit session is active: GetEditor looks up the Editor extension by its
' ProgID, and EditInProgress reads that extension's edit state.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices.Marshal
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.GeoDatabaseDistributed

Public Module modCom_Editing

    'Returns TRUE if we are currently editing a layer
    Public Function EditInProgress(ByVal App As IApplication) As Boolean
        Dim pEditor As IEditor

        Try

            pEditor = GetEditor()
            ' If the extension is missing, pEditor is Nothing and reading EditState throws, so the
            ' Catch logs the error and returns False.
            EditInProgress = pEditor.EditState = esriEditState.esriStateEditing
        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)

            EditInProgress = False
        End Try
    End Function

    'Returns the ArcMap editor extension
    Public Function GetEditor() As IEditor

        Dim pUID As UID

        pUID = New UID

        pUID.Value = "esriEditor.Editor"

        ' TryCast gives Nothing rather than throwing when no IEditor is found.
        GetEditor = TryCast(My.ArcMap.Application.FindExtensionByCLSID(pUID), IEditor)

    End Function

End Module
