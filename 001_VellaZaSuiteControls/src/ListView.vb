Imports System.ComponentModel

''' <summary>
''' A ListView that can colour every other line with AlternateLineColor.
''' </summary>
Public Class ListView
    Inherits System.Windows.Forms.ListView

    Private Const WM_PAINT As Integer = &HF
    Private _alternateLineColor As Color = Color.Empty

    ''' <summary>
    ''' The back colour of every other line (the second, fourth, ...); Empty leaves the lines as they are.
    ''' </summary>
    <Category("Appearance")>
    <DefaultValue(GetType(Color), "")>
    Public Property AlternateLineColor As Color
        Get
            Return _alternateLineColor
        End Get
        Set(value As Color)
            _alternateLineColor = value
            ColorLines()
        End Set
    End Property

    ''' <summary>
    ''' Lines are coloured again before each paint, so added, removed and sorted items follow.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = WM_PAINT Then ColorLines()
        MyBase.WndProc(m)
    End Sub

    Private Sub ColorLines()
        If _alternateLineColor.IsEmpty Then Return
        For Each item As ListViewItem In Items
            Dim lineColor As Color = If(item.Index Mod 2 = 1, _alternateLineColor, BackColor)
            If item.BackColor <> lineColor Then item.BackColor = lineColor
        Next
    End Sub

    ''' <summary>
    ''' The states of a list view group (LVGS_*).
    ''' </summary>
    <Flags()>
    Public Enum ListViewGroupState
        Normal = 0
        Collapsed = 1
        Hidden = 2
        NoHeader = 4
        Collapsible = 8
        Focused = 16
        Selected = 32
        SubSeted = 64
        SubSetLinkFocused = 128
    End Enum

    ''' <summary>
    ''' The alignment of a group's header or footer text.
    ''' </summary>
    Public Enum HeaderFooterAlign
        Left = 0
        Center = 1
        Right = 2
    End Enum

End Class
