Imports System.Runtime.CompilerServices

Namespace ExtensionMethods

    <Extension>
    Public Module TrackBarExtensions

        ''' <summary>Properly sets a TrackBar with a new Minimum, Maximum and Value.</summary>
        ''' <param name="trackBar">TrackBar</param>
        ''' <param name="minimumValue">New Minimum Value that can be set</param>
        ''' <param name="maximumValue">New Maximum Value that can be set</param>
        ''' <param name="value">New Value</param>
        ''' <param name="numericUpDown">Also complementary update a NumericUpDown with the new value</param>
        <Extension>
        Public Sub Reset(
            trackBar As System.Windows.Forms.TrackBar,
            minimumValue As Integer,
            maximumValue As Integer,
            value As Integer,
            Optional numericUpDown As System.Windows.Forms.NumericUpDown = Nothing)

            ' Value is set only after both bounds, so it is checked against the new range. A value
            ' outside that range makes the setter throw ArgumentOutOfRangeException.
            trackBar.Maximum = maximumValue
            trackBar.Minimum = minimumValue
            trackBar.Value = value

            If numericUpDown IsNot Nothing Then
                ' The NumericUpDown gets the same range and value in the same order, and its Value
                ' setter throws the same way when the value is out of range.
                numericUpDown.Maximum = maximumValue
                numericUpDown.Minimum = minimumValue
                numericUpDown.Value = value
            End If

        End Sub

    End Module

End Namespace
