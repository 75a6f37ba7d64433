<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AutoUpdate
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AutoUpdate))
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tmrSize = New System.Windows.Forms.Timer(Me.components)
        Me.btnPlay = New System.Windows.Forms.Button()
        Me.tmrCheck = New System.Windows.Forms.Timer(Me.components)
        Me.chkLaunch = New System.Windows.Forms.CheckBox()
        Me.cpbMain = New CircularProgressBar.CircularProgress.CircularProgressBar()
        Me.pBoxMain = New System.Windows.Forms.PictureBox()
        Me.Button1 = New System.Windows.Forms.Button()
        CType(Me.pBoxMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Location = New System.Drawing.Point(839, 310)
        Me.WebBrowser1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(27, 18)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(267, 49)
        Me.WebBrowser1.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(13, 220)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 4
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.Transparent
        Me.Button2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.ForeColor = System.Drawing.Color.White
        Me.Button2.Location = New System.Drawing.Point(175, 163)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(151, 25)
        Me.Button2.TabIndex = 12
        Me.Button2.Text = "Exit"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.Transparent
        Me.Button3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button3.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.ForeColor = System.Drawing.Color.White
        Me.Button3.Location = New System.Drawing.Point(313, 4)
        Me.Button3.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(26, 24)
        Me.Button3.TabIndex = 13
        Me.Button3.Text = "_"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 13)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Label3"
        '
        'tmrSize
        '
        Me.tmrSize.Interval = 1
        '
        'btnPlay
        '
        Me.btnPlay.BackColor = System.Drawing.Color.Transparent
        Me.btnPlay.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnPlay.Enabled = False
        Me.btnPlay.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnPlay.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPlay.ForeColor = System.Drawing.Color.White
        Me.btnPlay.Location = New System.Drawing.Point(16, 163)
        Me.btnPlay.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btnPlay.Name = "btnPlay"
        Me.btnPlay.Size = New System.Drawing.Size(151, 25)
        Me.btnPlay.TabIndex = 73
        Me.btnPlay.Text = "Checking Updates..."
        Me.btnPlay.UseVisualStyleBackColor = False
        '
        'tmrCheck
        '
        Me.tmrCheck.Enabled = True
        Me.tmrCheck.Interval = 250
        '
        'chkLaunch
        '
        Me.chkLaunch.AutoSize = True
        Me.chkLaunch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLaunch.ForeColor = System.Drawing.Color.White
        Me.chkLaunch.Location = New System.Drawing.Point(16, 196)
        Me.chkLaunch.Name = "chkLaunch"
        Me.chkLaunch.Size = New System.Drawing.Size(98, 17)
        Me.chkLaunch.TabIndex = 74
        Me.chkLaunch.Text = "Auto Launch"
        Me.chkLaunch.UseVisualStyleBackColor = True
        '
        'cpbMain
        '
        Me.cpbMain.BackColor = System.Drawing.Color.Black
        Me.cpbMain.Bar1.ActiveColor = System.Drawing.Color.OrangeRed
        Me.cpbMain.Bar1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cpbMain.Bar1.Enabled = True
        Me.cpbMain.Bar1.FinishColor = System.Drawing.Color.DarkOrange
        Me.cpbMain.Bar1.InactiveColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.cpbMain.Bar1.SmoothAmount = 2
        Me.cpbMain.Bar2.ActiveColor = System.Drawing.Color.OrangeRed
        Me.cpbMain.Bar2.BorderColor = System.Drawing.Color.LightGray
        Me.cpbMain.Bar2.Enabled = True
        Me.cpbMain.Bar2.FinishColor = System.Drawing.Color.DarkOrange
        Me.cpbMain.Bar2.InactiveColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.cpbMain.Bar2.SmoothAmount = 2
        Me.cpbMain.Bar3.ActiveColor = System.Drawing.Color.LightSeaGreen
        Me.cpbMain.Bar3.BorderColor = System.Drawing.Color.Black
        Me.cpbMain.Bar3.FinishColor = System.Drawing.Color.LightGreen
        Me.cpbMain.Bar3.InactiveColor = System.Drawing.Color.LightGray
        Me.cpbMain.Bar4.ActiveColor = System.Drawing.Color.LightSeaGreen
        Me.cpbMain.Bar4.BorderColor = System.Drawing.Color.Black
        Me.cpbMain.Bar4.FinishColor = System.Drawing.Color.LightGreen
        Me.cpbMain.Bar4.InactiveColor = System.Drawing.Color.LightGray
        Me.cpbMain.Bar5.ActiveColor = System.Drawing.Color.LightSeaGreen
        Me.cpbMain.Bar5.BorderColor = System.Drawing.Color.Black
        Me.cpbMain.Bar5.FinishColor = System.Drawing.Color.LightGreen
        Me.cpbMain.Bar5.InactiveColor = System.Drawing.Color.LightGray
        Me.cpbMain.BarWidth = 6
        Me.cpbMain.DisplayPercentage = False
        Me.cpbMain.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cpbMain.ForeColor = System.Drawing.Color.White
        Me.cpbMain.Image = Nothing
        Me.cpbMain.Info = "Waiting..."
        Me.cpbMain.Location = New System.Drawing.Point(95, 243)
        Me.cpbMain.MinimumSize = New System.Drawing.Size(54, 54)
        Me.cpbMain.Name = "cpbMain"
        Me.cpbMain.Seperation = 3
        Me.cpbMain.Size = New System.Drawing.Size(150, 150)
        Me.cpbMain.SmoothBars = True
        Me.cpbMain.TabIndex = 75
        Me.cpbMain.TabStop = False
        Me.cpbMain.TextShadowColor = System.Drawing.Color.White
        '
        'pBoxMain
        '
        Me.pBoxMain.BackColor = System.Drawing.Color.Transparent
        Me.pBoxMain.Image = My.Resources.Resources.EML
        Me.pBoxMain.Location = New System.Drawing.Point(96, 4)
        Me.pBoxMain.Name = "pBoxMain"
        Me.pBoxMain.Size = New System.Drawing.Size(149, 150)
        Me.pBoxMain.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pBoxMain.TabIndex = 72
        Me.pBoxMain.TabStop = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.Transparent
        Me.Button1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button1.Enabled = False
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Image = My.Resources.Resources.Cog1
        Me.Button1.Location = New System.Drawing.Point(3, 4)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(26, 24)
        Me.Button1.TabIndex = 76
        Me.Button1.UseVisualStyleBackColor = False
        '
        'AutoUpdate
        '
        Me.AcceptButton = Me.btnPlay
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.CancelButton = Me.Button3
        Me.ClientSize = New System.Drawing.Size(342, 218)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.cpbMain)
        Me.Controls.Add(Me.chkLaunch)
        Me.Controls.Add(Me.btnPlay)
        Me.Controls.Add(Me.pBoxMain)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.WebBrowser1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Name = "AutoUpdate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ember Online - Launcher"
        CType(Me.pBoxMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents WebBrowser1 As WebBrowser
    Friend WithEvents Label1 As Label
    Friend WithEvents Button2 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents pBoxMain As PictureBox
    Friend WithEvents tmrSize As Timer
    Friend WithEvents btnPlay As Button
    Friend WithEvents tmrCheck As Timer
    Friend WithEvents chkLaunch As CheckBox
    Friend WithEvents cpbMain As CircularProgressBar.CircularProgress.CircularProgressBar
    Friend WithEvents Button1 As Button
End Class
