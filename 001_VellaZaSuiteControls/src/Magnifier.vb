Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Xml.Serialization
Imports VellaZa.Suite.Controls.Utility.Win32
Imports VellaZa.Suite.Controls.Utility.Win32.Constants
Imports VellaZa.Suite.Controls.Utility.Win32.Structures

<System.ComponentModel.DefaultProperty(NameOf(Magnifier.Magnification))>
<System.ComponentModel.DefaultEvent(NameOf(Magnifier.MagnificationChanged))>
<XmlType("Controls.Magnifier")>
Public Class Magnifier
	Inherits UserControl

	''' <summary>
	''' Raised only while the magnifier window exists; see the Magnification setter.
	''' </summary>
	Public Event MagnificationChanged(ByVal sender As Object, ByVal e As MagnificationChangedEventArgs)

	' -------------------------------------------------------------------------------------------------------------------------------
	Public Sub New()
		MyBase.New()
		InitializeComponent()
		' The list starts empty rather than Nothing, because SetupMagnifier reads its Count.
		_excludeForms = New List(Of IntPtr)
	End Sub

	' -------------------------------------------------------------------------------------------------------------------------------
	#Region "***  private and common variables  ***"

	Private doInit As Boolean
	Private _form As System.Windows.Forms.Form
	Private _magnification As Single = 2.0F
	Private _excludeForms As List(Of IntPtr)
	Private _sourceArea As System.Drawing.Point = System.Drawing.Point.Empty
	Private _gridSize As System.Drawing.Size
	Private _updateInterval As Integer = 16
	Private _enabled As Boolean
	Private _isLayered As Boolean
	Private _isInitialized As Boolean
	Private _magnificationHwnd As IntPtr
	Private magWindowRect As New RECT()
	Private mousePoint As New Structures.POINTS()
	Private sourceRect As New RECT()

	#End Region
	' -------------------------------------------------------------------------------------------------------------------------------
	#Region "***  event handlers  ***"
	#End Region
	' -------------------------------------------------------------------------------------------------------------------------------
	#Region "***  properties  ***"

	<System.ComponentModel.Browsable(False)>
	Public Property Form As System.Windows.Forms.Form
		Get
			Return Me._form
		End Get
		Set(value As System.Windows.Forms.Form)
			Me._form = value
		End Set
	End Property
	''' <summary>
	''' The magnification API requires Windows Vista or later.
	''' </summary>
	Public ReadOnly Property SupportedOS As Boolean
		Get
			Return Utility.OperatingSystem.IsWindowsVistaOrAbove.Value
		End Get
	End Property
	''' <summary>
	''' Magnification level. 1.0 corresponds to no magnification, and larger values result in a corresponding amount of magnification.
	''' For example, a value of 1.5 makes the screen content 50 percent larger. A magnification factor less than 1.0 is not valid and
	''' will be clamped back to 1.
	''' </summary>
	<System.ComponentModel.Category("")>
	<System.ComponentModel.Browsable(True)>
	<System.ComponentModel.DefaultValue(2.0F)>
	<System.ComponentModel.Description("Magnification level. 1.0 corresponds to no magnification, and larger values result in a corresponding amount of magnification. For example, a value of 1.5 makes the screen content 50 percent larger. A magnification factor less than 1.0 is not valid and will be clamped back to 1.")>
	Public Property Magnification() As Single
		Get
			Return _magnification
		End Get
		Set(ByVal value As Single)
			Dim oldValue = _magnification

			' Values below 1.0 are clamped to 1.0, so ZoomOut and direct assignment both stop at
			' no magnification.
			If value < 1.0F Then
				value = 1.0F
			End If

			_magnification = value

			' Before the magnifier window exists, the value is only stored and no event is raised;
			' SetupMagnifier applies it later. Once the window exists, the event is raised on
			' every assignment, even when the value is unchanged.
			If Not _magnificationHwnd.Equals(IntPtr.Zero) Then
				Dim magnificationTransform = New Transformation(_magnification)

				Utility.Win32.Magnification.UnsafeNativeMethods.MagSetWindowTransform(_magnificationHwnd, magnificationTransform)

				RaiseEvent MagnificationChanged(Me, New MagnificationChangedEventArgs(oldValue, _magnification))
			End If
		End Set
	End Property
	''' <summary>
	''' Form collection to be excluded from the magnifying process in case of 0-Level-Magnfication
	''' so provided Forms are excluded from  magnifying and therefore do show non-zoomed always
	''' Forms MUST be from same application and should be instance variables
	''' do not add the hoster form itself, independantly from having zero-level-magnfiication or not
	''' </summary>
	<System.ComponentModel.Category("")>
	<System.ComponentModel.Browsable(True)>
	<System.ComponentModel.DefaultValue(GetType(List(Of IntPtr)), Nothing)>
	<System.ComponentModel.Description("")>
	Public Property ExcludeForms() As List(Of IntPtr)
		Get
			Return Me._excludeForms
		End Get
		Set(value As List(Of IntPtr))
			Me._excludeForms = value
		End Set
	End Property
	''' <summary>
	''' Source area to magnify, relative to the magnification host form
	''' magnification will be made to the center of the specified screen area.
	''' A (0,0) for this location value will cause the magnifier to follow the mouse cursor.
	''' </summary>
	<System.ComponentModel.Category("")>
	<System.ComponentModel.Browsable(True)>
	<System.ComponentModel.DefaultValue(GetType(System.Drawing.Point), "0,0")>
	<System.ComponentModel.Description("")>
	Public Property SourceArea() As System.Drawing.Point
		Get
			Return _sourceArea
		End Get
		Set(ByVal value As System.Drawing.Point)
			_sourceArea = value
		End Set
	End Property
	''' <summary>
	''' Width and Height of magnification grid width
	''' </summary>
	<System.ComponentModel.Category("")>
	<System.ComponentModel.Browsable(True)>
	<System.ComponentModel.DefaultValue(GetType(System.Drawing.Size), "0,0")>
	<System.ComponentModel.Description("")>
	Public Property [GridSize]() As System.Drawing.Size
		Get
			Return _gridSize
		End Get
		Set(ByVal value As System.Drawing.Size)
			_gridSize = value
		End Set
	End Property
	''' <summary>
	''' Interval in which the magnifier will be updated in milliseconds 
	''' </summary>
	<System.ComponentModel.Category("")>
	<System.ComponentModel.Browsable(True)>
	<System.ComponentModel.DefaultValue(16)>
	<System.ComponentModel.Description("")>
	Public Property [UpdateInterval]() As Integer
		Get
			Return _updateInterval
		End Get
		Set(ByVal value As Integer)
			' Intervals below 1 fall back to the 16 ms default; other values go straight to the
			' timer.
			If value <= 0 Then
				value = 16
			End If
			_updateInterval = value

			Me.tmrUpdate.Interval = _updateInterval
		End Set
	End Property
	<System.ComponentModel.Category("")>
	<System.ComponentModel.Browsable(True)>
	<System.ComponentModel.DefaultValue(False)>
	<System.ComponentModel.Description("")>
	Public Overloads Property Enabled As Boolean
		Get
			Return _enabled
		End Get
		Set(ByVal value As Boolean)

			'     If enabling and the form isn't set the initialize on handle created
			'     this will probably never be the case for Designer use, but in case
			'     they want to init on create in the parent form they could just pass
			'     the form itself in, then it would be initialized immediately upon
			'     setting (if set after creation).
			If value AndAlso _form Is Nothing Then
				' Enabling without a host form is postponed: _enabled stays False here, and the
				' HandleCreated handler finds the form and repeats this call.
				doInit = True
				Return
			End If

			_enabled = value
			MyBase.Enabled = value

			' No native magnifier calls run in the designer; only the stored flag and the base
			' Enabled change.
			If DesignMode Then Return

			If _enabled Then
				Initialize()
				' SetupMagnifier creates a window of the "Magnifier" class, which exists only
				' after MagInitialize succeeded in Initialize, so this order must stay.
				If Not SetupMagnifier() Then
					Uninitialize()
					Return
				End If

				' The timer is started only after MagInitialize succeeded, so ticks never drive an
				' uninitialized magnifier.
				If _isInitialized Then
					UpdateMagnifier()
					tmrUpdate.Enabled = True
				End If
			Else
				Uninitialize()
				tmrUpdate.Enabled = False
			End If
		End Set
	End Property

	#End Region
	' -------------------------------------------------------------------------------------------------------------------------------
	#Region "***  methods  ***"

	Private Sub Magnifier_HandleCreated(sender As Object, e As EventArgs) Handles Me.HandleCreated
		' Note: if the user prefers to not assign the form instance via the designer form property
		' the form hosting this control will be selected here.
		If _form Is Nothing Then
			' Falls back to the form hosting the control when Form was not assigned.
			_form = Me.FindForm()
		End If

		'     This is called after setting the Enabled property before the form handle
		'     is created to setup the Timer and Init the mag stuff appropriate (set by or enabled property)
		If doInit Then
			doInit = False
			' Clearing the flag before re-entering the setter lets it be set again if FindForm
			' found no form, so the next handle creation tries once more.
			Me.Enabled = True
		End If
	End Sub
	Private Sub tmrUpdate_Tick(sender As Object, e As EventArgs) Handles tmrUpdate.Tick
		UpdateMagnifier()
	End Sub
	''' <summary>
	''' Gets the size of the screen area corresponding to the magnifier's client rect.
	''' </summary>
	''' <returns></returns>
	Public Function GetLensSize() As Drawing.Size
		' CInt rounds halves to even: the default 250x141 control at 2.0 gives 125x70, because
		' 70.5 rounds to 70.
		Return New System.Drawing.Size(CInt(Me.Width / _magnification), CInt(Me.Height / _magnification))
	End Function
	''' <summary>
	''' Zoom in the Magnification by Amount
	''' </summary>
	''' <param name="amount">value how much to increase magnification by</param>
	Public Sub ZoomIn(ByVal amount As Single)
		Me.Magnification += amount
	End Sub
	''' <summary>
	''' Zoom out the Magnification by Amount
	''' </summary>
	''' <param name="amount">value how much to decrease magnification by</param>
	Public Sub ZoomOut(ByVal amount As Single)
		' Clamping here as well keeps the old/new pair in the event at 1.0 or more.
		Magnification = Math.Max(_magnification - amount, 1.0F)
	End Sub
	Private Function Initialize() As Boolean
		If _form Is Nothing Then
			Return False
		End If

		' Returns False without a host form; otherwise the result of MagInitialize becomes the
		' initialized state.
		_isInitialized = UnsafeNativeMethods.MagInitialize()
		Return _isInitialized
	End Function
	''' <summary>
	''' When not initialized, this returns the default False and makes no native call.
	''' </summary>
	Private Function Uninitialize() As Boolean
		If _isInitialized Then
			If _isLayered Then
				' Only the WS_EX_LAYERED bit that SetupMagnifier set is cleared from the excluded
				' form; the other extended style bits are kept.
				_isLayered = User32.UnsafeNativeMethods.SetWindowLong(_excludeForms.Item(0), SetWindowLongOffsets.GWL_EXSTYLE, _
				User32.UnsafeNativeMethods.GetWindowLong(_excludeForms.Item(0), SetWindowLongOffsets.GWL_EXSTYLE) And Not WindowExStyle.WS_EX_LAYERED)
				_isLayered = False
			End If

			If Not _magnificationHwnd.Equals(IntPtr.Zero) Then
				UnsafeNativeMethods.DestroyWindow(_magnificationHwnd)
				_magnificationHwnd = IntPtr.Zero
			End If

			_isInitialized = False

			Return UnsafeNativeMethods.MagUninitialize()
		End If
	End Function
	Private Function SetupMagnifier() As Boolean
		' Get the hInstance for the current module, the hInstance of the .exe.
		Dim hInst = User32.UnsafeNativeMethods.GetModuleHandle(Nothing)

		' Set the initial window lens rectangle size.
		magWindowRect.top = 0
		magWindowRect.left = 0
		magWindowRect.right = Me.Width
		magWindowRect.bottom = Me.Height

		' Create a window to host the magnified content.
		_magnificationHwnd = User32.UnsafeNativeMethods.CreateWindowEx(WindowExStyle.WS_EX_LEFT, "Magnifier", "MagnifierWindow", _
		WindowStyle.WS_CHILD Or WindowStyle.WS_VISIBLE, magWindowRect.left, magWindowRect.top, magWindowRect.right, magWindowRect.bottom, _
		Me.Handle, System.IntPtr.Zero, hInst, System.IntPtr.Zero)

		' A zero handle means the window could not be created; Enabled then undoes the
		' initialization.
		If _magnificationHwnd.Equals(IntPtr.Zero) Then
			Return False
		End If

		' The exclusion list is read only here, so changes to ExcludeForms take effect only after
		' the magnifier is enabled again.
		If _excludeForms.Count > 0 Then
			User32.UnsafeNativeMethods.SetWindowLong(_excludeForms.Item(0), SetWindowLongOffsets.GWL_EXSTYLE, _
			User32.UnsafeNativeMethods.GetWindowLong(_excludeForms.Item(0), SetWindowLongOffsets.GWL_EXSTYLE) Or WindowExStyle.WS_EX_LAYERED)

			User32.UnsafeNativeMethods.SetLayeredWindowAttributes(_excludeForms.Item(0), 0, 90, LayeredWindowAttributes.LWA_ALPHA)
			_isLayered = True
			Utility.Win32.Magnification.UnsafeNativeMethods.MagSetWindowFilterList(_magnificationHwnd, Utility.Win32.Magnification.MagFilterModes.MW_FILTERMODE_EXCLUDE, _
			_excludeForms.Count, _excludeForms.Item(0))
		End If

		Dim magnificationTransform = New Transformation(_magnification)

		Return Utility.Win32.Magnification.UnsafeNativeMethods.MagSetWindowTransform(_magnificationHwnd, magnificationTransform)
	End Function
	Private Sub UpdateMagnifier()
		' Set the source rectangle for the magnifier control.
		magWindowRect.right = Me.Width
		magWindowRect.bottom = Me.Height

		' Set the lens size
		Dim lensWidth As Integer = CInt((magWindowRect.right - magWindowRect.left) / _magnification)
		' The control size is re-read on every update, so resizing the control changes the lens
		' without re-enabling.
		Dim lensHeight As Integer = CInt((magWindowRect.bottom - magWindowRect.top) / _magnification)

		' Get the source area to magnify, which by default is the mouse/cursor position
		If _sourceArea.Equals(System.Drawing.Point.Empty) Then
			User32.UnsafeNativeMethods.GetCursorPos(mousePoint)
		Else
			mousePoint.X = _sourceArea.X
			mousePoint.Y = _sourceArea.Y
		End If

		' Set the source rectangle
		' Calculate the top/left magnifier lens position or distance from mouse.X-mousePoint
		' Ensure the lens doesn't go off the screen

		sourceRect.left = mousePoint.X - (lensWidth \ 2)
		' The lens is centred on the point: with the cursor at (500,300) and a 125x70 lens, the
		' source starts at (438,265).
		sourceRect.top = mousePoint.Y - (lensHeight \ 2)
		Dim scrn As Screen = Screen.FromHandle(Me.Handle)

		' Don't scroll off the left of the screen.
		If sourceRect.left < 0 Then
			sourceRect.left = 0
		End If

		' Don't scroll off the right edge of the screen.
		If sourceRect.left > (scrn.Bounds.Width - lensWidth) Then
			sourceRect.left = scrn.Bounds.Width - lensWidth
		End If

		' Right and bottom are derived from the clamped left and top, so the source rectangle
		' always keeps the lens size.
		sourceRect.right = sourceRect.left + lensWidth

		' Don't scroll off the top of the screen.
		If sourceRect.top < 0 Then
			sourceRect.top = 0
		End If

		' Don't scroll off the bottom.
		If sourceRect.top > (scrn.Bounds.Bottom - lensHeight) Then
			' The clamp keeps the lens inside the screen: on a 1080-pixel-high screen with a
			' 70-pixel lens, top is at most 1010.
			sourceRect.top = scrn.Bounds.Bottom - lensHeight
		End If

		sourceRect.bottom = sourceRect.top + lensHeight

		' The real source rectangle
		Utility.Win32.Magnification.UnsafeNativeMethods.MagSetWindowSource(_magnificationHwnd, sourceRect)

		' Force redraw.
		User32.UnsafeNativeMethods.SetWindowPos(_magnificationHwnd, IntPtr.Zero, magWindowRect.left, _
		magWindowRect.top, magWindowRect.right, magWindowRect.bottom, 0)
	End Sub

	#End Region
	' -------------------------------------------------------------------------------------------------------------------------------
	#Region "***  Structures  ***"

	''' <summary>
	''' The nine floats form the 3x3 matrix that MagSetWindowTransform reads in sequence.
	''' </summary>
	<StructLayout(LayoutKind.Sequential)>
	<XmlType("Magnifier.Transformation")>
	Friend Structure Transformation
		Public m00 As Single
		Public m10, m20, m01, m11, m21, m02, m12, m22 As Single

		''' <summary>
		''' Only the diagonal is set: m00 and m11 scale x and y, and m22 = 1 keeps the homogeneous
		''' coordinate. Because the other entries stay zero, their field order does not change the
		''' result.
		''' </summary>
		Public Sub New(ByVal magnificatorFactor As Single)
			m00 = magnificatorFactor
			m11 = magnificatorFactor
			m22 = 1.0F
		End Sub
	End Structure

	#End Region
	'---------------------------------------------------------------------------------------------------------------------------------------
	#Region "***  support classes  ***"

	''' <summary>
	''' Event data for the MagnificationChanged event
	''' </summary>
	''' <remarks></remarks>
	Public Class MagnificationChangedEventArgs
		Inherits EventArgs
		''' <summary>
		''' Old magnification value
		''' </summary>
		''' <remarks></remarks>
		Private _oldMagnification As Single
		''' <summary>
		''' New magnification value
		''' </summary>
		''' <remarks></remarks>
		Private _newMagnification As Single
		Public Sub New(ByVal oldMagnification As Single, ByVal newMagnification As Single)
			_oldMagnification = oldMagnification
			_newMagnification = newMagnification
		End Sub
		''' <summary>
		''' Old magnification value
		''' </summary>
		''' <remarks></remarks>
		Public ReadOnly Property OldMagnification() As Single
			Get
				Return _oldMagnification
			End Get
		End Property
		''' <summary>
		''' New magnification value
		''' </summary>
		''' <remarks></remarks>
		Public ReadOnly Property NewMagnification() As Single
			Get
				Return _newMagnification
			End Get
		End Property
	End Class

	#End Region
	'---------------------------------------------------------------------------------------------------------------------------------------
	#Region "***  native methods  ***"

	<XmlType("Magnifier.UnsafeNativeMethods")>
	Friend Class UnsafeNativeMethods

		<DllImport("Magnification.dll")>
		Friend Shared Function MagInitialize() As Boolean
		End Function
		<DllImport("Magnification.dll")>
		Friend Shared Function MagUninitialize() As Boolean
		End Function
		''' <summary>
		''' ByRef passes the structure by address, as the native function takes a pointer to the
		''' matrix.
		''' </summary>
		<DllImport("Magnification.dll", CallingConvention:=CallingConvention.StdCall)>
		Friend Shared Function MagSetWindowTransform(ByVal hwnd As IntPtr, ByRef pTransform As Transformation) As Boolean
		End Function
		<DllImport("Magnification.dll", CallingConvention:=CallingConvention.StdCall)>
		Friend Shared Function MagSetWindowSource(ByVal hwnd As IntPtr, ByVal pTransform As RECT) As Boolean
		End Function
		<DllImport("user32.dll", SetLastError:=True)>
		Friend Shared Function DestroyWindow(ByVal hWnd As IntPtr) As Boolean
		End Function
	End Class

	#End Region
	' -------------------------------------------------------------------------------------------------------------------------------
End Class
