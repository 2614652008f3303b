Imports System.Windows.Forms

''' <summary>
''' Answers the dialogs a job opens, in the order they open: a WinForms timer finds the next
''' visible form awaited in Application.OpenForms and hands it to its answer, which fills its
''' controls and clicks its button. Message boxes are answered by their button's text.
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

    ''' <summary>Answers the next form with this title.</summary>
    Public Function Answer(ByVal title As String, ByVal fill As Action(Of Form)) As Dialogs
        m_answers.Enqueue(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(Function(f) f.Text = title AndAlso Not IsMessageBox(f), fill))
        Return Me
    End Function

    ''' <summary>Answers the next message box by clicking the button with this text.</summary>
    Public Function Message(ByVal button As String) As Dialogs
        m_answers.Enqueue(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(AddressOf IsMessageBox,
            Sub(f)
                Messages.Add(f.Text & ": " & MessageText(f))
                ' A message box without that button (an error's Yes/No, say) is noted and closed.
                Dim answer = AllControls(f).OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = button)
                If answer Is Nothing Then
                    Unexpected.Add(f.Text & ": " & MessageText(f))
                    f.Close()
                Else
                    answer.PerformClick()
                End If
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
        If m_answers.Count = 0 Then
            CloseUnexpected()
            Return
        End If
        Dim awaited = m_answers.Peek()
        Dim form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso Not m_seen.Contains(f) AndAlso awaited.Key(f))
        If form Is Nothing Then
            CloseUnexpected()
            Return
        End If
        m_answers.Dequeue()
        m_seen.Add(form)
        ' Run from the form's message loop, not inside the tick, so that the timer keeps ticking
        ' for a dialog the answer opens in turn.
        form.BeginInvoke(New MethodInvoker(Sub() awaited.Value.Invoke(form)))
    End Sub

    ' A form no answer awaits (an error message, say) is noted and closed after a second, so a
    ' test fails instead of waiting for ever.
    Private m_waiting As Integer

    ''' <summary>The forms that opened with no answer awaiting them: title and text.</summary>
    Public ReadOnly Unexpected As New List(Of String)

    Private Sub CloseUnexpected()
        Dim form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso f.Modal AndAlso Not m_seen.Contains(f))
        If form Is Nothing Then
            m_waiting = 0
            Return
        End If
        m_waiting += 1
        If m_waiting < 20 Then Return
        m_waiting = 0
        m_seen.Add(form)
        Unexpected.Add(form.Text & ": " & If(IsMessageBox(form), MessageText(form), ""))
        form.Close()
    End Sub

    Private Shared Function IsMessageBox(ByVal f As Form) As Boolean
        Return f.GetType().Name = "MessageBoxForm"
    End Function

    ''' <summary>The form's control of this name.</summary>
    Public Shared Function Ctl(Of T As Control)(ByVal f As Form, ByVal name As String) As T
        Return AllControls(f).OfType(Of T)().First(Function(c) c.Name = name)
    End Function

    ''' <summary>Clicks the form's button of this name, once the host has enabled it (a poll of 300 ms).</summary>
    Public Shared Sub Press(ByVal f As Form, ByVal name As String)
        Dim b = Ctl(Of Button)(f, name)
        WaitUntil(Function() b.Enabled)
        b.PerformClick()
    End Sub

    Public Shared Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ' The message box's text, from the field the message box form keeps it in.
    Private Shared Function MessageText(ByVal f As Form) As String
        For Each field In f.GetType().GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If field.FieldType Is GetType(String) Then Return CStr(field.GetValue(f))
        Next
        Return ""
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_timer.Stop()
        m_timer.Dispose()
    End Sub
End Class
