' Detects gaps in a stream of calls. Each call to Beat records a timestamp and restarts a one-shot
' timer. When Interval milliseconds pass without another Beat, TimedOut delivers copies of the
' recorded beats and the buffer is emptied. Enabled and Interval drive the underlying
' System.Timers.Timer, and IsTimedOut tracks whether the last countdown expired. The beat list is
' shared between callers of Beat and the timer's thread, so both sides lock on it.
Imports System.ComponentModel
Imports System.Timers

<ToolboxBitmap(GetType(Pulse), "Pulse.bmp")> _
<DefaultProperty("Interval"), DefaultEvent("TimedOut")> _
Public Class Pulse
    Inherits Component
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' Chains to the parameterless constructor, then registers with the designer container when
        ' one is given so the component is disposed along with it.
        MyClass.New()


        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Releases the timer together with the designer component list, but only when
            ' disposing explicitly.
            If disposing Then tmrTimedOut.Dispose()
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    End Sub

#Region " Public Events "
    Public Event TimedOut As TimedOutEventHandler
#End Region


    ''' <summary>
    ''' Starts at 250 ms to match the Interval default; Elapsed switches the timer off each time,
    ''' which makes every countdown one-shot.
    ''' </summary>
    Private WithEvents tmrTimedOut As New System.Timers.Timer(250)

#Region " Public Properties "
    <Category("")> _
    <Description("Determines if pulsing is enabled.")> _
    <Browsable(True)> _
    <DefaultValue(False)> _
    Public Property Enabled() As Boolean
        Get
            Return _enabled
        End Get
        Set(ByVal value As Boolean)
            ' Setting Enabled either way also clears IsTimedOut, so a freshly enabled pulse reads
            ' as not timed out until the timer fires.
            _enabled = value
            tmrTimedOut.Enabled = _enabled
            _isTimedOut = False
        End Set
    End Property
    Private _enabled As Boolean

    <Category("")> _
    <DefaultValue(250)> _
    <Description("")> _
    <Browsable(True)> _
    Public Property Interval() As Integer
        Get
            Return _interval
        End Get
        Set(ByVal value As Integer)
            'this prevents the interval from being set too short to fire properly
            If value < 16 Then value = 16

            'Sometimes you can't update it while enabled, so we have to turn off and back on again (geez)
            Dim isEnabled = _enabled
            ' Toggling through the Enabled property rather than the timer also resets IsTimedOut
            ' to False.
            If isEnabled Then Me.Enabled = False

            _interval = value
            tmrTimedOut.Interval = _interval

            If isEnabled Then Me.Enabled = True
        End Set
    End Property
    Private _interval As Integer = 250

    <Category("")> _
    <Description("")> _
    <Browsable(True)> _
    <DefaultValue(False)> _
    Public Property DuplicatePacketFix() As Boolean
        Get
            Return _duplicatePacketFix
        End Get
        Set(ByVal value As Boolean)
            _duplicatePacketFix = value
        End Set
    End Property
    Private _duplicatePacketFix As Boolean

#End Region

#Region " Public Readonly Properties "
    Public ReadOnly Property BeatCollection() As Collections.ObjectModel.ReadOnlyCollection(Of PulseBeat)
        Get
            ' Wraps the live list rather than a copy, so it shows beats added later and empties
            ' whenever TimedOut fires.
            Return New Collections.ObjectModel.ReadOnlyCollection(Of PulseBeat)(_beatCollection)
        End Get
    End Property
    Private _beatCollection As New List(Of PulseBeat)
#End Region

#Region " Public Readonly Properties that should be hidden from the designer"

