Imports System.Runtime.CompilerServices

Namespace ExtensionMethods

    <Extension>
    Public Module TimerExtensions

        ''' <summary>Properly sets a new interval on a timer including needed checks.</summary>
        ''' <param name="timer">A timer</param>
        ''' <param name="interval">Interval (ms) to set</param>
        ''' <param name="minimumInterval">Optional : Minimum interval that can be set.</param>
        ''' <param name="maximumInterval">Optional : Maximum interval that can be set.</param>
        <Extension>
        Public Sub SetInterval(
            timer As System.Windows.Forms.Timer,
            interval As Integer,
            Optional minimumInterval As Integer = 0,
            Optional maximumInterval As Integer = Integer.MaxValue - 1)

            ' The timer is stopped first, so it stays stopped whenever the final interval is not
            ' positive.
            timer.Stop()

            ' Zero is exempt from the minimum, so passing 0 switches the timer off. For example,
            ' 50 with a minimum of 100 gives 100.
            If interval <> 0 AndAlso interval < minimumInterval Then
                interval = minimumInterval
            End If

            If interval > maximumInterval Then
                interval = maximumInterval
            End If

            ' Timer.Interval rejects values below 1, so non-positive intervals are never assigned.
            If interval > 0 Then
                timer.Interval = interval
                timer.Start()
            End If

        End Sub

    End Module

End Namespace
