' Wraps an existing form's window handle so its messages pass through a NativeWindow, and offers a
' variant that hands every message to an external provider.
Imports System.Windows.Forms

Namespace Utility

	Public Class NativeWindow
		Inherits System.Windows.Forms.NativeWindow
		Implements IDisposable

		Private _form As Form
		Private disposedValue As Boolean

		Public ReadOnly Property Form As Form
			Get
				Return _form
			End Get
		End Property

		Public Sub New(ByVal form As Windows.Forms.Form)
			MyBase.New()
			_form = form
			' Reading Handle creates the form's window if it does not exist yet, and the form must
			' not be Nothing.
			AssignHandle(form.Handle)
		End Sub

		Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
			MyBase.WndProc(m)
		End Sub


		Protected Overridable Sub Dispose(disposing As Boolean)
			If Not Me.disposedValue Then
				If disposing Then
					' The handle is the form's; it is released, not destroyed.
					ReleaseHandle()
				End If
			End If
			Me.disposedValue = True
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub
	End Class

	Public Class NativeWindowIncomplete

		Public Interface IWndProcProvider
			Sub WndProc(ByRef m As Message, defWndProcProvider As ExtNativeWindow)
		End Interface

		Public Class ExtNativeWindow
			Inherits System.Windows.Forms.NativeWindow

			Private _provider As IWndProcProvider

			Public Sub New(wpp As IWndProcProvider)
				_provider = wpp
			End Sub

			Protected Sub New()
				MyBase.New()
			End Sub

			Protected Overrides Sub WndProc(ByRef m As Windows.Forms.Message)
				' Every message goes to the provider, which also receives this window, so the base
				' WndProc is not called here and the provider decides whether default processing
				' runs, for example through DefWndProc.
				_provider.WndProc(m, Me)
			End Sub

		End Class

	End Class

End Namespace
