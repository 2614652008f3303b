Option Explicit On
Imports System
Imports System.Drawing
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework

''' <summary>
''' Toolbar button that starts fire perimeter sketching by giving the sketch tool a
''' clsCreateFirePerimeterTaskNet. It is enabled only during an edit session on a FIMT workspace
''' that has an editable FirePerimeter layer.
''' </summary>
Public NotInheritable Class cmdCreateFirePerimeter
    Inherits BaseCommand

    '''  Description: Command class for the Create Fire Perimeter button in the FIMT Edit Tools toolbar

    Const TOOL_NAME As String = "Create Fire Polygon"
    Const EDITTASK_NAME As String = "FIMT(NET): Create fire polygon"
    ''' Private references to ArcMap's IMxApplication and the IEditor 
    Dim mMxApp As IMxApplication
    Dim mEditor As IEditor

    'Create a new instance of the cmdCreateFirePerimeter class.
    Public Sub New()
        MyBase.m_caption = TOOL_NAME
        MyBase.m_message = "Create new FIMT fire perimeter polygon features."
        MyBase.m_toolTip = TOOL_NAME
        MyBase.m_name = "FIMTEditingNET_CreateFirePolygon"

        Try
        Catch ex As Exception
            Trace.WriteLine(ex.Message, "Create Fire Polygon Invalid Bitmap")
        End Try
    End Sub

    Public Overrides ReadOnly Property Checked() As Boolean
        Get
            ' The button shows as pressed only while the sketch tool is active and the editor's
            ' current task is this command's task type.
            If Not (modSetSketchTool.IsSketchToolActive()) Then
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
            Dim ed As IEditor = GetEditor()
            Dim et As IEditTask = ed.CurrentTask

            ' TypeOf on Nothing is False, so having no current task reads as inactive. Any
            ' exception, such as having no editor, also gives False.
            bIsActive = TypeOf et Is clsCreateFirePerimeterTaskNet
        Catch ex As Exception
            bIsActive = False
        End Try

        Return bIsActive

    End Function


    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try
                ' Starts True so that each check runs only if all earlier ones passed. The first
                ' check that fails leaves the result False.
                Dim bInProgress As Boolean = True
                Dim LayerInfo As clsFIMTLayerInfo
                ' First check to see if edits are in progress on an edit session
                If bInProgress Then bInProgress = EditInProgress(mMxApp)

                If bInProgress Then
                    bInProgress = modCom_Extension.HasFimtWorkspace
                End If
                ' Now check that an editable FirePerimeter polygon layer has been set up in the map
                If bInProgress Then
                    LayerInfo = GetFIMTLayerInfo(mMxApp, "FirePerimeter")
                    ' A FirePerimeter layer that is not set up in the map disables the button.
                    If (LayerInfo Is Nothing) Then Return False

                    bInProgress = Not (LayerInfo.CurrentLayer Is Nothing)
                    If bInProgress Then

                        bInProgress = LayerIsEditable(LayerInfo.CurrentLayer)
                    End If
                End If
                LayerInfo = Nothing
                Return bInProgress
            Catch ex As Exception
                modCom_Extension.LogError(ex.ToString)
                Return False
            End Try
        End Get
    End Property


    Public Overrides Sub OnCreate(ByVal hook As Object)
        ' A Nothing hook leaves m_enabled at its default.
        If Not hook Is Nothing Then

            If TypeOf hook Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If
        ' Inialize references to the IMxApplication and the IEditor 
        Try
            ' If the hook is not an IMxApplication, this conversion throws. The error is logged
            ' and mEditor stays unset.
            mMxApp = hook
            mEditor = modCom_Editing.GetEditor
        Catch ex As Exception
            modCom_Extension.LogError(ex.ToString)
        End Try
    End Sub
    Protected Overrides Sub Finalize()
        Try
            mEditor = Nothing
            mMxApp = Nothing
        Catch ex As Exception
            modCom_Extension.LogError(ex.ToString)
        Finally
            MyBase.Finalize()
        End Try
    End Sub

    Public Overrides Sub OnClick()
        Try
            ' A new task instance is made on every click and handed to the sketch tool.
            Dim edittask As clsCreateFirePerimeterTaskNet = New clsCreateFirePerimeterTaskNet
            modSetSketchTool.ActivateSketchTool(edittask)
        Catch ex As Exception
            modCom_Extension.LogError(ex.ToString)
        End Try

    End Sub

End Class
