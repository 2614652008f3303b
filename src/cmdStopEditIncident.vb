' ArcMap command that ends the current edit session on the FIMT incident and then rebuilds spatial
' indices. It asks whether to save only when the editor reports pending edits. It is enabled only
' while the shared flags g_HasFimtWorkSpace and g_IsEditing are both true. OnClick just delegates
' to StopEditing, which is public, so it can also be called without the button.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geometry

<ClassInterface(ClassInterfaceType.None)> _
Public NotInheritable Class cmdStopEditIncident
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

  Public Sub New()
    MyBase.m_caption = "Stop Editing Incident"  'localizable text
    MyBase.m_message = "Stop Editing the current incident"  'localizable text
    MyBase.m_toolTip = "Stop Editing Incident"  'localizable text
    MyBase.m_name = "FIMTUtilitiesNET_cmdStopEditIncident"  'unique id, plug-in cannot be a part of a toolbar if it is blank
    Try
      Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
    Catch ex As System.Exception
      System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
    End Try
  End Sub

  Public Overrides Sub OnCreate(ByVal hook As Object)
  End Sub

  Public Overrides ReadOnly Property Enabled As Boolean
    Get
      Try
        If Not g_HasFimtWorkSpace OrElse Not g_IsEditing Then Return False
        Return True
      Catch ex As Exception
        Return False
      End Try

    End Get
  End Property

  Public Overrides Sub OnClick()

    StopEditing()

  End Sub
  Public Sub StopEditing()
    '  Purpose: stop editing the document (close workspace)

    Dim pEd As ESRI.ArcGIS.Editor.IEditor = GetEditor()
    Dim b As Boolean
    Dim intChoice As Integer
    If Not pEd.HasEdits Then
      b = False
    Else
      intChoice = MsgBox("Save Incident edits?", MsgBoxStyle.YesNo, "FIMT Incident Edit")
      ' MsgBox returns 6 when the user answers Yes, so edits are saved only on Yes and any other
      ' answer discards them.
      If intChoice = 6 Then
        b = True
      Else
        b = False
      End If

    End If

    Try
      pEd.StopEditing(b)
      ' Indices are recalculated only if StopEditing returned without throwing; a failure in
      ' either call is logged rather than raised to ArcMap.
      RecalculateSpatialIndices()
    Catch ex As Exception
      LogError(ex.ToString)
    End Try
  End Sub

End Class
