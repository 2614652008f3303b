' Returns the focus map of the given application's document by viewing the application as
' IApplication and its document as IMxDocument.
Option Compare Text
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework

Module modGetFocusMap

    Public Function GetFocusMap(ByRef MXApp As IMxApplication) As IMap

        Try
            Dim pMxDoc As IMxDocument
            Dim pApp As IApplication

            ' Any failure is logged and yields Nothing. Callers then fail on first use of the map
            ' inside their own Try blocks.
            pApp = MXApp
            pMxDoc = pApp.Document
            GetFocusMap = pMxDoc.FocusMap

        Catch ex As Exception
            LogError(ex.ToString)
            GetFocusMap = Nothing
        End Try

    End Function

End Module
