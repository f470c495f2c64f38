Imports System.ComponentModel.Design
Imports System.ComponentModel
Imports System.Windows.Forms.Design

Namespace UITypeEditors
''' <summary>
''' ToolboxItem(False) keeps this control out of the designer toolbox.
''' </summary>
<ToolboxItem(False)>
Public Class GradientPanelBordersControl
	Inherits UserControl

	''' <summary>
	''' The incoming flags seed _borders before Load runs, so Load can copy them onto the check
	''' boxes.
	''' </summary>
	Public Sub New(borders As GradientPanel.BordersFlag, editorService As IWindowsFormsEditorService)
		InitializeComponent()
		_borders = borders
		_editorService = editorService
	End Sub

	Private _editorService As IWindowsFormsEditorService
	''' <summary>
	''' Stays False until Load finishes, which separates CheckedChanged events raised while loading
	''' from later clicks.
	''' </summary>
	Private _userFired As Boolean

	Private _borders As GradientPanel.BordersFlag = GradientPanel.BordersFlag.None
	''' <summary>
	''' Holds the combined edge flags after editing; for example, starting from None and checking
	''' Top then Left gives Top Or Left.
	''' </summary>
	Public Property Borders() As GradientPanel.BordersFlag
		Get
			Return _borders
		End Get
		Set(ByVal value As GradientPanel.BordersFlag)
			_borders = value
		End Set
	End Property

	Private Sub GradientPanelBordersControl_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
		' With no flags set, every box stays unchecked as designed.
		If _borders <> 0 Then
			' Each test masks one bit: with _borders = Top Or Left, And Top yields Top so chkTop
			' is checked, while And Bottom yields None so chkBottom stays unchecked.
			chkTop.Checked = (_borders And GradientPanel.BordersFlag.Top) = GradientPanel.BordersFlag.Top
			chkBottom.Checked = (_borders And GradientPanel.BordersFlag.Bottom) = GradientPanel.BordersFlag.Bottom
			chkLeft.Checked = (_borders And GradientPanel.BordersFlag.Left) = GradientPanel.BordersFlag.Left
			chkRight.Checked = (_borders And GradientPanel.BordersFlag.Right) = GradientPanel.BordersFlag.Right
		End If

		' The flag is set only after the boxes mirror _borders. Until then, the CheckedChanged
		' events raised while loading do not alter _borders.
		_userFired = True
	End Sub

	Private Sub chkTop_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkTop.CheckedChanged
		If _userFired Then
			If chkTop.Checked Then
				' Or adds only this edge, and And Not clears only this edge, so the other border
				' bits are kept.
				_borders = _borders Or GradientPanel.BordersFlag.Top
			Else
				' Example: with Top Or Right, unchecking Top leaves only Right.
				_borders = _borders And Not GradientPanel.BordersFlag.Top
			End If

		End If
	End Sub


	''' <summary>
	''' Follows the chkTop pattern, changing only the Bottom bit.
	''' </summary>
	Private Sub chkBottom_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkBottom.CheckedChanged
		If _userFired Then

			If chkBottom.Checked Then
				_borders = _borders Or GradientPanel.BordersFlag.Bottom
			Else
				_borders = _borders And Not GradientPanel.BordersFlag.Bottom
			End If

		End If
	End Sub

	''' <summary>
	''' Follows the chkTop pattern, changing only the Left bit.
	''' </summary>
	Private Sub chkLeft_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkLeft.CheckedChanged
		If _userFired Then
			If chkLeft.Checked Then
				_borders = _borders Or GradientPanel.BordersFlag.Left
			Else
				_borders = _borders And Not GradientPanel.BordersFlag.Left
			End If

		End If
	End Sub

	''' <summary>
	''' Follows the chkTop pattern, changing only the Right bit.
	''' </summary>
	Private Sub chkRight_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkRight.CheckedChanged
		If _userFired Then
			If chkRight.Checked Then
				_borders = _borders Or GradientPanel.BordersFlag.Right
			Else
				' Clearing a bit that is already clear leaves _borders unchanged, so repeated
				' events do no harm.
				_borders = _borders And Not GradientPanel.BordersFlag.Right
			End If

		End If
	End Sub
End Class
End Namespace
