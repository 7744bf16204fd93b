Partial Class frmMain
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

    Friend WithEvents ledMain As Hangman.LEDDisplay
    Friend WithEvents picStart As System.Windows.Forms.PictureBox
    Friend WithEvents picOptions As System.Windows.Forms.PictureBox
    Friend WithEvents picLoad As System.Windows.Forms.PictureBox
    Friend WithEvents picExit As System.Windows.Forms.PictureBox
    Friend WithEvents picAbout As System.Windows.Forms.PictureBox
    Friend WithEvents lblClose As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.ledMain = New Hangman.LEDDisplay()
        Me.picStart = New System.Windows.Forms.PictureBox()
        Me.picOptions = New System.Windows.Forms.PictureBox()
        Me.picLoad = New System.Windows.Forms.PictureBox()
        Me.picExit = New System.Windows.Forms.PictureBox()
        Me.picAbout = New System.Windows.Forms.PictureBox()
        Me.lblClose = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ledMain
        '
        Me.ledMain.BackColor = System.Drawing.Color.Black
        Me.ledMain.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ledMain.ForeColor = System.Drawing.Color.Lime
        Me.ledMain.Location = New System.Drawing.Point(20, 40)
        Me.ledMain.Name = "ledMain"
        Me.ledMain.Size = New System.Drawing.Size(600, 380)
        Me.ledMain.TabIndex = 0
        '
        'picStart
        '
        Me.picStart.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picStart.Image = CType(resources.GetObject("picStart.Image"), System.Drawing.Image)
        Me.picStart.Location = New System.Drawing.Point(20, 430)
        Me.picStart.Name = "picStart"
        Me.picStart.Size = New System.Drawing.Size(100, 30)
        Me.picStart.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picStart.TabIndex = 1
        Me.picStart.TabStop = False
        '
        'picOptions
        '
        Me.picOptions.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picOptions.Image = CType(resources.GetObject("picOptions.Image"), System.Drawing.Image)
        Me.picOptions.Location = New System.Drawing.Point(130, 430)
        Me.picOptions.Name = "picOptions"
        Me.picOptions.Size = New System.Drawing.Size(100, 30)
        Me.picOptions.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picOptions.TabIndex = 2
        Me.picOptions.TabStop = False
        '
        'picLoad
        '
        Me.picLoad.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picLoad.Image = CType(resources.GetObject("picLoad.Image"), System.Drawing.Image)
        Me.picLoad.Location = New System.Drawing.Point(240, 430)
        Me.picLoad.Name = "picLoad"
        Me.picLoad.Size = New System.Drawing.Size(100, 30)
        Me.picLoad.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picLoad.TabIndex = 3
        Me.picLoad.TabStop = False
        '
        'picExit
        '
        Me.picExit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picExit.Image = CType(resources.GetObject("picExit.Image"), System.Drawing.Image)
        Me.picExit.Location = New System.Drawing.Point(521, 430)
        Me.picExit.Name = "picExit"
        Me.picExit.Size = New System.Drawing.Size(100, 30)
        Me.picExit.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picExit.TabIndex = 4
        Me.picExit.TabStop = False
        '
        'picAbout
        '
        Me.picAbout.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picAbout.Image = CType(resources.GetObject("picAbout.Image"), System.Drawing.Image)
        Me.picAbout.Location = New System.Drawing.Point(350, 430)
        Me.picAbout.Name = "picAbout"
        Me.picAbout.Size = New System.Drawing.Size(100, 30)
        Me.picAbout.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picAbout.TabIndex = 5
        Me.picAbout.TabStop = False
        '
        'lblClose
        '
        Me.lblClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(164, Byte), Integer), CType(CType(164, Byte), Integer), CType(CType(164, Byte), Integer))
        Me.lblClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblClose.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClose.ForeColor = System.Drawing.Color.Black
        Me.lblClose.Location = New System.Drawing.Point(612, 10)
        Me.lblClose.Name = "lblClose"
        Me.lblClose.Size = New System.Drawing.Size(16, 12)
        Me.lblClose.TabIndex = 6
        Me.lblClose.Text = "X"
        Me.lblClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.BackColor = System.Drawing.Color.Black
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(640, 480)
        Me.Controls.Add(Me.lblClose)
        Me.Controls.Add(Me.picAbout)
        Me.Controls.Add(Me.picExit)
        Me.Controls.Add(Me.picLoad)
        Me.Controls.Add(Me.picOptions)
        Me.Controls.Add(Me.picStart)
        Me.Controls.Add(Me.ledMain)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Name = "frmMain"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        Me.ResumeLayout(False)

    End Sub

End Class
