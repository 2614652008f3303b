' Stand-in for the host program: the application object (IApplication, IMxApplication) that the
' add-in is handed as its hook: its document, status bar, current tool, window and extensions.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework

Public Class MxApplication
    Implements IApplication, IMxApplication

    Private ReadOnly m_statusBar As New StatusBar()
    Private m_document As MxDocument
    Private m_currentTool As ICommandItem

    Public Sub New()
        m_document = New MxDocument(Me)
        Editor = New EditorClass(Me)
    End Sub

    ''' <summary>The editor extension.</summary>
    Public ReadOnly Property Editor() As EditorClass

    ''' <summary>The toolbars the add-in's manifest declares, in order.</summary>
    Public ReadOnly Property Toolbars() As New List(Of Toolbar)

    ''' <summary>The main window, once it is shown.</summary>
    Public Property Window() As Form

    ''' <summary>Raised when the current tool changes or the window must be drawn again.</summary>
    Public Event Changed As EventHandler

    Public ReadOnly Property Document() As IDocument Implements IApplication.Document
        Get
            Return m_document
        End Get
    End Property

    Public ReadOnly Property MxDocument() As MxDocument
        Get
            Return m_document
        End Get
    End Property

    Public ReadOnly Property StatusBar() As IStatusBar Implements IApplication.StatusBar
        Get
            Return m_statusBar
        End Get
    End Property

    Public ReadOnly Property HostStatusBar() As StatusBar
        Get
            Return m_statusBar
        End Get
    End Property

    ''' <summary>Setting a tool deactivates the one before it.</summary>
    Public Property CurrentTool() As ICommandItem Implements IApplication.CurrentTool
        Get
            Return m_currentTool
        End Get
        Set(ByVal value As ICommandItem)
            If value Is m_currentTool Then Exit Property
            Dim old As CommandItem = TryCast(m_currentTool, CommandItem)
            If old IsNot Nothing AndAlso old.Tool IsNot Nothing Then old.Tool.Deactivate()
            m_currentTool = value
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Set
    End Property

    ''' <summary>The window's handle, 0 while there is no window.</summary>
    Public ReadOnly Property hWnd() As Integer Implements IApplication.hWnd
        Get
            If Window Is Nothing OrElse Not Window.IsHandleCreated Then Return 0
            Return Window.Handle.ToInt32()
        End Get
    End Property

    Public Sub RefreshWindow() Implements IApplication.RefreshWindow
        RaiseEvent Changed(Me, EventArgs.Empty)
    End Sub

    ''' <summary>The editor for "esriEditor.Editor" (or its class id); no other extension is the host's.</summary>
    Public Function FindExtensionByCLSID(ByVal extensionCLSID As UID) As IExtension Implements IApplication.FindExtensionByCLSID
        If extensionCLSID Is Nothing Then Return Nothing
        Select Case UCase(CStr(extensionCLSID.Value))
            Case "ESRIEDITOR.EDITOR", "{F8842F20-BB23-11D0-802B-0000F8037368}"
                Return Editor
        End Select
        Return Nothing
    End Function

    ''' <summary>The screen display of the document's active view.</summary>
    Public ReadOnly Property Display() As IScreenDisplay Implements IMxApplication.Display
        Get
            Dim view As ESRI.ArcGIS.Carto.IActiveView = m_document.ActiveView
            If view Is Nothing Then Return Nothing
            Return view.ScreenDisplay
        End Get
    End Property

    ''' <summary>A point of the view in pixels as a point of the active view (map or page units).</summary>
    Public Function ToMapPoint(ByVal x As Integer, ByVal y As Integer) As ESRI.ArcGIS.Geometry.IPoint
        Return Display.DisplayTransformation.ToMapPoint(x, y)
    End Function

End Class
