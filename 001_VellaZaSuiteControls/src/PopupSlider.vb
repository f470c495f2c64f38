Public Class PopupSlider


    ''' <summary>
    ''' Shows the PopupSlider at the correct location
    ''' </summary>
    ''' <param name="parentForm">
    ''' The parent form, this value needs to be set, or it wil throw an error
    ''' </param>
    ''' <param name="parentControl">
    ''' The control in which the popup should be shaown
    ''' </param>
    ''' <param name="valueChangedCallback">
    ''' The function that is called when the y position is changed
    ''' </param>
    ''' <param name="minimum">
    ''' The minimal value that is shown (needs to be 0 or higher, cannot be higher than maximum)
    ''' </param>
    ''' <param name="maximum">
    ''' The maximum value that is shown (needs to be higher than 0, and higher than minimum)
    ''' </param>
    ''' <param name="value">
    ''' The current value, needs to be between minimum and maximum
    ''' </param>
    ''' 
    ''' <exception cref="ArgumentException">
    ''' Is raised when any of the parameters don't conform to the requirments
    ''' </exception>
    Public Shared Sub Show(parentForm As Form, parentControl As Control, valueChangedCallback As Forms.PopupSlider.ValueChangedCallback, minimum As Integer, maximum As Integer, value As Integer)
        ' Both references are checked before the slider is built, so a missing one fails here with
        ' ArgumentException rather than inside the popup.
        If parentForm Is Nothing Then
            Throw New ArgumentException("ParentForm is null (Nothing in Visual Basic).", "parentForm")
        End If
        If parentControl Is Nothing Then
            Throw New ArgumentException("ParentControl is null (Nothing in Visual Basic).", "parentControl")
        End If
        ' Zero is allowed for minimum and value, but maximum must be at least 1; for example
        ' minimum 0, maximum 1, value 0 passes, while maximum 0 throws.
        If minimum < 0 Then
            Throw New ArgumentException("Minimum needs to be 0 (zero) or higher. It is currently " & minimum.ToString & ".", "minimum")
        End If
        If maximum <= 0 Then
            Throw New ArgumentException("Maximum needs to be a positive integer. It is currently " & maximum.ToString & ".", "maximum")
        End If
        If value < 0 Then
            Throw New ArgumentException("Value needs to be 0 (zero) or higher. It is currently " & value.ToString & ".", "value")
        End If

        Dim slider As New Forms.PopupSlider(parentControl, valueChangedCallback, minimum, maximum, value)
        ' Passing parentForm makes that form the owner of the popup.
        slider.Show(parentForm)
    End Sub

End Class
