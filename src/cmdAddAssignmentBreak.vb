' Provides an ArcMap command that starts the sketch edit task for placing a floating assignment
' break point. The command is enabled only during an edit session on a FIMT workspace whose
' AssignmentBreak layer is present and editable. OnCreate stores the hook as the application and
' fills the shared g_App only if nothing has set it yet. OnClick hands a new
' clsAssessmentBrkEditTask to ActivateSketchTool. Checked shows the button as pressed while a
' sketch tool is active and that task is the editor's current task.
Option Compare Text
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geodatabase
Imports envs = Fimt.modCom_Extension
Imports Runtime = System.Runtime.InteropServices.RuntimeEnvironment
Imports System.Runtime.InteropServices

Public NotInheritable Class cmdAddAssignmentBreak
    Inherits BaseCommand

    Private m_application As IApplication
    Private mMXApp As IMxApplication
    Private mEditor As IEditor
    Private Workspace_Renamed As IWorkspace

    Public Sub New()
        m_caption = "Floating Assignment Break Tool" 'localizable text
        m_message = "Add a floating assignment break point not associated with a perimiter. Add by clicking its location."   'localizable text 
        m_toolTip = "Floating Assignment Break Tool"  'localizable text
        m_name = "FIMTEditingNET_cmdAddAssignmentBreak"  'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")

        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try

    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then

            m_application = hook
            mMXApp = TryCast(m_application, IMxApplication)

            ' The first command created sets the global application reference, and commands
            ' created later leave it unchanged.
            If g_App Is Nothing Then
                g_App = m_application
            End If

            mEditor = modCom_Editing.GetEditor()

            'Disable if it is not ArcMap
            If TypeOf (hook) Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If

        End If

    End Sub

    ''' <summary>
    ''' Each check runs only if the previous one passed, so the layer lookup happens only inside an
    ''' edit session on a FIMT workspace. The intermediate results are also written to the shared
    ''' g_HasFimtWorkSpace and g_IsEditing flags. Any exception disables the button.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try

                Dim bEnabled As Boolean = MyBase.Enabled

                If bEnabled = True Then

                    g_HasFimtWorkSpace = HasFimtWorkspace()
                    bEnabled = g_HasFimtWorkSpace

                End If

                If bEnabled = True Then

                    g_IsEditing = EditInProgress(m_application)
                    bEnabled = g_IsEditing

                End If

                If bEnabled = True Then
                    Dim lFeatLayerInfo As clsFIMTLayerInfo = GetFIMTLayerInfo(mMXApp, "AssignmentBreak")

                    bEnabled = Not (lFeatLayerInfo.CurrentLayer Is Nothing)

                    If bEnabled = True Then

                        bEnabled = LayerIsEditable(lFeatLayerInfo.CurrentLayer)


                    End If

                End If

                Return bEnabled

            Catch ex As Exception
                Return False
            End Try

        End Get
    End Property
    Public Overrides ReadOnly Property Checked() As Boolean
        Get
            Return (IsSketchToolActive() = True) AndAlso (IsCommandActive() = True)
        End Get
    End Property
    ''' <summary>
    ''' Returns True when the editor's current task is this tool's task type. Any failure while
    ''' reading the editor or its task counts as not active.
    ''' </summary>
    Private Function IsCommandActive() As Boolean

        Dim bIsActive As Boolean = False
        Try

            Dim pEditor As IEditor = GetEditor()
            Dim pTask As IEditTask

            pTask = pEditor.CurrentTask

            bIsActive = TypeOf pTask Is clsAssessmentBrkEditTask

        Catch ex As Exception
            bIsActive = False
        End Try

        Return bIsActive

    End Function
    Public Overrides Sub OnClick()
        Try

            ActivateSketchTool(New clsAssessmentBrkEditTask)


        Catch ex As Exception
            envs.LogError(ex.ToString)
        End Try

    End Sub

End Class
