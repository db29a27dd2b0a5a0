Option Explicit On
Option Strict On


Imports System.Windows.Threading

''' <summary>
''' Timer Control
''' </summary>
Public Class Timer
    ''' <summary>
    ''' Ticks once per second on the dispatcher of the thread that created this object.
    ''' </summary>
    Private WithEvents _timer As DispatcherTimer = New DispatcherTimer With {.Interval = TimeSpan.FromSeconds(1)}
    Private _startTime As DateTime = Now
    Private _elapsedTime As TimeSpan = TimeSpan.Zero
    Private _TargetTime As TimeSpan = TimeSpan.Zero

    Public Event TimerFinished(ByVal sender As Object, ByVal e As EventArgs)
    Public Event TimerTick(ByVal sender As Object, ByVal e As EventArgs)

    Public ReadOnly Property Elapsed() As TimeSpan
        Get
            Return _elapsedTime
        End Get
    End Property


    Property TargetTime() As TimeSpan
        Get
            Return _TargetTime
        End Get

        Set(ByVal value As TimeSpan)
            _TargetTime = value
        End Set
    End Property

    Public Sub Start(ByVal targetTime As TimeSpan)
        Me.TargetTime = targetTime
        Me.Start()

    End Sub

    ''' <summary>
    ''' Always resets the elapsed time first, so a stopped timer cannot resume where it left off.
    ''' </summary>
    Public Sub Start()
        Me.Reset()
        _timer.Start()

    End Sub
    Public Sub [Stop]()
        _timer.Stop()
    End Sub
    Public Sub Reset()
        Me._startTime = Now
        Me._elapsedTime = TimeSpan.Zero
    End Sub

    Private Sub _timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles _timer.Tick
        ' Elapsed counts ticks times the interval, e.g. 90 ticks give 1:30, regardless of actual
        ' wall-clock time.
        _elapsedTime += _timer.Interval


        RaiseEvent TimerTick(Me, New EventArgs)
        ' A zero or negative target means run until stopped; with a 5-second target, the fifth
        ' tick stops the timer, raises TimerFinished and resets Elapsed to zero.
        If _TargetTime <> TimeSpan.Zero AndAlso _TargetTime.TotalSeconds > 0 AndAlso _elapsedTime >= _TargetTime Then
            [Stop]()

            RaiseEvent TimerFinished(Me, New EventArgs)
            Me.Reset()
        End If

    End Sub
End Class
