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

    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents txtV0 As System.Windows.Forms.TextBox
    Friend WithEvents txtV1 As System.Windows.Forms.TextBox
    Friend WithEvents txtV3 As System.Windows.Forms.TextBox
    Friend WithEvents txtV2 As System.Windows.Forms.TextBox
    Friend WithEvents txtV5 As System.Windows.Forms.TextBox
    Friend WithEvents txtV4 As System.Windows.Forms.TextBox
    Friend WithEvents txtV7 As System.Windows.Forms.TextBox
    Friend WithEvents txtV6 As System.Windows.Forms.TextBox
    Friend WithEvents txtVF As System.Windows.Forms.TextBox
    Friend WithEvents txtVE As System.Windows.Forms.TextBox
    Friend WithEvents txtVD As System.Windows.Forms.TextBox
    Friend WithEvents txtVC As System.Windows.Forms.TextBox
    Friend WithEvents txtVB As System.Windows.Forms.TextBox
    Friend WithEvents txtVA As System.Windows.Forms.TextBox
    Friend WithEvents txtV9 As System.Windows.Forms.TextBox
    Friend WithEvents txtV8 As System.Windows.Forms.TextBox
    Friend WithEvents txtI As System.Windows.Forms.TextBox
    Friend WithEvents ProgramTimer As System.Windows.Forms.Timer
    Friend WithEvents txtCurrentKey As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents txtDelay As System.Windows.Forms.TextBox
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents lblPC As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.txtV0 = New System.Windows.Forms.TextBox
        Me.txtV1 = New System.Windows.Forms.TextBox
        Me.txtV3 = New System.Windows.Forms.TextBox
        Me.txtV2 = New System.Windows.Forms.TextBox
        Me.txtV5 = New System.Windows.Forms.TextBox
        Me.txtV4 = New System.Windows.Forms.TextBox
        Me.txtV7 = New System.Windows.Forms.TextBox
        Me.txtV6 = New System.Windows.Forms.TextBox
        Me.txtVF = New System.Windows.Forms.TextBox
        Me.txtVE = New System.Windows.Forms.TextBox
        Me.txtVD = New System.Windows.Forms.TextBox
        Me.txtVC = New System.Windows.Forms.TextBox
        Me.txtVB = New System.Windows.Forms.TextBox
        Me.txtVA = New System.Windows.Forms.TextBox
        Me.txtV9 = New System.Windows.Forms.TextBox
        Me.txtV8 = New System.Windows.Forms.TextBox
        Me.txtI = New System.Windows.Forms.TextBox
        Me.ProgramTimer = New System.Windows.Forms.Timer(Me.components)
        Me.txtCurrentKey = New System.Windows.Forms.TextBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.txtDelay = New System.Windows.Forms.TextBox
        Me.lblPC = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem5})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem2, Me.MenuItem3, Me.MenuItem4})
        Me.MenuItem1.Text = "&File"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 0
        Me.MenuItem2.Text = "Open ROM"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.Text = "-"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 2
        Me.MenuItem4.Text = "Exit"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 1
        Me.MenuItem5.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem6, Me.MenuItem7, Me.MenuItem8, Me.MenuItem9})
        Me.MenuItem5.Text = "&Run"
        '
        'MenuItem6
        '
        Me.MenuItem6.Enabled = False
        Me.MenuItem6.Index = 0
        Me.MenuItem6.Text = "Go!"
        '
        'MenuItem7
        '
        Me.MenuItem7.Enabled = False
        Me.MenuItem7.Index = 1
        Me.MenuItem7.Text = "Pause..."
        '
        'MenuItem8
        '
        Me.MenuItem8.Enabled = False
        Me.MenuItem8.Index = 2
        Me.MenuItem8.Text = "Stop"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 3
        Me.MenuItem9.Shortcut = System.Windows.Forms.Shortcut.F2
        Me.MenuItem9.Text = "Step Forward 1"
        '
        'txtV0
        '
        Me.txtV0.Location = New System.Drawing.Point(352, 9)
        Me.txtV0.Name = "txtV0"
        Me.txtV0.Size = New System.Drawing.Size(64, 21)
        Me.txtV0.TabIndex = 0
        Me.txtV0.Text = "0"
        '
        'txtV1
        '
        Me.txtV1.Location = New System.Drawing.Point(352, 26)
        Me.txtV1.Name = "txtV1"
        Me.txtV1.Size = New System.Drawing.Size(64, 21)
        Me.txtV1.TabIndex = 1
        Me.txtV1.Text = "0"
        '
        'txtV3
        '
        Me.txtV3.Location = New System.Drawing.Point(352, 60)
        Me.txtV3.Name = "txtV3"
        Me.txtV3.Size = New System.Drawing.Size(64, 21)
        Me.txtV3.TabIndex = 3
        Me.txtV3.Text = "0"
        '
        'txtV2
        '
        Me.txtV2.Location = New System.Drawing.Point(352, 43)
        Me.txtV2.Name = "txtV2"
        Me.txtV2.Size = New System.Drawing.Size(64, 21)
        Me.txtV2.TabIndex = 2
        Me.txtV2.Text = "0"
        '
        'txtV5
        '
        Me.txtV5.Location = New System.Drawing.Point(352, 95)
        Me.txtV5.Name = "txtV5"
        Me.txtV5.Size = New System.Drawing.Size(64, 21)
        Me.txtV5.TabIndex = 5
        Me.txtV5.Text = "0"
        '
        'txtV4
        '
        Me.txtV4.Location = New System.Drawing.Point(352, 78)
        Me.txtV4.Name = "txtV4"
        Me.txtV4.Size = New System.Drawing.Size(64, 21)
        Me.txtV4.TabIndex = 4
        Me.txtV4.Text = "0"
        '
        'txtV7
        '
        Me.txtV7.Location = New System.Drawing.Point(352, 129)
        Me.txtV7.Name = "txtV7"
        Me.txtV7.Size = New System.Drawing.Size(64, 21)
        Me.txtV7.TabIndex = 7
        Me.txtV7.Text = "0"
        '
        'txtV6
        '
        Me.txtV6.Location = New System.Drawing.Point(352, 112)
        Me.txtV6.Name = "txtV6"
        Me.txtV6.Size = New System.Drawing.Size(64, 21)
        Me.txtV6.TabIndex = 6
        Me.txtV6.Text = "0"
        '
        'txtVF
        '
        Me.txtVF.Location = New System.Drawing.Point(456, 129)
        Me.txtVF.Name = "txtVF"
        Me.txtVF.Size = New System.Drawing.Size(64, 21)
        Me.txtVF.TabIndex = 15
        Me.txtVF.Text = "0"
        '
        'txtVE
        '
        Me.txtVE.Location = New System.Drawing.Point(456, 112)
        Me.txtVE.Name = "txtVE"
        Me.txtVE.Size = New System.Drawing.Size(64, 21)
        Me.txtVE.TabIndex = 14
        Me.txtVE.Text = "0"
        '
        'txtVD
        '
        Me.txtVD.Location = New System.Drawing.Point(456, 95)
        Me.txtVD.Name = "txtVD"
        Me.txtVD.Size = New System.Drawing.Size(64, 21)
        Me.txtVD.TabIndex = 13
        Me.txtVD.Text = "0"
        '
        'txtVC
        '
        Me.txtVC.Location = New System.Drawing.Point(456, 78)
        Me.txtVC.Name = "txtVC"
        Me.txtVC.Size = New System.Drawing.Size(64, 21)
        Me.txtVC.TabIndex = 12
        Me.txtVC.Text = "0"
        '
        'txtVB
        '
        Me.txtVB.Location = New System.Drawing.Point(456, 60)
        Me.txtVB.Name = "txtVB"
        Me.txtVB.Size = New System.Drawing.Size(64, 21)
        Me.txtVB.TabIndex = 11
        Me.txtVB.Text = "0"
        '
        'txtVA
        '
        Me.txtVA.Location = New System.Drawing.Point(456, 43)
        Me.txtVA.Name = "txtVA"
        Me.txtVA.Size = New System.Drawing.Size(64, 21)
        Me.txtVA.TabIndex = 10
        Me.txtVA.Text = "0"
        '
        'txtV9
        '
        Me.txtV9.Location = New System.Drawing.Point(456, 26)
        Me.txtV9.Name = "txtV9"
        Me.txtV9.Size = New System.Drawing.Size(64, 21)
        Me.txtV9.TabIndex = 9
        Me.txtV9.Text = "0"
        '
        'txtV8
        '
        Me.txtV8.Location = New System.Drawing.Point(456, 9)
        Me.txtV8.Name = "txtV8"
        Me.txtV8.Size = New System.Drawing.Size(64, 21)
        Me.txtV8.TabIndex = 8
        Me.txtV8.Text = "0"
        '
        'txtI
        '
        Me.txtI.Location = New System.Drawing.Point(400, 164)
        Me.txtI.Name = "txtI"
        Me.txtI.Size = New System.Drawing.Size(80, 21)
        Me.txtI.TabIndex = 16
        Me.txtI.Text = "0"
        '
        'ProgramTimer
        '
        Me.ProgramTimer.Enabled = True
        Me.ProgramTimer.Interval = 15
        '
        'txtCurrentKey
        '
        Me.txtCurrentKey.Location = New System.Drawing.Point(400, 190)
        Me.txtCurrentKey.Name = "txtCurrentKey"
        Me.txtCurrentKey.Size = New System.Drawing.Size(80, 21)
        Me.txtCurrentKey.TabIndex = 17
        Me.txtCurrentKey.Text = "0"
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(8, 9)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(256, 128)
        Me.PictureBox1.TabIndex = 18
        Me.PictureBox1.TabStop = False
        '
        'txtDelay
        '
        Me.txtDelay.Location = New System.Drawing.Point(400, 233)
        Me.txtDelay.Name = "txtDelay"
        Me.txtDelay.Size = New System.Drawing.Size(80, 21)
        Me.txtDelay.TabIndex = 19
        Me.txtDelay.Text = "0"
        '
        'lblPC
        '
        Me.lblPC.Location = New System.Drawing.Point(336, 267)
        Me.lblPC.Name = "lblPC"
        Me.lblPC.Size = New System.Drawing.Size(184, 26)
        Me.lblPC.TabIndex = 20
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(544, 281)
        Me.Controls.Add(Me.lblPC)
        Me.Controls.Add(Me.txtDelay)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.txtCurrentKey)
        Me.Controls.Add(Me.txtI)
        Me.Controls.Add(Me.txtVF)
        Me.Controls.Add(Me.txtVE)
        Me.Controls.Add(Me.txtVD)
        Me.Controls.Add(Me.txtVC)
        Me.Controls.Add(Me.txtVB)
        Me.Controls.Add(Me.txtVA)
        Me.Controls.Add(Me.txtV9)
        Me.Controls.Add(Me.txtV8)
        Me.Controls.Add(Me.txtV7)
        Me.Controls.Add(Me.txtV6)
        Me.Controls.Add(Me.txtV5)
        Me.Controls.Add(Me.txtV4)
        Me.Controls.Add(Me.txtV3)
        Me.Controls.Add(Me.txtV2)
        Me.Controls.Add(Me.txtV1)
        Me.Controls.Add(Me.txtV0)
        Me.KeyPreview = True
        Me.Menu = Me.MainMenu1
        Me.Name = "Form1"
        Me.Text = "Challenge8"
        Me.ResumeLayout(False)

    End Sub

End Class
