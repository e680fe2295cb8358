' A percentage progress bar built from two panels: pnlProgress is sized to a share of pnlOuter's
' width, and both panels paint the same caption. Setting Value or resizing pnlOuter recalculates
' that width. Each Paint handler draws the caption centred on pnlOuter's width with its own brush,
' so the text can take one colour over the filled part and another over the rest.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Partial Public Class SmoothProgressBar
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private PrivateValue = 0
    Private PrivateText = "0%"
    Private PrivateTextBehind As Brush = Brushes.Black
    Private PrivateTextInFront As Brush = Brushes.White
    Public Property ColorTextInFront() As Brush
        Get
            Return PrivateTextInFront
        End Get
        Set(ByVal Value As Brush)
            PrivateTextInFront = Value
        End Set
    End Property
    Public Property ColorTextBehind() As Brush
        Get
            Return PrivateTextBehind
        End Get
        Set(ByVal Value As Brush)
            PrivateTextBehind = Value
        End Set
    End Property
    Public Property ColorProgressBar() As Color
        Get
            Return pnlProgress.BackColor
        End Get
        Set(ByVal Value As Color)
            pnlProgress.BackColor = Value
        End Set
    End Property
    Public Property Caption() As String
        Get
            Return PrivateText
        End Get
        Set(ByVal Value As String)
            PrivateText = Value
            ' Both panels are repainted because each one draws its own copy of the caption.
            pnlOuter.Refresh()
            pnlProgress.Refresh()
        End Set
    End Property
    Public Property Value() As Integer
        Get
            Return PrivateValue
        End Get
        Set(ByVal nValue As Integer)
            ' Values outside 0 to 100 are silently ignored, and the previous value is kept.
            If nValue <= 100 And nValue >= 0 Then
                PrivateValue = nValue
                UpdateProgressWidth()
            End If
        End Set
    End Property
    Private Sub pnlOuter_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlOuter.Resize
        UpdateProgressWidth()
    End Sub

    Private Function UpdateProgressWidth()
        pnlProgress.Height = pnlOuter.Height
        pnlProgress.Location = New Point(0, 0)
        ' `/` divides as a floating-point number before the result is assigned to the integer
        ' Width. For example, an outer width of 250 and a value of 40 give 2.5 * 40 = 100 pixels.
        pnlProgress.Width = (pnlOuter.Width / 100) * PrivateValue
    End Function
    Private Function drawtext(ByVal e As System.Windows.Forms.PaintEventArgs, ByVal h As Integer, ByVal sender As Panel, ByVal brushcolor As Brush)
        Dim nFont As New Font("Courier New", 10)
        Dim nSF As New StringFormat
        nSF.Alignment = StringAlignment.Center
        ' Subtracting the panel's X makes both copies of the text land at the same spot relative
        ' to pnlOuter. The text sits 10 pixels above the panel's vertical midpoint.
        e.Graphics.DrawString(PrivateText, nFont, brushcolor, -sender.Location.X + pnlOuter.Width / 2, (sender.Height / 2) - 10, nSF)
        nFont.Dispose()
        nSF.Dispose()
    End Function
    Private Sub pnlProgress_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlProgress.Paint
        drawtext(e, 14, DirectCast(sender, Panel), PrivateTextInFront)
    End Sub
    Private Sub pnlOuter_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlOuter.Paint
        drawtext(e, 4, DirectCast(sender, Panel), PrivateTextBehind)
    End Sub

End Class
