' Shows one SmoothProgressBar with the Value and Caption given on the command line:
'   mono Example.exe 40 "Loading..."
Module Example
    Sub Main(ByVal args() As String)
        Dim bar As New SmoothProgressBar.SmoothProgressBar
        bar.ColorProgressBar = Color.SteelBlue
        bar.ColorTextBehind = Brushes.Black
        bar.ColorTextInFront = Brushes.White
        bar.Value = CInt(args(0))
        bar.Caption = args(1)
        bar.Dock = DockStyle.Top
        Dim window As New Form
        window.Text = "SmoothProgressBar example"
        window.ClientSize = New Size(300, 24)
        window.Controls.Add(bar)
        Application.Run(window)
    End Sub
End Module
