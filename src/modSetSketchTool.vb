Option Compare Text

Module modSetSketchTool

  ''' <summary>
  ''' Sets the task first, so the sketch tool opens on it.
  ''' </summary>
  Public Sub ActivateSketchTool(ByVal task As ESRI.ArcGIS.Editor.IEditTask)
    'Purpose: Activates the Edit Tool Sketch Tool for a specific task

    Dim app As ESRI.ArcGIS.Framework.IApplication
    Dim cmd As ESRI.ArcGIS.Framework.ICommandItem

    'Activate the sketch tool.
    Dim editor As ESRI.ArcGIS.Editor.IEditor = GetEditor()
    editor.CurrentTask = task

    'Set the sketch tool as the current tool.
    app = My.ArcMap.ThisApplication
    Dim uid As New ESRI.ArcGIS.esriSystem.UIDClass
    uid.Value = "{B479F48A-199D-11D1-9646-0000F8037368}"
    cmd = app.Document.CommandBars.Find(uid, False, False)
    ' If no command has this ID, the current tool stays unchanged.
    If cmd IsNot Nothing Then app.CurrentTool = cmd
  End Sub

  Public Function IsSketchToolActive() As Boolean
    'Purpose: Returns True if the current tool IS the edit tool SketchTool

    Try
      Dim app As ESRI.ArcGIS.Framework.IApplication = My.ArcMap.Application
      Dim cmd As ESRI.ArcGIS.Framework.ICommandItem = app.CurrentTool
      ' Same ID that ActivateSketchTool sets; any error reading the tool returns False.
      If Not cmd Is Nothing _
         AndAlso (cmd.ID.Value = "{B479F48A-199D-11D1-9646-0000F8037368}") _
         Then Return True

    Catch ex As Exception
      Return False
    End Try

    Return False

  End Function

End Module
