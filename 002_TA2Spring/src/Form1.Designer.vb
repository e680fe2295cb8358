<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ofdSelectUFOFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lstFiles As System.Windows.Forms.ListBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtMODName As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ofdSelectBaseMod As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnAddFile As System.Windows.Forms.Button
    Friend WithEvents btnDelFile As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtBaseMod As System.Windows.Forms.TextBox
    Friend WithEvents btnSelectBaseMod As System.Windows.Forms.Button
    Friend WithEvents sfdSelectSpringArchive As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btnSelectSpring As System.Windows.Forms.Button
    Friend WithEvents txtSpringArchive As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents barConvertProgress As SmoothProgressBar.SmoothProgressBar
    Friend WithEvents btnConvert As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblWorkingFile As System.Windows.Forms.Label
    Friend WithEvents txtMODDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtMODVersion As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lstFiles = New System.Windows.Forms.ListBox
        Me.ofdSelectUFOFile = New System.Windows.Forms.OpenFileDialog
        Me.btnAddFile = New System.Windows.Forms.Button
        Me.btnDelFile = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnConvert = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.barConvertProgress = New SmoothProgressBar.SmoothProgressBar
        Me.lblWorkingFile = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtSpringArchive = New System.Windows.Forms.TextBox
        Me.btnSelectSpring = New System.Windows.Forms.Button
        Me.sfdSelectSpringArchive = New System.Windows.Forms.SaveFileDialog
        Me.btnSelectBaseMod = New System.Windows.Forms.Button
        Me.txtBaseMod = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.btnHelp = New System.Windows.Forms.Button
        Me.ofdSelectBaseMod = New System.Windows.Forms.OpenFileDialog
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtMODName = New System.Windows.Forms.TextBox
        Me.txtMODDescription = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtMODVersion = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(328, 40)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "TA2Spring"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(8, 184)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(312, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "2. Select UFO files to convert:"
        '
        'lstFiles
        '
        Me.lstFiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstFiles.Location = New System.Drawing.Point(8, 200)
        Me.lstFiles.Name = "lstFiles"
        Me.lstFiles.Size = New System.Drawing.Size(280, 108)
        Me.lstFiles.TabIndex = 2
        Me.lstFiles.TabStop = False
        '
        'ofdSelectUFOFile
        '
        Me.ofdSelectUFOFile.DefaultExt = "ufo"
        Me.ofdSelectUFOFile.Filter = "UFO Files (*.ufo)|*.ufo|All Files|*.*"
        Me.ofdSelectUFOFile.Multiselect = True
        Me.ofdSelectUFOFile.RestoreDirectory = True
        Me.ofdSelectUFOFile.Title = "Select UFO File(s)"
        '
        'btnAddFile
        '
        Me.btnAddFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddFile.Enabled = False
        Me.btnAddFile.Location = New System.Drawing.Point(288, 208)
        Me.btnAddFile.Name = "btnAddFile"
        Me.btnAddFile.Size = New System.Drawing.Size(32, 40)
        Me.btnAddFile.TabIndex = 3
        Me.btnAddFile.Text = "+"
        '
        'btnDelFile
        '
        Me.btnDelFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDelFile.Enabled = False
        Me.btnDelFile.Location = New System.Drawing.Point(288, 256)
        Me.btnDelFile.Name = "btnDelFile"
        Me.btnDelFile.Size = New System.Drawing.Size(32, 40)
        Me.btnDelFile.TabIndex = 4
        Me.btnDelFile.TabStop = False
        Me.btnDelFile.Text = "-"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.Location = New System.Drawing.Point(8, 416)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(312, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "5. Convert files"
        '
        'btnConvert
        '
        Me.btnConvert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnConvert.Enabled = False
        Me.btnConvert.Location = New System.Drawing.Point(224, 432)
        Me.btnConvert.Name = "btnConvert"
        Me.btnConvert.Size = New System.Drawing.Size(96, 24)
        Me.btnConvert.TabIndex = 6
        Me.btnConvert.Text = "Convert"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(224, 488)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(96, 24)
        Me.btnClose.TabIndex = 7
        Me.btnClose.Text = "Close"
        '
        'barConvertProgress
        '
        Me.barConvertProgress.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.barConvertProgress.Caption = ""
        Me.barConvertProgress.ColorProgressBar = System.Drawing.Color.DarkSlateGray
        Me.barConvertProgress.Location = New System.Drawing.Point(8, 432)
        Me.barConvertProgress.Name = "barConvertProgress"
        Me.barConvertProgress.Size = New System.Drawing.Size(216, 24)
        Me.barConvertProgress.TabIndex = 10
        Me.barConvertProgress.TabStop = False
        Me.barConvertProgress.Value = 50
        '
        'lblWorkingFile
        '
        Me.lblWorkingFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblWorkingFile.Location = New System.Drawing.Point(8, 464)
        Me.lblWorkingFile.Name = "lblWorkingFile"
        Me.lblWorkingFile.Size = New System.Drawing.Size(312, 16)
        Me.lblWorkingFile.TabIndex = 11
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label5.Location = New System.Drawing.Point(8, 368)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(312, 16)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "4. Select Spring archive to create:"
        '
        'txtSpringArchive
        '
        Me.txtSpringArchive.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtSpringArchive.ForeColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.txtSpringArchive.Location = New System.Drawing.Point(8, 384)
        Me.txtSpringArchive.Name = "txtSpringArchive"
        Me.txtSpringArchive.ReadOnly = True
        Me.txtSpringArchive.Size = New System.Drawing.Size(280, 20)
        Me.txtSpringArchive.TabIndex = 13
        Me.txtSpringArchive.TabStop = False
        Me.txtSpringArchive.Text = "<Select File>"
        '
        'btnSelectSpring
        '
        Me.btnSelectSpring.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectSpring.Enabled = False
        Me.btnSelectSpring.Location = New System.Drawing.Point(288, 384)
        Me.btnSelectSpring.Name = "btnSelectSpring"
        Me.btnSelectSpring.Size = New System.Drawing.Size(32, 20)
        Me.btnSelectSpring.TabIndex = 5
        Me.btnSelectSpring.Text = "..."
        '
        'sfdSelectSpringArchive
        '
        Me.sfdSelectSpringArchive.DefaultExt = "sdz"
        Me.sfdSelectSpringArchive.Filter = "Spring Archives (*.sdz)|*.sdz|All Files|*.*"
        Me.sfdSelectSpringArchive.InitialDirectory = "C:\Program Files\Spring\mods"
        Me.sfdSelectSpringArchive.RestoreDirectory = True
        Me.sfdSelectSpringArchive.Title = "Select Spring Archive"
        '
        'btnSelectBaseMod
        '
        Me.btnSelectBaseMod.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectBaseMod.Enabled = False
        Me.btnSelectBaseMod.Location = New System.Drawing.Point(288, 336)
        Me.btnSelectBaseMod.Name = "btnSelectBaseMod"
        Me.btnSelectBaseMod.Size = New System.Drawing.Size(32, 20)
        Me.btnSelectBaseMod.TabIndex = 4
        Me.btnSelectBaseMod.Text = "..."
        '
        'txtBaseMod
        '
        Me.txtBaseMod.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtBaseMod.ForeColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.txtBaseMod.Location = New System.Drawing.Point(8, 336)
        Me.txtBaseMod.Name = "txtBaseMod"
        Me.txtBaseMod.ReadOnly = True
        Me.txtBaseMod.Size = New System.Drawing.Size(280, 20)
        Me.txtBaseMod.TabIndex = 16
        Me.txtBaseMod.TabStop = False
        Me.txtBaseMod.Text = "<Select File>"
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label6.Location = New System.Drawing.Point(8, 320)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(312, 16)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "3. Select base modification:"
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.Location = New System.Drawing.Point(8, 488)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(104, 24)
        Me.btnHelp.TabIndex = 8
        Me.btnHelp.Text = "Help"
        '
        'ofdSelectBaseMod
        '
        Me.ofdSelectBaseMod.DefaultExt = "sdz"
        Me.ofdSelectBaseMod.Filter = "Spring Archives (*.sdz)|*.sdz|All Files|*.*"
        Me.ofdSelectBaseMod.InitialDirectory = "C:\Program Files\Spring\mods"
        Me.ofdSelectBaseMod.Title = "Select Spring Archive"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(312, 16)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "1. Enter new modification details:"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 64)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(72, 20)
        Me.Label7.TabIndex = 20
        Me.Label7.Text = "Name:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtMODName
        '
        Me.txtMODName.Location = New System.Drawing.Point(80, 64)
        Me.txtMODName.Name = "txtMODName"
        Me.txtMODName.Size = New System.Drawing.Size(240, 20)
        Me.txtMODName.TabIndex = 0
        Me.txtMODName.Text = ""
        '
        'txtMODDescription
        '
        Me.txtMODDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtMODDescription.Location = New System.Drawing.Point(80, 112)
        Me.txtMODDescription.Multiline = True
        Me.txtMODDescription.Name = "txtMODDescription"
        Me.txtMODDescription.Size = New System.Drawing.Size(240, 64)
        Me.txtMODDescription.TabIndex = 2
        Me.txtMODDescription.Text = ""
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 112)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 20)
        Me.Label8.TabIndex = 22
        Me.Label8.Text = "Description:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtMODVersion
        '
        Me.txtMODVersion.Location = New System.Drawing.Point(80, 88)
        Me.txtMODVersion.Name = "txtMODVersion"
        Me.txtMODVersion.Size = New System.Drawing.Size(240, 20)
        Me.txtMODVersion.TabIndex = 1
        Me.txtMODVersion.Text = "1.0.0"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 88)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(72, 20)
        Me.Label9.TabIndex = 24
        Me.Label9.Text = "Version:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Form1
        '
        Me.AcceptButton = Me.btnClose
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(328, 519)
        Me.Controls.Add(Me.txtMODVersion)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtMODDescription)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtMODName)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnSelectBaseMod)
        Me.Controls.Add(Me.txtBaseMod)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.btnSelectSpring)
        Me.Controls.Add(Me.txtSpringArchive)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblWorkingFile)
        Me.Controls.Add(Me.barConvertProgress)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnConvert)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnDelFile)
        Me.Controls.Add(Me.btnAddFile)
        Me.Controls.Add(Me.lstFiles)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(334, 544)
        Me.MinimumSize = New System.Drawing.Size(334, 544)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TA2Spring"
        Me.ResumeLayout(False)

    End Sub

End Class
