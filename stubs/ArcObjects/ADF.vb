' Stand-in for the host's object library: the ADF base classes and helpers that the add-in's
' commands and tools derive from. Written from the add-in's callers; the host stand-in reads
' the protected fields (caption, tooltip, enabled ...) through the ICommand and ITool members.
Imports ESRI.ArcGIS.SystemUI

Namespace ESRI.ArcGIS.ADF.BaseClasses

    Public MustInherit Class BaseCommand
        Implements ICommand

        Protected m_caption As String = ""
        Protected m_category As String = ""
        Protected m_message As String = ""
        Protected m_name As String = ""
        Protected m_toolTip As String = ""
        Protected m_enabled As Boolean = True
        Protected m_checked As Boolean = False
        Protected m_bitmap As System.Drawing.Bitmap

        Public Sub New()
        End Sub

        Public MustOverride Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate

        Public Overridable Sub OnClick() Implements ICommand.OnClick
        End Sub

        Public Overridable ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled
            Get
                Return m_enabled
            End Get
        End Property

        Public Overridable ReadOnly Property Checked() As Boolean Implements ICommand.Checked
            Get
                Return m_checked
            End Get
        End Property

        Public Overridable ReadOnly Property Caption() As String Implements ICommand.Caption
            Get
                Return m_caption
            End Get
        End Property

        Public Overridable ReadOnly Property Category() As String Implements ICommand.Category
            Get
                Return m_category
            End Get
        End Property

        Public Overridable ReadOnly Property Message() As String Implements ICommand.Message
            Get
                Return m_message
            End Get
        End Property

        Public Overridable ReadOnly Property Name() As String Implements ICommand.Name
            Get
                Return m_name
            End Get
        End Property

        Public Overridable ReadOnly Property Tooltip() As String Implements ICommand.Tooltip
            Get
                Return m_toolTip
            End Get
        End Property
    End Class

    Public MustInherit Class BaseTool
        Inherits BaseCommand
        Implements ITool

        Protected m_cursor As System.Windows.Forms.Cursor

        Public Overridable ReadOnly Property Cursor() As Integer Implements ITool.Cursor
            Get
                ' This always returns 0, even when a derived tool sets m_cursor. The ADF BaseTool
                ' gives the handle of the cursor set in m_cursor.
                Return 0
            End Get
        End Property

        Public Overridable Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ITool.OnMouseDown
        End Sub

        Public Overridable Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ITool.OnMouseMove
        End Sub

        Public Overridable Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ITool.OnMouseUp
        End Sub

        Public Overridable Sub OnDblClick() Implements ITool.OnDblClick
        End Sub

        Public Overridable Sub OnKeyDown(ByVal keyCode As Integer, ByVal Shift As Integer) Implements ITool.OnKeyDown
        End Sub

        Public Overridable Sub OnKeyUp(ByVal keyCode As Integer, ByVal Shift As Integer) Implements ITool.OnKeyUp
        End Sub

        Public Overridable Function OnContextMenu(ByVal X As Integer, ByVal Y As Integer) As Boolean Implements ITool.OnContextMenu
            Return False
        End Function

        Public Overridable Sub Refresh(ByVal hDC As Integer) Implements ITool.Refresh
        End Sub

        Public Overridable Function Deactivate() As Boolean Implements ITool.Deactivate
            Return True
        End Function
    End Class

End Namespace

Namespace ESRI.ArcGIS.ADF

    ''' <summary>Keeps the objects handed to it and lets them go when disposed.</summary>
    Public Class ComReleaser
        Implements IDisposable

        Private ReadOnly m_objects As New List(Of Object)

        ''' <summary>Lets go of a COM object; an object of this library is left to the garbage collector.</summary>
        Public Shared Sub ReleaseCOMObject(ByVal o As Object)
            If o IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(o) Then
                Do While System.Runtime.InteropServices.Marshal.ReleaseComObject(o) > 0
                Loop
            End If
        End Sub

        Public Sub ManageLifetime(ByVal o As Object)
            m_objects.Add(o)
        End Sub

        ''' <summary>
        ''' Here only objects that implement IDisposable are disposed, so a COM object handed to
        ''' ManageLifetime keeps its reference count. The ADF ComReleaser releases each managed COM
        ''' object with Marshal.ReleaseComObject on Dispose.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            For Each o As Object In m_objects
                If TypeOf o Is IDisposable Then CType(o, IDisposable).Dispose()
            Next
            m_objects.Clear()
        End Sub
    End Class

