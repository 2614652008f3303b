' Changes the icon of a command on the application's main menu bar. The bar is found by its UID,
' the command within it is found by the given name, and a bitmap embedded as a resource alongside
' pCmdType becomes the command's face picture. If the bar or the command is not found, nothing
' changes; other errors are logged.
Option Compare Text

Imports System.Drawing
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.COMSupport
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto


' ------------------------------------------------------------------------------
' Routines OPERATIONS ON the mxd object
' ------------------------------------------------------------------------------
Public Module modMxSupport
    Public Sub ToggleMenuIcon(ByVal pCmdType As Type, ByVal sBitmapName As String, ByVal sCmdName As String, ByVal document As IDocument)
        Try
            Dim pUid As ESRI.ArcGIS.esriSystem.UID
            Dim pCmds As ESRI.ArcGIS.Framework.ICommandBars
            Dim pItem As ICommandItem
            pCmds = document.CommandBars
            pUid = New UID
            pUid.Value = "Menu"
            pItem = pCmds.Find(pUid, False, False)
            If Not pItem Is Nothing Then
                If TypeOf pItem Is ICommandBar Then
                    Dim pMenu As ICommandBar
                    pMenu = pItem
                    pUid = New UID
                    pUid.Value = sCmdName
                    pItem = pMenu.Find(pUid, False)
                    If Not pItem Is Nothing Then
                        Dim pBitmap As Bitmap
                        ' The Bitmap(Type, String) constructor reads a manifest resource named
                        ' sBitmapName from the namespace of pCmdType's assembly. The name must
                        ' therefore match an embedded resource, or the constructor throws and the
                        ' error is logged.
                        pBitmap = New Bitmap(pCmdType, sBitmapName)
                        pItem.FaceID = OLE.GetIPictureDispFromBitmap(pBitmap)
                        pBitmap.Dispose()
                    End If
                End If
            End If
        Catch ex As Exception
            LogError(ex.ToString)

        End Try
    End Sub

End Module
