' Adds an ArcMap command, listed under the FIMT Extension category, that opens the extension's
' shared log.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF.BaseClasses

Public NotInheritable Class cmdShowExtLog
    Inherits BaseCommand

    Private m_application As IApplication

    Public Sub New()
        MyBase.m_category = "FIMT Extension"
        MyBase.m_caption = "Show Extension Log"
        MyBase.m_message = "Shows the Extention Log for Errors and Messages"
        MyBase.m_toolTip = "Show Extension Log"
        MyBase.m_name = "FIMTExtensionNET_cmdShowExtLog"
        '   (unique id, less than 128 characters)
        Try

        Catch e As Exception
            System.Diagnostics.Trace.WriteLine(e.Message, "Invalid Bitmap")
        End Try

    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)

        If Not hook Is Nothing Then
            ' Keeps the hook as the application and enables the command only when the hook is
            ' ArcMap (IMxApplication); with no hook, the enabled state stays as the base class
            ' left it.
            m_application = hook
            ' Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If
        End If
    End Sub
    Public Overrides Sub OnClick()
        ' Opens the log held by the shared m_pLog object.
        m_pLog.ShowLog()
    End Sub
End Class
