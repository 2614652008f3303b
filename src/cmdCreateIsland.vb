' Offers an ArcMap button that starts an island-creation sketch: clicking it hands a new
' clsCreateIslandEditTask to modSetSketchTool.ActivateSketchTool. OnCreate keeps the hook and the
' editor. Enabled re-checks on each call that a FIMT workspace is set, an edit session is open and
' the AssignmentBreak layer is in the map and editable. Checked shows the button pressed while the
' sketch tool is active with this command's task current. Enabled also refreshes the shared flags
' g_HasFimtWorkSpace and g_IsEditing as it goes.
Option Explicit On
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geodatabase
Imports System.Drawing

Public NotInheritable Class cmdCreateIsland
    Inherits BaseCommand

    Const EDITTASK_NAME As String = "FIMT(NET): Create Island"

    '  Reference to the Editor's hosting application
    Private m_application As IApplication
    Dim mMXApp As IMxApplication
    Dim mEditor As IEditor

    '  Constructor
    Public Sub New()
        MyBase.m_caption = "Create Island"
        MyBase.m_message = "Create an island inside a FIMT fire perimeter polygon."
        MyBase.m_toolTip = "Create Island"
        MyBase.m_name = "FIMTEditingNET_cmdCreateIsland"

        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)

        If Not hook Is Nothing Then

            ' TryCast leaves m_application as Nothing for a hook that is not an IApplication.
            ' g_App is shared across commands, so only the first command to reach this line sets
            ' it.
            m_application = TryCast(hook, IApplication)
            If g_App Is Nothing Then g_App = m_application

            mMXApp = TryCast(m_application, IMxApplication)
            mEditor = modCom_Editing.GetEditor

            If TypeOf hook Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If

        End If
    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get

            Try
                ' MyBase.Enabled returns m_enabled from OnCreate, so a non-ArcMap hook disables
                ' the button before any other check runs.
                Dim bEnabled As Boolean = MyBase.Enabled
                ' First check if a fimt  incident workspace has been opened and has been set in the Workspace Manager
                If bEnabled Then
                    ' Each check runs only if the previous one passed, so the global flags keep
                    ' their older values when an earlier check fails.
                    g_HasFimtWorkSpace = HasFimtWorkspace()
                    bEnabled = g_HasFimtWorkSpace
                End If

                ' Now check if the user is editing (i.e edit session is open) 
                If bEnabled Then
                    g_IsEditing = EditInProgress(m_application)
                    bEnabled = g_IsEditing
                End If

                ' Now  check if the  AssignmentBreak layer is found in the map, and if it is editable 
                If bEnabled Then
                    Dim LayerInfo As clsFIMTLayerInfo = GetFIMTLayerInfo(m_application, "AssignmentBreak")
                    bEnabled = Not (LayerInfo.CurrentLayer Is Nothing)
                    If bEnabled Then
                        bEnabled = LayerIsEditable(LayerInfo.CurrentLayer)
                    End If
                End If
                Return bEnabled

            Catch
                ' Any exception raised during the checks leaves the button disabled instead of
                ' surfacing an error in the UI.
                Return False

            End Try
        End Get


    End Property
    Public Overrides ReadOnly Property Checked() As Boolean
        Get
            If Not (IsSketchToolActive()) Then
                Return False
            End If
            Return IsCommandActive()
        End Get
    End Property

    ' Check the currently active EditTask
    Private Function IsCommandActive() As Boolean
        Dim bIsActive As Boolean = False

        ' Check if the active task is this command's task
        Try
            Dim ed As IEditor = modCom_Editing.GetEditor()
            Dim et As IEditTask = ed.CurrentTask

            ' TypeOf on a Nothing task gives False, so having no current task reads as not
            ' checked.
            bIsActive = TypeOf et Is clsCreateIslandEditTask
        Catch
            bIsActive = False
        End Try

        Return bIsActive

    End Function


    Public Overrides Sub OnClick()

        Try

            ' Each click builds a fresh task object and makes it the sketch tool's current task.
            Dim editTool As clsCreateIslandEditTask = New clsCreateIslandEditTask
            modSetSketchTool.ActivateSketchTool(editTool)

        Catch ex As Exception
            modCom_Extension.LogError(ex.ToString)
        End Try


    End Sub
End Class
