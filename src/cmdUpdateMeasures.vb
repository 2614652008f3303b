' ArcMap toggle command that, while checked, runs clsAutoUpdateMeasures over each feature the
' editor creates or changes. OnCreate subscribes to the editor's events and starts checked, and
' each click flips the flag. Both handlers build a fresh clsAutoUpdateMeasures, give it the editor
' and call FindFields on the feature. Enabled needs only an open edit session, not a FIMT
' workspace.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Editor

<ClassInterface(ClassInterfaceType.None)> _
Public NotInheritable Class cmdUpdateMeasures
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand


  Private m_application As IApplication
  WithEvents mEditor As Editor
  Private m_pEditor As IEditor
  Private m_bChecked As Boolean

  Public Sub New()
    MyBase.m_caption = "Auto-Update Measures"  'localizable text
    MyBase.m_message = "Automatically maintain coordinate, length, and area attributes on features that have them."  'localizable text
    MyBase.m_toolTip = "Auto-Update Measures"  'localizable text
    MyBase.m_name = "FIMTUtilitiesNET_cmdUpdateMeasures"  'unique id, plug-in cannot be a part of a toolbar if it is blank
    Try
    Catch ex As System.Exception
      System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
    End Try
  End Sub

  Public Overrides Sub OnCreate(ByVal hook As Object)
    If Not hook Is Nothing Then
      m_application = CType(hook, IApplication)
      If g_App Is Nothing Then g_App = m_application

      ' Under Option Strict On the casts are explicit; if GetEditor's result is not an Editor,
      ' CType throws and OnCreate does not finish.
      mEditor = CType(GetEditor(), Editor)
      m_pEditor = mEditor
      m_bChecked = True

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
        If Not g_IsEditing Then Return False

        Return True
      Catch ex As Exception
        Return False
      End Try

    End Get
  End Property

  Public Overrides ReadOnly Property Checked As Boolean
    Get
      Return m_bChecked
    End Get
  End Property

  Public Overrides Sub OnClick()
    ' There is no dialog; a click only flips the flag, and Checked reports it back.
    m_bChecked = Not m_bChecked
  End Sub

  Private Sub mEditor_OnChangeFeature(ByVal obj As ESRI.ArcGIS.Geodatabase.IObject) Handles mEditor.OnChangeFeature
    Dim pAutoUpdateMeasures As clsAutoUpdateMeasures
    Try
      If Not TypeOf obj Is IFeature Then Exit Sub

      Dim pFeature As IFeature = CType(obj, IFeature)

      If m_bChecked Then
        ' A new instance per event means nothing carries over between edits; Editor is assigned
        ' before FindFields is called.
        pAutoUpdateMeasures = New clsAutoUpdateMeasures
        With pAutoUpdateMeasures
          .Editor = m_pEditor
          .FindFields(pFeature)
        End With

      End If

    Catch ex As Exception
      LogError(ex.ToString)

    End Try
  End Sub

  Private Sub mEditor_OnCreateFeature(ByVal obj As ESRI.ArcGIS.Geodatabase.IObject) Handles mEditor.OnCreateFeature
    Dim pAutoUpdateMeasures As clsAutoUpdateMeasures

    Try
      If Not TypeOf obj Is IFeature Then Exit Sub

      Dim pFeature As IFeature = CType(obj, IFeature)

      ' Same steps as the change handler, applied to newly created features.
      If m_bChecked Then
        pAutoUpdateMeasures = New clsAutoUpdateMeasures
        With pAutoUpdateMeasures
          .Editor = m_pEditor
          .FindFields(pFeature)
        End With
      End If

    Catch ex As Exception
      LogError(ex.ToString)

    End Try
  End Sub

End Class
