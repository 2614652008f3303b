Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto

''' <summary>
''' The event wiring of the extension: joins the handlers in FimtExtension.vb to the editor's,
''' the document's and the focus map's events.
''' </summary>
Partial Public Class FimtExtension

    ''' <summary>
    ''' Snapping is set up again when editing starts and when the edit target layer changes.
    ''' </summary>
    Private Sub SetupEditorEvents()
        AddHandler EditorEvents.OnStartEditing, AddressOf mEditor_OnStartEditing
        AddHandler EditorEvents.OnCurrentLayerChanged, AddressOf mEditor_OnCurrentLayerChanged
    End Sub

    ''' <summary>
    ''' Joins the document's events, then the active view events of the document already open,
    ''' which raises no OpenDocument of its own.
    ''' </summary>
    Private Sub SetUpDocumentEvents()
        If m_pMxDocument Is Nothing Then
            m_pLog.WriteLogEntry("SetUpDocumentEvents - m_pMxDocument is NOTHING")
            Exit Sub
        End If
        m_pDocEvents = CType(m_pMxDocument, IDocumentEvents_Event)
        AddHandler m_pDocEvents.OpenDocument, AddressOf OnOpenDocument
        AddHandler m_pDocEvents.NewDocument, AddressOf OnNewDocument
        AddHandler m_pDocEvents.CloseDocument, AddressOf OnCloseDocument
        AddHandler m_pDocEvents.ActiveViewChanged, AddressOf OnActiveViewChanged
        SetUpActiveViewEvents()
    End Sub

    Private Sub RemoveDocumentEvents()
        If m_pDocEvents Is Nothing Then Exit Sub
        RemoveHandler m_pDocEvents.OpenDocument, AddressOf OnOpenDocument
        RemoveHandler m_pDocEvents.NewDocument, AddressOf OnNewDocument
        RemoveHandler m_pDocEvents.CloseDocument, AddressOf OnCloseDocument
        RemoveHandler m_pDocEvents.ActiveViewChanged, AddressOf OnActiveViewChanged
        m_pDocEvents = Nothing
    End Sub

    ''' <summary>
    ''' Joins the focus map's item and focus map events: m_pActiveViewEvents is declared WithEvents,
    ''' so each assignment, here or in OnActiveViewChanged, moves the handlers to the new object.
    ''' </summary>
    Private Sub SetUpActiveViewEvents()
        If m_pMxDocument Is Nothing Then Exit Sub
        m_pActiveViewEvents = CType(m_pMxDocument.FocusMap, IActiveViewEvents_Event)
    End Sub

End Class
