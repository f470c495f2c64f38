' Runs a timer-driven integer counter and reports each step through events. Start picks the first
' value from Direction, raises StartingSequence and enables the timer. Each tick then moves
' CurrentValue within 0 to EndValue - 1 according to Direction and raises PlayingSequence with a
' snapshot. Stop disables the timer and raises EndingSequence, and the one-shot directions call
' Stop themselves at the end. The timer's enabled state is the guard checked by both Start and
' Stop.
Imports System.ComponentModel

<DefaultEvent("PlayingSequence"), DefaultProperty("EndValue")>
Public Class Sequence
    Inherits System.ComponentModel.Component

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents wires timer_Tick. The Windows Forms timer raises Tick on the UI thread, so
    ''' handlers can update controls directly.
    ''' </summary>
    Private WithEvents timer As New System.Windows.Forms.Timer()

    ''' <summary>
    ''' Created once and reused on every Random tick.
    ''' </summary>
    Private rnd As New System.Random()

    Private _enabled As Boolean

    Private _direction As Directions = Directions.Forward

    Private _startValue As Integer

    Private _endValue As Integer = 100

    Private _currentValue As Integer

    Private _incrementBy As Integer = 1

    Private _interval As Integer = 30

    Private _isPlaying As Boolean

    ''' <summary>
    ''' Current leg of a ForwardBounce run. Start does not reset it.
    ''' </summary>
    Private animatingForward As Boolean = True

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' Adding this component to the container lets the container dispose it, and with it the
        ' timer.
        MyClass.New()
        If container IsNot Nothing Then
            container.Add(Me)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            ' The timer is not in the components container, so it is disposed here on its own.
            If disposing Then
                timer.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    Public Event StartingSequence(ByVal sender As Object, ByVal e As StartingSequenceEventData)

    Public Event PlayingSequence(ByVal sender As Object, ByVal e As SequenceEventData)

    Public Event EndingSequence(ByVal sender As Object, ByVal e As EndingSequenceEventData)

    <Category(""), Description(""), Browsable(True), DefaultValue(False)>
    Public Property Enabled() As Boolean
        Get
            Return _enabled
        End Get
        Set(ByVal Value As Boolean)
            _enabled = Value
        End Set
    End Property

    <Category("Behavior"), Description("Gets or sets the direction of the sequence."), Browsable(True), DefaultValue(GetType(Directions), "Forward")>
    Public Property Direction() As Directions
        Get
            Return _direction
        End Get
        Set(ByVal Value As Directions)
            _direction = Value
        End Set
    End Property

    <Category(""), Description(""), Browsable(True), DefaultValue(0)>
    Public Property StartValue() As Integer
        Get
            Return _startValue
        End Get
        Set(ByVal Value As Integer)
            _startValue = Value
        End Set
    End Property

    <Category(""), Description(""), Browsable(True), DefaultValue(100)>
    Public Property EndValue() As Integer
        Get
            Return _endValue
        End Get
        Set(ByVal Value As Integer)
            _endValue = Value
        End Set
    End Property

    <Category(""), Description(""), Browsable(False), DefaultValue(0)>
    Public Property CurrentValue() As Integer
        Get
            Return _currentValue
        End Get
        Set(ByVal Value As Integer)
            _currentValue = Value
        End Set
    End Property

    <Category(""), Description(""), Browsable(True), DefaultValue(1)>
    Public Property IncrementBy() As Integer
        Get
            Return _incrementBy
        End Get
        Set(ByVal Value As Integer)
            _incrementBy = Value
        End Set
    End Property

    <Category(""), Description(""), Browsable(True), DefaultValue(30)>
    Public Property Interval() As Integer
        Get
            Return _interval
        End Get
        Set(ByVal Value As Integer)
            ' Zero or negative intervals become 5 ms. The value reaches the timer only in Start,
            ' so a change made while playing takes effect at the next Start.
            If Value <= 0 Then
                Value = 5
            End If
            _interval = Value
        End Set
    End Property

    <Browsable(False)>
    Public ReadOnly Property IsPlaying() As Boolean
        Get
            Return _isPlaying
        End Get
    End Property

    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum Directions
        Forward = 0

        ForwardBounce

        ForwardOneShot

        Backward

        BackwardOneShot

        Random
    End Enum

    Private Sub timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timer.Tick

        If _direction = Directions.Forward OrElse _direction = Directions.ForwardOneShot Then
            ' With EndValue 100, Forward counts 0 to 99 and wraps to 0. ForwardOneShot instead
            ' stops at 99 and sets -1, which the PlayingSequence below still reports after
            ' EndingSequence.
            If _currentValue < _endValue - 1 Then
                _currentValue += 1
            ElseIf _direction = Directions.ForwardOneShot Then
                Me.Stop()
                _currentValue = -1
            Else
                _currentValue = 0
            End If
        ElseIf _direction = Directions.Backward OrElse _direction = Directions.BackwardOneShot Then
            If _currentValue > 0 Then
                _currentValue -= 1
            ElseIf _direction = Directions.BackwardOneShot Then
                Me.Stop()
                _currentValue = -1
            Else
                ' With EndValue 100, Backward counts 99 down to 0 and wraps to 99.
                _currentValue = _endValue - 1
            End If
        ElseIf _direction = Directions.ForwardBounce Then
            If animatingForward Then
                If _currentValue < _endValue - 1 Then
                    _currentValue += 1
                Else
                    animatingForward = False
                    ' At the top the leg flips and steps back at once, so with EndValue 5 the run
                    ' is 3, 4, 3, 2, 1, 0, 1, 2. The bottom likewise jumps straight to 1.
                    _currentValue -= 1
                End If
            Else
                If _currentValue > 0 Then
                    _currentValue -= 1
                Else
                    animatingForward = True
                    _currentValue = 1
                End If
            End If
        ElseIf _direction = Directions.Random Then
            ' The upper bound of Next is exclusive, giving 0 to EndValue - 1. EndValue 0 yields 0,
            ' and a negative EndValue throws.
            _currentValue = rnd.Next(0, _endValue)
        End If

        ' StartValue is only passed through here; the counting above works from 0.
        RaiseEvent PlayingSequence(Me, New SequenceEventData(_startValue, _endValue, _currentValue))
    End Sub

    Public Sub Start()
        ' Calling Start while running does nothing, so it cannot reset the count mid-run.
        If Not timer.Enabled Then
            timer.Interval = _interval

            If _direction = Directions.Backward OrElse _direction = Directions.BackwardOneShot Then
                _currentValue = _endValue - 1
            Else
                _currentValue = 0
            End If
            ' StartingSequence is raised before the timer starts, so handlers see the reset value
            ' and the first tick comes one interval later.
            _isPlaying = True
            RaiseEvent StartingSequence(Me, New StartingSequenceEventData())
            timer.Enabled = True
        End If
    End Sub

    Public Sub [Stop]()
        ' EndingSequence is raised only when the timer was running, so repeated Stop calls report
        ' once.
        If timer.Enabled Then
            timer.Enabled = False
            _isPlaying = False
            RaiseEvent EndingSequence(Me, New EndingSequenceEventData())
        End If
    End Sub

    Public Class StartingSequenceEventData : Inherits EventArgs : End Class

    Public Class EndingSequenceEventData : Inherits EventArgs : End Class

    ''' <summary>
    ''' Snapshot of the three values at one tick; its properties are read-only.
    ''' </summary>
    Public Class SequenceEventData : Inherits EventArgs

        Private _startValue As Integer

        Private _endValue As Integer

        Private _currentValue As Integer

        Public Sub New(ByVal startValue As Integer, ByVal endValue As Integer, ByVal currentValue As Integer)
            _startValue = startValue
            _endValue = endValue
            _currentValue = currentValue
        End Sub

        Public ReadOnly Property StartValue() As Integer
            Get
                Return _startValue
            End Get
        End Property

        Public ReadOnly Property EndValue() As Integer
            Get
                Return _endValue
            End Get
        End Property

        Public ReadOnly Property CurrentValue() As Integer
            Get
                Return _currentValue
            End Get
        End Property
    End Class
End Class
