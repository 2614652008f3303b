' ArcMap command that hands features created or changed during editing to UpdateLayerMetadata,
' with an auto-update flag set through a dialog. OnCreate hooks the editor's events through the
' WithEvents field and turns auto-updating on. OnClick shows frmUpdateLayerMetadata seeded with
' the flag and keeps its AutoUpdate value unless the dialog is cancelled. Each edit event is acted
' on only when EditingIncident reports that an incident is being edited and the flag is set.
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Editor

Imports ESRI.ArcGIS.DataManagementTools


<ClassInterface(ClassInterfaceType.None)> _
Public NotInheritable Class cmdUpdateLayerMetadata

  Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand
  Private mpEditor As ESRI.ArcGIS.Editor.IEditor
  ''' <summary>
  ''' WithEvents wiring means the two handlers below fire once OnCreate assigns the editor; mpEditor
  ''' refers to the same object through IEditor.
  ''' </summary>
  Private WithEvents mEditor As Editor
  Private mbDoAutoUpdates As Boolean
  Private m_application As IApplication
  Public Sub New()
    MyBase.m_caption = "Update Layer Metadata"  'localizable text
    MyBase.m_message = "Store the current Incident Metadata in Layer Metadata Record."  'localizable text
    MyBase.m_toolTip = "Update Layer Metadata"  'localizable text
    MyBase.m_name = "FIMTUtilitiesNET_cmdUpdateLayerMetadata"  'unique id, plug-in cannot be a part of a toolbar if it is blank
    Try
    Catch ex As System.Exception
      System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
    End Try
  End Sub

  Public Overrides Sub OnCreate(ByVal hook As Object)
    If Not hook Is Nothing Then
      m_application = hook
      If g_App Is Nothing Then g_App = m_application

      mEditor = GetEditor()
      mpEditor = mEditor

      ' Auto-updating starts on for each new instance and changes only through the dialog in
      ' OnClick.
      mbDoAutoUpdates = True

      If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
        m_enabled = True
      Else
        m_enabled = False
      End If
    End If
  End Sub

  Public Overrides ReadOnly Property Enabled As Boolean
    Get
      Try

        If Not MyBase.Enabled Then Return False
        If Not g_HasFimtWorkSpace Then Return False

        If Not g_IsEditing Then Return False

        Return True
      Catch ex As Exception
        Return False
      End Try

    End Get
  End Property

  Public Overrides ReadOnly Property Checked As Boolean
    Get

      Return mbDoAutoUpdates
    End Get
  End Property

  Public Overrides Sub OnClick()
    Try
      Dim frmUpdateLayerMetadata As New frmUpdateLayerMetadata With {.App = m_application}
      With frmUpdateLayerMetadata
        If mbDoAutoUpdates Then
          .ChkAutoUpdate.CheckState = CheckState.Checked
        Else
          .ChkAutoUpdate.CheckState = CheckState.Unchecked
        End If
        .ShowDialog()
        ' A cancelled dialog leaves mbDoAutoUpdates unchanged; the form is disposed on both paths.
        If .Cancel Then
          .Dispose()
          Exit Sub
        End If

        mbDoAutoUpdates = .AutoUpdate
        .Dispose()

      End With

    Catch ex As Exception
      LogError(ex.ToString)

    End Try
  End Sub


  Private Sub mEditor_OnChangeFeature(ByVal obj As ESRI.ArcGIS.Geodatabase.IObject) Handles mEditor.OnChangeFeature
    Try
      Dim pFeature As IFeature

      ' EditingIncident is checked first, so no feature is inspected when the edit session is not
      ' on an incident.
      If Not EditingIncident(CType(m_application, IMxApplication)) Then Exit Sub

      If TypeOf obj Is IFeature Then
        pFeature = CType(obj, IFeature)
        ' Only simple features continue; other feature types such as annotation or dimension
        ' features are skipped.
        If pFeature.FeatureType <> esriFeatureType.esriFTSimple Then Exit Sub
      Else
        Exit Sub
      End If


      If mbDoAutoUpdates Then
        UpdateLayerMetadata(m_application, CType(obj, IFeature))
      End If

    Catch ex As Exception
      LogError(ex.ToString)

    End Try
  End Sub

  Private Sub mEditor_OnCreateFeature(ByVal obj As ESRI.ArcGIS.Geodatabase.IObject) Handles mEditor.OnCreateFeature
    Try
      Dim pFeature As IFeature

      If Not EditingIncident(CType(m_application, IMxApplication)) Then Exit Sub
      ' The create handler does not filter on FeatureType, so every new IFeature reaches
      ' UpdateLayerMetadata while the flag is set.
      If Not TypeOf obj Is IFeature Then Exit Sub

      If mbDoAutoUpdates Then
        UpdateLayerMetadata(m_application, CType(obj, IFeature))
      End If

    Catch ex As Exception
      LogError(ex.ToString)
    End Try

  End Sub


End Class
