' Offers a button that switches the editor to a sketch tool driven by clsCreateFirelineTaskNET, so
' the user can draw FIMT fireline features. Enabled requires an edit session, a FIMT workspace,
' and an editable current FireLine layer. Checked shows the button pressed only while the sketch
' tool is active and the editor's current task is that task type.
Option Compare Text

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs

Imports System.Windows.Forms

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.systemUI


Public NotInheritable Class cmdCreateFireLine
    Inherits BaseCommand

    Private m_application As IApplication
    Private mMxApp As IMxApplication
    Private mEditor As IEditor

    Private mlTypeCode As Integer
    Private mlUnitOfMeasure As Integer

    Private Const EDITTASK_NAME As String = "FIMT(NET): Create fireline"
    Private Const TOOL_NAME As String = "Create Firelines"

    Public Sub New()

        'Base class constructor automatically called.

        m_caption = "Create Fireline"
        m_message = "Create new FIMT fireline features."
        m_toolTip = "Create Fireline"
        m_name = "FIMTEditingNET_CreateFireline"

        Try

        Catch ex As System.Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Create Firelines Invalid Bitmap")
        End Try

    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        Try
            If Not hook Is Nothing Then

                m_application = DirectCast(hook, IApplication)

                ' The shared global application is set only by the first command to be created.
                ' Later commands leave it as it is.
                If modEditingGlobals.g_App Is Nothing Then
                    modEditingGlobals.g_App = m_application
                End If

                ' Set enabled flag
                If TypeOf hook Is IMxApplication Then
                    m_enabled = True
                Else
                    m_enabled = False
                End If

                ' hook is assigned without a cast. A hook that does not implement IMxApplication
                ' fails here, so the Catch logs it and mEditor stays unset.
                mMxApp = hook
                mEditor = modCom_Editing.GetEditor()

                mlTypeCode = -9
                mlUnitOfMeasure = -9
            End If

        Catch ex As System.Exception
            modCom_Extension.LogError(ex.ToString)
        End Try

    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Dim bEnable As Boolean
            Dim pLayerInfo As clsFIMTLayerInfo

            Try

                ' The check starts from the base Enabled value, which reflects the m_enabled flag
                ' set in OnCreate.
                bEnable = MyBase.Enabled
                If bEnable Then bEnable = modCom_Editing.EditInProgress(mMxApp)
                If bEnable Then bEnable = modCom_Extension.HasFimtWorkspace()

                If bEnable Then
                    pLayerInfo = modCom_Mx.GetFIMTLayerInfo(mMxApp, "FireLine")
                    If pLayerInfo Is Nothing Then Return False
                    bEnable = (pLayerInfo.CurrentLayer IsNot Nothing)
                    If bEnable Then bEnable = modCom_Mx.LayerIsEditable(pLayerInfo.CurrentLayer)
                End If

                Return bEnable

            Catch ex As System.Exception
                modCom_Extension.LogError(ex.ToString)
                Return False
            End Try
        End Get
    End Property

    Public Overrides ReadOnly Property Checked() As Boolean
        Get

            If Not IsSketchToolActive() OrElse Not IsCommandActive() Then Return False

            Return True
        End Get
    End Property

    Private Function IsCommandActive() As Boolean
        Dim pEditor As IEditor
        Dim pEditTask As IEditTask
        Dim bReply As Boolean

        bReply = False

        Try
            pEditor = modCom_Editing.GetEditor()
            pEditTask = pEditor.CurrentTask

            ' Any failure, such as there being no editor, is treated as the task not being active,
            ' so Checked returns False instead of raising an error.
            bReply = (TypeOf pEditTask Is clsCreateFirelineTaskNET)

        Catch ex As System.Exception
            bReply = False

        End Try

        IsCommandActive = bReply
    End Function

    Public Overrides Sub OnClick()
        Try

            ' A new task instance is created on each click, and IsCommandActive recognises it by
            ' type alone.
            ActivateSketchTool(New clsCreateFirelineTaskNET)

        Catch ex As System.Exception
            modCom_Extension.LogError(ex.ToString)
        End Try

    End Sub

End Class
