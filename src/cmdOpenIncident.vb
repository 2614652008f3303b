Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.ArcMapUI
Imports System.IO

''' <summary>
''' Toolbar command that opens an incident database chosen in frmOpenGeoDb. It is enabled only in
''' ArcMap and while g_IsEditing is False.
''' </summary>
Public NotInheritable Class cmdOpenIncident
    Inherits BaseCommand

    ' ArcGIS Snippet Title: 
    ' Command to Open an Incident
    '
    ' Long Description:
    ' This procedure contains functions to Open an Existing FIMT incident

    Private m_application As IApplication

    Public Sub New()
        MyBase.m_caption = "Open Incident"
        MyBase.m_message = "Open an existing FIMT incident."
        MyBase.m_toolTip = "Open Incident"
        MyBase.m_name = "FIMTUtilitiesNET_cmdOpenIncident"

        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"

        Catch ex As Exception
            Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

#Region "Overridden Class Methods"

    ''' <summary>
    ''' Occurs when this command is created
    ''' </summary>
    ''' <param name="hook">Instance of the application</param>
    ''' <remarks></remarks>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        Try
            If Not hook Is Nothing Then

                m_application = CType(hook, IApplication)

                'Get the global application object if not yet set
                If g_App Is Nothing Then
                    g_App = m_application
                End If

                'Disable if it is not ArcMap
                If TypeOf hook Is IMxApplication Then
                    m_enabled = True
                Else
                    m_enabled = False
                End If

            End If

        Catch ex As Exception
            ' Unlike the other handlers, OnCreate failures here are shown in a message box, not
            ' logged.
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Error Message")
        End Try

    End Sub

    ''' <summary>
    ''' From the BaseCommand Documentation
    ''' Enables and disables commands and tools dynamically. Overload functionality only if you want to enable/disable a command based on a specific rule
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Dim bResult As Boolean

            Try
                bResult = MyBase.Enabled
                If bResult Then
                    ' g_IsEditing is not refreshed here. It keeps whatever value another command,
                    ' such as cmdNewIncident.Enabled, last set.
                    bResult = Not g_IsEditing
                End If

                Return bResult
            Catch
                Return False
            End Try

        End Get
    End Property
    ''' <summary>
    ''' Occurs when this command is clicked
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub OnClick()

        ' Created outside the Try so the Catch can restore the cursor.
        Dim pArrowCur As New MouseCursor

        Try

            ' Make sure that the styles for symbology are included in this assembly.

            EnsureFimtStyles()

            Using frm As New frmOpenGeoDb

            frm.ShowDialog()

            With frm

                If .Cancelled Then
                    .Close()
                    MsgBox("Incident Open Cancelled!", MsgBoxStyle.Exclamation, "Open Incident")
                Else

                    pArrowCur.SetCursor(2)
                    Application.DoEvents()

                    SetMXStatusMsg("Opening incident database...")
                    Application.DoEvents()

                    OpenFIMTIncident(m_application, .Path)

                    .Close()

                    Application.DoEvents()

                    SetMXStatusMsg("Incident database open.")
                    Application.DoEvents()

                    pArrowCur.SetCursor(0)

                    ' Contents and view are refreshed so the layers just opened appear straight
                    ' away.
                    Dim pMXDoc As IMxDocument = CType(m_application.Document, IMxDocument)

                    pMXDoc.UpdateContents()
                    pMXDoc.ActiveView.Refresh()

                End If

            End With

            End Using

        Catch ex As Exception
            pArrowCur.SetCursor(0)
            LogError(ex.ToString)
        End Try

    End Sub

#End Region

End Class
