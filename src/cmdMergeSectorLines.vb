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

''' <summary>
''' Toolbar command that dissolves adjacent PerimeterSector line sections sharing an assignment,
''' then resyncs break point assignments, all in one edit operation.
''' </summary>
Public NotInheritable Class cmdMergeSectorLines
    Inherits BaseCommand

    '  Reference to the Editor's hosting application
    Private m_application As IApplication
    Dim mMXApp As IMxApplication
    Dim mEditor As IEditor

    '  Constructor
    Public Sub New()
        MyBase.m_caption = "Update Perimeter Assignment Breaks"
        MyBase.m_message = "Merge adjacent perimeter sections with identical assignments, and update break points."
        MyBase.m_toolTip = "Update Perimeter Assignment Breaks"
        MyBase.m_name = "FIMTEditingNET_cmdMergeSectorLines"

        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then

            m_application = hook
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
                Dim bEnabled As Boolean = MyBase.Enabled
                ' First check if a fimt  incident workspace has been opened and has been set in the Workspace Manager
                If bEnabled Then
                    ' Reading Enabled also refreshes the globals g_HasFimtWorkSpace and
                    ' g_IsEditing.
                    g_HasFimtWorkSpace = HasFimtWorkspace()
                    bEnabled = g_HasFimtWorkSpace
                End If

                ' Now check if the user is editing (i.e edit session is open) 
                If bEnabled Then
                    g_IsEditing = EditInProgress(m_application)
                    bEnabled = g_IsEditing
                End If

                ' Now  check if the  PerimeterSector layer is found in the map
                If bEnabled Then
                    Dim LayerInfo As clsFIMTLayerInfo = GetFIMTLayerInfo(m_application, "PerimeterSector")
                    ' Only the presence of the PerimeterSector layer is required here. If no layer
                    ' info is returned, this throws and the Catch returns False.
                    bEnabled = Not (LayerInfo.CurrentLayer Is Nothing)
                End If
                Return bEnabled

            Catch
                Return False

            End Try
        End Get


    End Property


    Public Overrides Sub OnClick()
        ' Put in a  transaction that can either be committed or aborted
        Dim bEditOpInProgress As Boolean = False
        Try
            Dim aApp As IApplication
            Dim oMouseStatus As IMouseCursor
            Dim pDissolve As clsSectorDissolve
            Dim pBreakSync As clsBreakPointSync

            oMouseStatus = New MouseCursorClass
            oMouseStatus.SetCursor(2)

            pDissolve = New clsSectorDissolve
            pBreakSync = New clsBreakPointSync

            ' The dissolve and the break sync share one operation, so one undo reverts both and
            ' any failure aborts both. The dissolve must run first because it can change the
            ' section assignments that the sync reads.
            mEditor.StartOperation()
            bEditOpInProgress = True
            ' Merge adjacent line sections with the same assignments
            ' This can possibly cause the "first" region assignment to change in one or more line sections.
            pDissolve.DissolveSectorLines(mMXApp)
            ' Make sure the breakpoint assignment matches the adjacent perim line assignments.
            pBreakSync.UpdateAllBreakpoints(mMXApp)

            mEditor.StopOperation("Update Perimeter Assignment Breaks")
            bEditOpInProgress = False

            pDissolve = Nothing
            aApp = mMXApp
            Dim theMxDoc As IMxDocument
            theMxDoc = aApp.Document
            theMxDoc.ActiveView.Refresh()


        Catch ex As Exception
            LogError(ex.ToString)
            ' Abort only if StartOperation was reached.
            If bEditOpInProgress Then
                mEditor.AbortOperation()
            End If
            ' The sync warning is shown on every failure, including failures that happen before
            ' the operation starts.
            modPerimUpdate.SyncWarning()
        End Try

    End Sub


End Class
