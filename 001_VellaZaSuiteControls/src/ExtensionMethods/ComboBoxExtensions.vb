#Region " Option Statements "

Option Strict On
Option Explicit On
Option Infer Off

#End Region

#Region " Imports "

Imports System.Runtime.CompilerServices

#End Region

Namespace ExtensionMethods

''' <summary>
''' Contains extension methods for <see cref="ComboBox"/>.
''' </summary>
Public Module ComboBoxExtensions

#Region " Public Extension Methods "

    ''' <summary>  
    ''' Determines whether the combo-box contains the specified text.
    ''' </summary>
    ''' <param name="comboBox">
    ''' The ComboBox to search.
    ''' </param>
    ''' <param name="text">
    ''' The text to locate.
    ''' </param>
    ''' <returns>
    ''' <c>True</c> if the <paramref name="text"/> is located within the combo-box;
    ''' otherwise, <c>False</c>.
    ''' </returns>
    <Extension> _
    Public Function ContainsItemWithText([comboBox] As ComboBox, text As String) As [Boolean]
        ' This forwards unchanged to Common.ComboBox.ContainsItemWithText, where the matching
        ' rules are decided.
        Return Common.ComboBox.ContainsItemWithText([comboBox], text)
    End Function

    ''' <summary>  
    ''' Sets a cue that appears in a combo box in the absence of keyboard focus.
    ''' </summary>
    ''' <param name="aComboBox">
    ''' A ComboBox to receive the cue banner.
    ''' </param>
    ''' <param name="text">
    ''' A String to display or null to remove the current cue-banner.
    ''' </param>
    <Extension> _
    Public Sub SetCueBanner(aComboBox As ComboBox, text As String)
        ' Nothing as text is documented to remove the current cue banner, and the value is passed
        ' through unchanged.
        Common.ComboBox.SetCueBanner(aComboBox, text)
    End Sub

    ''' <summary>  
    ''' Selects an item within the combo-box by searching its text.
    ''' </summary>
    ''' <param name="comboBox">
    ''' The ComboBox to select.
    ''' </param>
    ''' <param name="text">
    ''' The text to locate.
    ''' </param>
    ''' <returns>
    ''' The zero-based index of the currently selected item.
    ''' A value of -1 is returned if no item is selected or the item 
    ''' could not be found within the combo-box. 
    ''' </returns>
    ''' <exception cref="System.ArgumentException">
    ''' An error occurred in retrieving or setting the <see cref="ComboBox.SelectedIndex"/> or <see cref="ComboBox.Text"/> property.
    ''' </exception>
    <Extension> _
    Public Function SelectItemByText([comboBox] As ComboBox, text As String) As Integer
        ' This extension is named SelectItemByText but forwards to
        ' Common.ComboBox.SelectItemViaText. It returns -1 when nothing is selected or the text is
        ' not found.
        Return Common.ComboBox.SelectItemViaText([comboBox], text)
    End Function

#End Region

End Module

End Namespace
