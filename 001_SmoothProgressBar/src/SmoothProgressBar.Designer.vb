Partial Public Class SmoothProgressBar
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents pnlOuter As System.Windows.Forms.Panel
    Friend WithEvents pnlProgress As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlOuter = New System.Windows.Forms.Panel
        Me.pnlProgress = New System.Windows.Forms.Panel
        Me.pnlOuter.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlOuter
        '
        Me.pnlOuter.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlOuter.Controls.Add(Me.pnlProgress)
        Me.pnlOuter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlOuter.Location = New System.Drawing.Point(0, 0)
        Me.pnlOuter.Name = "pnlOuter"
        Me.pnlOuter.Size = New System.Drawing.Size(216, 24)
        Me.pnlOuter.TabIndex = 0
        '
        'pnlProgress
        '
        Me.pnlProgress.BackColor = System.Drawing.Color.Sienna
        Me.pnlProgress.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pnlProgress.Location = New System.Drawing.Point(-8, -8)
        Me.pnlProgress.Name = "pnlProgress"
        Me.pnlProgress.Size = New System.Drawing.Size(72, 40)
        Me.pnlProgress.TabIndex = 0
        '
        'SmoothProgressBar
        '
        Me.Controls.Add(Me.pnlOuter)
        Me.Name = "SmoothProgressBar"
        Me.Size = New System.Drawing.Size(216, 24)
        Me.pnlOuter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
