' Stand-in for the host program: the status bar of the application window, with its message panes,
' progress animation and progress bar. The window shows pane 0 and the progress.
Imports ESRI.ArcGIS.esriSystem

Public Class StatusBar
    Implements IStatusBar

    Private ReadOnly m_messages As New Dictionary(Of Integer, String)
    Private ReadOnly m_animation As New AnimationProgressor(Me)
    Private ReadOnly m_progressBar As New StepProgressor(Me)

    ''' <summary>Raised whenever a message or the progress changes, for the window to show.</summary>
    Public Event Changed As EventHandler

    Public Property Message(ByVal pane As Integer) As String Implements IStatusBar.Message
        Get
            Dim text As String = Nothing
            If m_messages.TryGetValue(pane, text) Then Return text
            Return ""
        End Get
        Set(ByVal value As String)
            m_messages(pane) = value
            OnChanged()
        End Set
    End Property

    Public ReadOnly Property ProgressAnimation() As IAnimationProgressor Implements IStatusBar.ProgressAnimation
        Get
            Return m_animation
        End Get
    End Property

    Public ReadOnly Property ProgressBar() As IStepProgressor Implements IStatusBar.ProgressBar
        Get
            Return m_progressBar
        End Get
    End Property

    Public ReadOnly Property StepProgress() As StepProgressor
        Get
            Return m_progressBar
        End Get
    End Property

    Public ReadOnly Property Animating() As Boolean
        Get
            Return m_animation.Playing
        End Get
    End Property

    Public Sub PlayProgressAnimation(ByVal playAnim As Boolean) Implements IStatusBar.PlayProgressAnimation
        If playAnim Then m_animation.Play() Else m_animation.Stop()
    End Sub

    Public Sub HideProgressAnimation() Implements IStatusBar.HideProgressAnimation
        m_animation.Hide()
    End Sub

    Friend Sub OnChanged()
        RaiseEvent Changed(Me, EventArgs.Empty)
    End Sub

End Class

''' <summary>The status bar's animation: only whether it plays and its message.</summary>
Public Class AnimationProgressor
    Implements IAnimationProgressor

    Private ReadOnly m_owner As StatusBar
    Private m_message As String = ""

    Friend Sub New(ByVal owner As StatusBar)
        m_owner = owner
    End Sub

    Public Property Playing() As Boolean

    Public Property Animation() As Integer Implements IAnimationProgressor.Animation

    Public Property Message() As String Implements IAnimationProgressor.Message
        Get
            Return m_message
        End Get
        Set(ByVal value As String)
            m_message = value
            m_owner.Message(0) = value
        End Set
    End Property

    ''' <summary>
    ''' Show does nothing here, and the message pane is not touched. In the host, Show makes the
    ''' progress animation visible in the status bar.
    ''' </summary>
    Public Sub Show() Implements IAnimationProgressor.Show
    End Sub

    Public Sub Hide() Implements IAnimationProgressor.Hide
        [Stop]()
    End Sub

    ''' <summary>
    ''' Only Playing is set. The startFrame, endFrame and repeat arguments are ignored. In the host
    ''' they choose the frames to loop and how often to play them.
    ''' </summary>
    Public Sub Play(Optional ByVal startFrame As Integer = 0, Optional ByVal endFrame As Integer = -1, Optional ByVal repeat As Integer = -1) Implements IAnimationProgressor.Play
        Playing = True
        m_owner.OnChanged()
    End Sub

    Public Sub [Stop]() Implements IAnimationProgressor.Stop
        Playing = False
        m_owner.OnChanged()
    End Sub

End Class

''' <summary>The status bar's progress bar: range, position and step.</summary>
Public Class StepProgressor
    Implements IStepProgressor

    Private ReadOnly m_owner As StatusBar
    Private m_position As Integer
    Private m_message As String = ""

    Friend Sub New(ByVal owner As StatusBar)
        m_owner = owner
    End Sub

    Public Property Visible() As Boolean
    Public Property MinRange() As Integer Implements IStepProgressor.MinRange
    Public Property MaxRange() As Integer = 100 Implements IStepProgressor.MaxRange
    Public Property StepValue() As Integer = 1 Implements IStepProgressor.StepValue

    Public Property Position() As Integer Implements IStepProgressor.Position
        Get
            Return m_position
        End Get
        Set(ByVal value As Integer)
            m_position = value
            m_owner.OnChanged()
        End Set
    End Property

    Public Property Message() As String Implements IStepProgressor.Message
        Get
            Return m_message
        End Get
        Set(ByVal value As String)
            m_message = value
            m_owner.Message(0) = value
        End Set
    End Property

    Public Sub [Step]() Implements IStepProgressor.Step
        Position = Math.Min(MaxRange, m_position + StepValue)
    End Sub

    Public Sub Show() Implements IStepProgressor.Show
        Visible = True
        m_owner.OnChanged()
    End Sub

    Public Sub Hide() Implements IStepProgressor.Hide
        Visible = False
        m_owner.OnChanged()
    End Sub

End Class