#Region " Public Functions "
    Public Sub Beat()
        ' With DuplicatePacketFix on, calls alternate between recorded and ignored: the first sets
        ' _isFixed to 1 and continues, the second finds 1, resets it to 0 and returns, so of beats
        ' 1, 2, 3 and 4 only 1 and 3 are kept.
        If _duplicatePacketFix Then
            SyncLock _isFixedSyncObject
                If _isFixed = 1 Then
                    _isFixed = 0
                    Return
                End If
                _isFixed = 1
            End SyncLock
        End If

        ' Locked because the elapsed handler drains this list from the timer's thread.
        SyncLock _beatCollection
            _beatCollection.Add(New PulseBeat(True))
        End SyncLock
        ' Stop followed by Start restarts the countdown from the full Interval, so TimedOut fires
        ' only after a quiet period; Start arms the timer whether or not the Enabled property is
        ' True.
        tmrTimedOut.Stop()
        tmrTimedOut.Start()

        _isTimedOut = False
    End Sub

    ''' <summary>
    ''' Runs the elapsed logic synchronously on the caller's thread, with Nothing as event args,
    ''' which the handler never reads.
    ''' </summary>
    Public Sub PerformTimeOut()
        tmrTimedOut_Elapsed(tmrTimedOut, Nothing)
    End Sub
#End Region

    <Browsable(False)> _
  Public ReadOnly Property IsTimedOut() As Boolean
        Get
            Return _isTimedOut
        End Get
    End Property
    ''' <summary>
    ''' True until the first Beat or Enabled change, so a new pulse reads as timed out.
    ''' </summary>
    Private _isTimedOut As Boolean = True

    Private Sub tmrTimedOut_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrTimedOut.Elapsed
        tmrTimedOut.Enabled = False
        _isTimedOut = True

        Dim args As New TimedOutEventArgs


        SyncLock _beatCollection
            ' Each beat is copied into a new PulseBeat before the list is cleared, so handlers get
            ' their own snapshot while new beats collect in the emptied list.
            For Each beat As PulseBeat In _beatCollection
                Dim newBeat = New PulseBeat()
                newBeat._time = beat._time
                args._beats.Add(newBeat)
            Next
            _beatCollection.Clear()
        End SyncLock

        ' Raised outside the lock; when fired by the timer it runs on a thread-pool thread,
        ' because no SynchronizingObject is set, so UI handlers must marshal to the UI thread
        ' themselves.
        RaiseEvent TimedOut(Me, args)
    End Sub

#End Region

    ''' <summary>
    ''' Toggle for DuplicatePacketFix, holding 0 or 1, guarded by _isFixedSyncObject.
    ''' </summary>
    Private _isFixed As Integer
    Private _isFixedSyncObject As New Object

    <EditorBrowsable(ComponentModel.EditorBrowsableState.Advanced)> _
    Public Class PulseBeat
        Public ReadOnly Property Time() As Date
            Get
                Return _time
            End Get
        End Property
        Protected Friend _time As Date

        Public Overrides Function ToString() As String
            ' Appends the tick count in parentheses, which tells apart beats that fall within the
            ' same displayed second.
            Return _time.ToString + "(" + _time.Ticks.ToString + ")"
        End Function

        ''' <summary>
        ''' autoFill stamps the current local time; the parameterless overload leaves _time at its
        ''' default so the elapsed handler can copy a value in.
        ''' </summary>
        Public Sub New(ByVal autoFill As Boolean)
            If autoFill Then
                _time = Date.Now
            End If
        End Sub
        Public Sub New()

        End Sub
    End Class

    <EditorBrowsable(ComponentModel.EditorBrowsableState.Advanced)> _
    Public Class TimedOutEventArgs
        Inherits EventArgs

        Public Sub New()

        End Sub

        Public Overrides Function ToString() As String
            If _beats IsNot Nothing Then
                Return "Beats: " + _beats.Count.ToString
            End If
            Return MyBase.ToString()
        End Function

        <Category("")> _
        <Description("")> _
        <Browsable(True)> _
        <DefaultValue(GetType(List(Of PulseBeat)), Nothing)> _
        Public ReadOnly Property Beats() As Collections.ObjectModel.ReadOnlyCollection(Of PulseBeat)
            Get
                ' Wraps this event's own list, which the elapsed handler filled with copied beats.
                Return New Collections.ObjectModel.ReadOnlyCollection(Of PulseBeat)(_beats)
            End Get
        End Property

        Protected Friend _beats As New List(Of PulseBeat)

        Public Shared Empty As TimedOutEventArgs

    End Class

    Public Delegate Sub TimedOutEventHandler(ByVal sender As Object, ByVal e As TimedOutEventArgs)
End Class
