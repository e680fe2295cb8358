Public Class SmoothProgressBarTests
    ''' <summary>
    ''' 0 to 100 is kept and fills that share of the 216 pixel bar; a value outside is ignored.
    ''' </summary>
    <Fact>
    Public Sub ValueSetsTheFilledWidthAndIgnoresValuesOutOfRange()
        Using bar As New SmoothProgressBar.SmoothProgressBar
            bar.Value = 50
            Assert.Equal(108, bar.pnlProgress.Width)
            bar.Value = 101
            bar.Value = -1
            Assert.Equal(50, bar.Value)
            Assert.Equal(108, bar.pnlProgress.Width)
        End Using
    End Sub
End Class
