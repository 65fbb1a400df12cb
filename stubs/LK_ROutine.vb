' Stand-in for the ERP's routine library LKReadISOT, which can't be had here.
Namespace LKReadISOT

    Public Module LK_ROutine

        ''' <summary>Sets the bar's range and colour, then its value held within that range.</summary>
        Public Sub _GaugeBar(bar As ProgressBar, minimum As Integer, maximum As Integer, value As Integer, colour As Color)
            bar.Minimum = minimum
            bar.Maximum = maximum
            bar.ForeColor = colour
            bar.Value = Math.Max(bar.Minimum, Math.Min(bar.Maximum, value))
        End Sub

    End Module

End Namespace
