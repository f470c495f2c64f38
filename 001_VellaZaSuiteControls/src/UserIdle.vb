' Detects user inactivity by polling the system's last-input tick once a second while enabled, and
' reports changes between active and idle as events. The timer's Tick handler compares GetIdleTime
' against Duration. The isIdle flag makes UserIdle and UserWakeUp fire only when the state
' changes, not on every tick. GetIdleTime keeps the last seen input tick in lastInputTime between
' calls.
Imports System.Runtime.InteropServices
Imports System.ComponentModel


<DefaultProperty("Interval"), DefaultEvent("UserIdle"), ToolboxBitmapAttribute(GetType(UserIdle), "UserIdle.bmp")>
Public Class UserIdle
	Inherits Component

	<System.Diagnostics.DebuggerNonUserCode()>
	Public Sub New(container As System.ComponentModel.IContainer)
		MyClass.New()
		' Adding itself to the designer's container lets the container dispose this component, and
		' with it the timer.
		If container IsNot Nothing Then container.Add(Me)
	End Sub


#Region "<Additional functions>"
	<StructLayout(LayoutKind.Sequential)>
	Private Structure LASTINPUTINFO
		<MarshalAs(UnmanagedType.U4)>
		Friend cbSize As Integer
		<MarshalAs(UnmanagedType.U4)>
		Friend dwTime As Integer
	End Structure

	<DllImport("user32.dll", EntryPoint:="GetLastInputInfo")>
	Private Shared Function GetLastInputInfo(ByRef plii As LASTINPUTINFO) As Boolean
	End Function

#End Region
	<System.Diagnostics.DebuggerNonUserCode()>
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overrides Sub Dispose(disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	Private components As System.ComponentModel.IContainer

	Friend WithEvents tmrIdleCheck As System.Windows.Forms.Timer

	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.tmrIdleCheck = New System.Windows.Forms.Timer(Me.components)
		'
		'tmrIdleCheck
		'
		Me.tmrIdleCheck.Interval = 1000

	End Sub

#Region "Events"
	Public Event UserIdle(ByVal sender As Object, ByVal e As UserIdleEventArgs)
	Public Event UserWakeUp(ByVal sender As Object, ByVal e As UserWakeEventArgs)

	<EditorBrowsable(EditorBrowsableState.Advanced)>
	Public Class UserIdleEventArgs
		Inherits EventArgs
	End Class
	<EditorBrowsable(EditorBrowsableState.Advanced)>
	Public Class UserWakeEventArgs
		Inherits EventArgs
	End Class
#End Region

#Region "Properties"

	Dim lastInputTime As Integer
	Dim lastInputInformation As LASTINPUTINFO


	Private _enabled As Boolean
	<Browsable(True)>
	<Category("")>
	<Description("")>
	<DefaultValue(False)>
	Public Property Enabled() As Boolean
		Get
			Return _enabled
		End Get
		Set(ByVal value As Boolean)
			_enabled = value
			' The timer starts out disabled, so no idle checking happens until Enabled is set to
			' True.
			tmrIdleCheck.Enabled = _enabled
		End Set
	End Property

	Private _duration As TimeSpan = New TimeSpan(0, 5, 0)
	<Browsable(True)>
	<Category("Behavior")>
	<Description("")>
	<DefaultValue(GetType(TimeSpan), Nothing)>
	Public Property Duration() As TimeSpan
		Get
			Return _duration
		End Get
		Set(ByVal value As TimeSpan)
			_duration = value
		End Set
	End Property

#End Region

	Private Function GetIdleTime() As Integer
		' GetLastInputInfo requires cbSize to be set to the structure size before the call.
		lastInputInformation.cbSize = Marshal.SizeOf(lastInputInformation)
		If GetLastInputInfo(lastInputInformation) Then
			' A changed input tick means input arrived since the previous check, so the tick is
			' remembered and the idle time is reported as 0. Only an unchanged tick yields elapsed
			' time.
			If lastInputInformation.dwTime <> lastInputTime Then
				lastInputTime = lastInputInformation.dwTime
				GetIdleTime = 0
			Else
				GetIdleTime = Environment.TickCount - lastInputInformation.dwTime
			End If
		Else
			' A failed call counts as no idle time, which raises UserWakeUp if the component is
			' currently idle.
			GetIdleTime = 0
		End If
		Return GetIdleTime
	End Function

	Dim isIdle As Boolean
	Private Sub tmrIdleCheck_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrIdleCheck.Tick
		' With the default five-minute Duration (300000 ms), input last seen at tick 1000000 and a
		' check at tick 1301000 gives 301000, which exceeds it and raises UserIdle once.
		If GetIdleTime() > _duration.TotalMilliseconds Then
			If Not isIdle Then
				isIdle = True
				RaiseEvent UserIdle(Me, New UserIdleEventArgs)
			End If
		Else
			If isIdle Then
				isIdle = False
				RaiseEvent UserWakeUp(Me, New UserWakeEventArgs)
			End If
		End If
	End Sub

End Class
