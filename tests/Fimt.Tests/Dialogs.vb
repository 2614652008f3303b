Imports System.Windows.Forms

''' <summary>
''' Answers the dialogs a job opens, in the order they open: a WinForms timer finds the next
''' visible form of the awaited kind in Application.OpenForms and hands it to its answer, which
''' fills its controls and clicks its button. Message boxes are answered by their button's text.
''' </summary>
Public NotInheritable Class Dialogs
    Implements IDisposable

    Private ReadOnly m_answers As New Queue(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
    Private ReadOnly m_timer As New Timer With {.Interval = 50}
    Private ReadOnly m_seen As New HashSet(Of Form)

    ''' <summary>The texts of the message boxes answered, in order.</summary>
    Public ReadOnly Messages As New List(Of String)

    Public Sub New()
        AddHandler m_timer.Tick, AddressOf OnTick
        m_timer.Start()
    End Sub

    ''' <summary>Answers the next form of type T.</summary>
    Public Function Answer(Of T As Form)(ByVal fill As Action(Of T)) As Dialogs
        m_answers.Enqueue(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(Function(f) TypeOf f Is T, Sub(f) fill(DirectCast(f, T))))
        Return Me
    End Function

    ''' <summary>Answers the next message box by clicking the button with this text.</summary>
    Public Function Message(ByVal button As String) As Dialogs
        m_answers.Enqueue(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(Function(f) f.GetType().Name = "MessageBoxForm",
            Sub(f)
                Messages.Add(String.Join(" ", AllControls(f).OfType(Of Label)().Select(Function(l) l.Text)) & f.Text & " " & MessageText(f))
                AllControls(f).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = button).PerformClick()
            End Sub))
        Return Me
    End Function

    ''' <summary>True when every answer has been given.</summary>
    Public ReadOnly Property Done As Boolean
        Get
            Return m_answers.Count = 0
        End Get
    End Property

    Private Sub OnTick(ByVal sender As Object, ByVal e As EventArgs)
        If m_answers.Count = 0 Then Return
        Dim shown = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible AndAlso Not m_seen.Contains(f)).ToList()
        Dim nextAnswer = m_answers.Peek()
        Dim form = shown.LastOrDefault(Function(f) nextAnswer.Key(f))
        If form Is Nothing Then Return
        m_answers.Dequeue()
        m_seen.Add(form)
        nextAnswer.Value(form)
    End Sub

    Public Shared Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ' The message box's text: the field Mono's message box keeps it in.
    Private Shared Function MessageText(ByVal f As Form) As String
        Dim field = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return If(field Is Nothing, "", CStr(field.GetValue(f)))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_timer.Stop()
        m_timer.Dispose()
    End Sub
End Class
