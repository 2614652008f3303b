' Provides an ArcMap command that changes the unit assignments of every feature in the current
' edit selection. OnClick first loads the selected features' existing assignments into a
' clsUnitAssignmentDH through SetInitialVars, then runs DoUnitAssignForExistingFeature. Unless
' m_bFormCancelled is set, it writes the result back to each selected feature through
' AssignFeatures and refreshes the active view. Both passes walk the selection inside their own
' editor operation and abort it if an exception occurs.
Option Compare Text
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports System.Runtime.InteropServices
Imports envs = Fimt.modCom_Extension

Public NotInheritable Class cmdAssignToUnit
    Inherits BaseCommand


    Private Const TOOL_NAME = "Assign To Unit"
    Private m_MxApp As IMxApplication


    Public Sub New()
        m_caption = TOOL_NAME  'localizable text
        m_message = "Change the zone, branch, division, or sector assignments of the selected FIMT incident features." 'localizable text
        m_toolTip = TOOL_NAME  'localizable text
        m_name = "FIMTEditingNET_AssignToUnit" 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")

        Try
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Assign To Unit Invalid Bitmap")
        End Try
    End Sub
    ''' <summary>
    ''' Requires an open edit session, a FIMT workspace and at least one selected feature, checked
    ''' in that order. Any exception, such as no editor being available, returns False.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try

                Dim bLayersEditable As Boolean

                bLayersEditable = True

                If bLayersEditable = True Then

                    bLayersEditable = EditInProgress(m_MxApp)

                End If

                If bLayersEditable = True Then

                    bLayersEditable = HasFimtWorkspace()

                End If

                If bLayersEditable = True Then
                    Dim pEditor As IEditor = GetEditor()
                    bLayersEditable = (pEditor.SelectionCount > 0)

                End If

                Return bLayersEditable

            Catch ex As Exception
                envs.LogError(ex.ToString)
                Return False
            End Try
        End Get
    End Property

    Public Overrides Sub OnCreate(ByVal hook As Object)

        If Not hook Is Nothing Then

            'Disable if it is not ArcMap
            If TypeOf (hook) Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If

        End If

        Try

            ' If the hook is not an IMxApplication, m_MxApp stays Nothing.
            m_MxApp = TryCast(hook, IMxApplication)
        Catch ex As Exception
            envs.LogError(ex.ToString)
        End Try
    End Sub

    Protected Overrides Sub Finalize()
        Try

            m_MxApp = Nothing

        Catch ex As Exception
            envs.LogError(ex.ToString)
        End Try

        MyBase.Finalize() ' If exception occurs, finalizer call is still made to the base class
    End Sub


    Public Overrides Sub OnClick()
        Try


            Dim pWkspace As IWorkspace = GetFIMTWorkspace()

            Dim pUnitAssign As New clsUnitAssignmentDH
            pUnitAssign.Workspace = pWkspace

            'set initial values
            SetInitialVars(pUnitAssign)

            ' Runs after the existing assignments are loaded, so it starts from them. Its
            ' m_bFormCancelled flag decides whether anything is written.
            pUnitAssign.DoUnitAssignForExistingFeature()

            If pUnitAssign.m_bFormCancelled = False Then   'set new values
                Dim lMousePointer As ESRI.ArcGIS.Framework.MouseCursor

                lMousePointer = New ESRI.ArcGIS.Framework.MouseCursor
                lMousePointer.SetCursor(2)

                ' Features are rewritten only after confirmation. The cursor is set before the
                ' writes and the active view is refreshed afterwards to show the change.
                AssignFeatures(pUnitAssign)   'assign incoming feature to the incident

                Dim rApplication As IApplication = CType(m_MxApp, IApplication)
                Dim MxDocument As IMxDocument = CType(rApplication.Document, IMxDocument)
                MxDocument.ActiveView.Refresh()

            End If

        Catch ex As Exception
            envs.LogError(ex.ToString)
        End Try

    End Sub

    '	Function name:      AssignFeatures
    '	Description:        This subroutine applies unit assignments to all selected features.
    '
    '	Parameters:         pUnitAssign  -- (input) clsUnitAssignment object
    '
    '	Returns:            Nothing.
    '
    '	Created:            5/14/2004
    '   04/08/2005: Renamed routine to avoid confusing it with a routine with same name in modCom_Editing.
    Private Sub AssignFeatures(ByVal pUnitAssign As clsUnitAssignmentDH)

        ' All selected features are written in one editor operation, so the change is a single
        ' undo step. If any feature fails, the operation is aborted and none of the new
        ' assignments are kept.
        Dim bEditOpInProgress As Boolean = False
        Dim pEditor As IEditor = Nothing
        Dim i As Integer
        Dim pEnumFeatures As IEnumFeature
        Dim pFeature As IFeature

        Try

            pEditor = GetEditor()

            pEditor.StartOperation()
            bEditOpInProgress = True

            pEnumFeatures = pEditor.EditSelection
            pEnumFeatures.Reset()

            ' The loop runs SelectionCount times and takes the next feature from the reset
            ' enumerator on each pass. For example, with three selected features i runs from 0 to
            ' 2.
            For i = 0 To pEditor.SelectionCount - 1
                pFeature = pEnumFeatures.Next
                pUnitAssign.SaveFeatureAssignment(pFeature)
            Next

            pEditor.StopOperation(TOOL_NAME)
            bEditOpInProgress = False

        Catch ex As Exception
            If bEditOpInProgress = True Then
                If pEditor Is Nothing = False Then
                    pEditor.AbortOperation()
                End If
            End If
            envs.LogError(ex.ToString)
        End Try
    End Sub


    '	Function name:      SetInitialVars
    '	Description:        This subroutine reads the existing unit assignments of all selected features.
    '
    '	Parameters:         pUnitAssign  -- (input/output) existing unit assignments.
    '	Returns:            Nothing.
    '
    '	Created:            5/14/2004
    Private Sub SetInitialVars(pUnitAssign As clsUnitAssignmentDH)


        ' Reads each selected feature's assignment into pUnitAssign, fetching the FIMT workspace
        ' again for each feature. The reads are wrapped in an editor operation named after the
        ' tool, which is stopped on success and aborted on an exception.
        Dim bEditOpInProgress As Boolean = False
        Dim pEditor As IEditor = Nothing
        Dim i As Integer
        Dim pEnumFeatures As IEnumFeature
        Dim pFeature As IFeature

        Try

            pEditor = GetEditor()

            pEditor.StartOperation()
            bEditOpInProgress = True

            pEnumFeatures = pEditor.EditSelection
            pEnumFeatures.Reset()

            For i = 0 To pEditor.SelectionCount - 1
                pFeature = pEnumFeatures.Next

                pUnitAssign.GetFeatureAssignment(GetFIMTWorkspace(), pFeature)
            Next

            pEditor.StopOperation(TOOL_NAME)
            bEditOpInProgress = False

        Catch ex As Exception
            If bEditOpInProgress = True Then
                If pEditor Is Nothing = False Then
                    pEditor.AbortOperation()
                End If
            End If
            envs.LogError(ex.ToString)
        End Try


    End Sub
End Class