End Namespace

Namespace ESRI.ArcGIS.ADF.COMSupport

    ''' <summary>Pictures for command faces: the stand-in hands the bitmap on as it is.</summary>
    Public NotInheritable Class OLE
        Public Shared Function GetIPictureDispFromBitmap(ByVal bitmap As System.Drawing.Bitmap) As Object
            ' Callers get a System.Drawing.Bitmap, not the stdole.IPictureDisp that the ADF helper
            ' builds. Code that casts the result to IPictureDisp throws InvalidCastException here.
            Return bitmap
        End Function
    End Class

End Namespace

Namespace ESRI.ArcGIS.SystemUI

    Public Interface ICommand
        Sub OnCreate(ByVal hook As Object)
        Sub OnClick()
        ReadOnly Property Enabled() As Boolean
        ReadOnly Property Checked() As Boolean
        ReadOnly Property Caption() As String
        ReadOnly Property Category() As String
        ReadOnly Property Message() As String
        ReadOnly Property Name() As String
        ReadOnly Property Tooltip() As String
    End Interface

    Public Interface ITool
        ReadOnly Property Cursor() As Integer
        Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Sub OnDblClick()
        Sub OnKeyDown(ByVal keyCode As Integer, ByVal Shift As Integer)
        Sub OnKeyUp(ByVal keyCode As Integer, ByVal Shift As Integer)
        Function OnContextMenu(ByVal X As Integer, ByVal Y As Integer) As Boolean
        Sub Refresh(ByVal hDC As Integer)
        Function Deactivate() As Boolean
    End Interface

End Namespace

Namespace ESRI.ArcGIS.Desktop.AddIns

    ''' <summary>Marks the add-in's startup object.</summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public Class StartupObjectAttribute
        Inherits Attribute
    End Class

    ''' <summary>The add-in's entry point; the host initialises it with the application.</summary>
    Public MustInherit Class AddInEntryPoint
        Protected MustOverride Function Initialize(ByVal hook As Object) As Boolean
        Protected MustOverride Sub Shutdown()

        ''' <summary>Called by the host with its application object.</summary>
        Public Function Startup(ByVal hook As Object) As Boolean
            Return Initialize(hook)
        End Function

        Public Sub [Stop]()
            Shutdown()
        End Sub
    End Class

    ''' <summary>An add-in extension: created and started by the host, found again by its id.</summary>
    Public MustInherit Class Extension
        Protected Overridable Sub OnStartup()
        End Sub

        Protected Overridable Sub OnShutdown()
        End Sub

        ''' <summary>Called by the host when it loads the extension.</summary>
        Public Sub Startup(ByVal id As String)
            AddIn.Register(id, Me)
            OnStartup()
        End Sub

        Public Sub Shutdown()
            OnShutdown()
        End Sub
    End Class

    ''' <summary>The add-in's loaded parts, by their manifest ids.</summary>
    Public NotInheritable Class AddIn
        Private Shared ReadOnly s_parts As New Dictionary(Of String, Object)

        Public Shared Sub Register(ByVal id As String, ByVal part As Object)
            s_parts(id) = part
        End Sub

        Public Shared Function FromID(Of T As Class)(ByVal id As String) As T
            Dim part As Object = Nothing
            If s_parts.TryGetValue(id, part) Then Return TryCast(part, T)
            Return Nothing
        End Function
    End Class

End Namespace
