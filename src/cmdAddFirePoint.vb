Option Compare Text
Imports Fimt.modCreateFire
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geodatabase
Imports envs = Fimt.modCom_Extension

''' <summary>
''' ArcMap command that makes the create-firepoint edit task current. Features are created by that
''' task, not here.
''' </summary>
Public NotInheritable Class cmdAddFirePoint
    Inherits BaseCommand

    Private mMxApp As IMxApplication
    Private mApp As IApplication
    Private mEditor As IEditor

    Private mApp2 As IApplication
    Private mEditor2 As IEditor

    Private mlTypeCode As Integer
    Private mlUnitOfMeasure As Integer

    Private Const EDITTASK_NAME = "FIMT(NET): Create firepoint"
    Private Const TOOL_NAME = "Create firepoint"

    Public Sub New()
        m_caption = "Create FirePoint" 'localizable text 
        m_message = "Create new FIMT fire-point features." 'localizable text
        m_toolTip = "Create Fire Point"  'localizable text
        m_name = "FIMTEditingNET_CreateFirePoint" 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")

        Dim sBitMap As String = "Bitmap"
        Try
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Create firepoint Invalid " + sBitMap)
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        Try
            If Not hook Is Nothing Then

                mApp = hook

                'Disable if it is not ArcMap
                If TypeOf (hook) Is IMxApplication Then
                    m_enabled = True
                Else
                    m_enabled = False
                End If

                ' If the hook is not an IMxApplication, this cast throws and is logged. mMxApp and
                ' mEditor stay Nothing, and m_enabled is already False.
                mApp2 = mApp
                mMxApp = mApp
                mEditor = GetEditor()


                mlTypeCode = -9
                mlUnitOfMeasure = -9

            End If

        Catch ex As Exception
            envs.LogError(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' MyBase.Enabled comes first, so hooks that are not ArcMap stay disabled. Then come the edit
    ''' session, FIMT workspace and editable FirePoint layer checks.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try

                Dim lFeatLayerInfo As clsFIMTLayerInfo

                Dim enbable = MyBase.Enabled

                If enbable = True Then

                    enbable = EditInProgress(mMxApp)

                End If

                If enbable = True Then

                    enbable = HasFimtWorkspace()

                End If

                If enbable = True Then
                    lFeatLayerInfo = GetFIMTLayerInfo(mMxApp, "FirePoint")

                    If lFeatLayerInfo Is Nothing Then
                        Return False
                    Else
                        enbable = Not (lFeatLayerInfo.CurrentLayer Is Nothing)

                        If enbable = True Then

                            enbable = LayerIsEditable(lFeatLayerInfo.CurrentLayer)

                        End If
                    End If

                End If

                Return enbable

            Catch ex As Exception
                envs.LogError(ex.ToString)
                Return False
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Boolean function to indicate if the command is
    ''' checked or not. It uses tool-specific functions
    ''' to determine is the current edit sketch tool is 
    ''' active.  
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' The Create firepoint tool is a sketch edit tool, so first IsSketchToolActive()
    ''' must pass to see if any sketch edit tool is current. If true, the IsCommandActive() 
    ''' uses the CurrentTask property of the Editor to get the currently active edit sketch
    ''' tool and compares it with this command here, returning True if it matches or False
    ''' otherwise. 
    ''' </remarks>
    Public Overrides ReadOnly Property Checked() As Boolean
        Get
            Return (IsSketchToolActive() = True) AndAlso (IsCommandActive() = True)
        End Get
    End Property
    ''' <summary>
    ''' Matches by task type, so any clsCreateFirePointTaskNet instance counts. Any exception, such
    ''' as a missing editor, reads as inactive.
    ''' </summary>
    Private Function IsCommandActive() As Boolean

        Dim bIsActive As Boolean = False
        Try

            Dim pEditor As IEditor = GetEditor()
            Dim pTask As IEditTask

            pTask = pEditor.CurrentTask

            bIsActive = TypeOf pTask Is clsCreateFirePointTaskNet

        Catch ex As Exception
            bIsActive = False
        End Try

        Return bIsActive

    End Function
    Public Overrides Sub OnClick()
        Try
            ' A new task instance is made on every click.
            ActivateSketchTool(New clsCreateFirePointTaskNet)

        Catch ex As Exception
            envs.LogError(ex.ToString)
        End Try
    End Sub

End Class
