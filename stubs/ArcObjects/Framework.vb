' Stand-in for the host's object library: ESRI.ArcGIS.Framework (the application, its documents,
' command bars and the mouse cursor), plus ESRI.ArcGIS.ADF.CATIDs, written from the add-in's callers.
' The application and document objects themselves are made by the host stand-in program.
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Framework

    Public Interface IApplication
        ReadOnly Property Document() As IDocument
        Property CurrentTool() As ICommandItem
        ReadOnly Property StatusBar() As IStatusBar
        ReadOnly Property hWnd() As Integer
        Sub RefreshWindow()
        Function FindExtensionByCLSID(ByVal extensionCLSID As UID) As IExtension
    End Interface

    Public Interface IDocument
        ReadOnly Property CommandBars() As ICommandBars
        Property Title() As String
    End Interface

    Public Interface IDocumentDirty
        Sub SetDirty()
    End Interface

    Public Interface ICommandItem
        ReadOnly Property ID() As UID
        Property FaceID() As Object
        Sub Execute()
    End Interface

    Public Interface ICommandBar
        Function Find(ByVal identifier As Object, Optional ByVal noRecurse As Boolean = False) As ICommandItem
    End Interface

    Public Interface ICommandBars
        Function Find(ByVal identifier As Object, Optional ByVal noRecurse As Boolean = False, Optional ByVal noCreate As Boolean = False) As ICommandItem
    End Interface

    Public Interface IMouseCursor
        Sub SetCursor(ByVal cursor As Object)
    End Interface

    ''' <summary>Sets the screen cursor: 2 is the wait cursor, anything else the default one.</summary>
    Public Class MouseCursor
        Implements IMouseCursor

        Public Sub SetCursor(ByVal cursor As Object) Implements IMouseCursor.SetCursor
            Dim id As Integer = 0
            If cursor IsNot Nothing AndAlso IsNumeric(cursor) Then id = CInt(cursor)
            Try
                If id = 2 Then
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                Else
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                End If
            Catch ex As Exception
                ' No display to show a cursor on: the cursor is only a hint, so nothing changes.
            End Try
        End Sub
    End Class

    Public Class MouseCursorClass
        Inherits MouseCursor
    End Class

End Namespace

Namespace ESRI.ArcGIS.ADF.CATIDs

    ''' <summary>Component category registration of ArcMap commands (nothing to register here).</summary>
    Public Class MxCommands
    End Class

End Namespace
