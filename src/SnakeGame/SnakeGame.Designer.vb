Namespace SnakeGame
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SnakeGame
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                ' Mono's NotifyIcon does not join components; left to its finalizer after the
                ' message loop is gone, it throws or hangs the process at exit.
                nyiSnake.Dispose()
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SnakeGame))
        Me.cmdStart = New System.Windows.Forms.Button()
        Me.cmdBeenden = New System.Windows.Forms.Button()
        Me.lblPaused = New System.Windows.Forms.Label()
        Me.tmrSnakebewegt = New System.Windows.Forms.Timer(Me.components)
        Me.cmdHighscore = New System.Windows.Forms.Button()
        Me.lblGebissen = New System.Windows.Forms.Label()
        Me.cmdNein = New System.Windows.Forms.Button()
        Me.cmdJa = New System.Windows.Forms.Button()
        Me.lblEnde = New System.Windows.Forms.Label()
        Me.lblNamen = New System.Windows.Forms.Label()
        Me.txtNamen = New System.Windows.Forms.TextBox()
        Me.lblWand = New System.Windows.Forms.Label()
        Me.picCandy = New System.Windows.Forms.PictureBox()
        Me.picBugSnake = New System.Windows.Forms.PictureBox()
        Me.picSnake = New System.Windows.Forms.PictureBox()
        Me.picBug = New System.Windows.Forms.PictureBox()
        Me.picApple = New System.Windows.Forms.PictureBox()
        Me.picStartBild = New System.Windows.Forms.PictureBox()
        Me.tmrCandy = New System.Windows.Forms.Timer(Me.components)
        Me.nyiSnake = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.cmsSnake = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.HighscoreToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.StartenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BeendenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.picCandy, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBugSnake, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSnake, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBug, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picApple, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picStartBild, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsSnake.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdStart
        '
        Me.cmdStart.BackColor = System.Drawing.Color.Silver
        Me.cmdStart.Enabled = False
        Me.cmdStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdStart.Location = New System.Drawing.Point(12, 303)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.Size = New System.Drawing.Size(104, 35)
        Me.cmdStart.TabIndex = 1
        Me.cmdStart.Text = "Start"
        Me.cmdStart.UseVisualStyleBackColor = False
        '
        'cmdBeenden
        '
        Me.cmdBeenden.BackColor = System.Drawing.Color.Silver
        Me.cmdBeenden.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBeenden.Location = New System.Drawing.Point(259, 303)
        Me.cmdBeenden.Name = "cmdBeenden"
        Me.cmdBeenden.Size = New System.Drawing.Size(104, 35)
        Me.cmdBeenden.TabIndex = 3
        Me.cmdBeenden.Text = "Beenden"
        Me.cmdBeenden.UseVisualStyleBackColor = False
        '
        'lblPaused
        '
        Me.lblPaused.AutoSize = True
        Me.lblPaused.BackColor = System.Drawing.Color.White
        Me.lblPaused.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPaused.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPaused.Location = New System.Drawing.Point(154, 178)
        Me.lblPaused.Name = "lblPaused"
        Me.lblPaused.Size = New System.Drawing.Size(66, 19)
        Me.lblPaused.TabIndex = 6
        Me.lblPaused.Text = "PAUSED"
        Me.lblPaused.Visible = False
        '
        'cmdHighscore
        '
        Me.cmdHighscore.BackColor = System.Drawing.Color.Silver
        Me.cmdHighscore.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHighscore.Location = New System.Drawing.Point(134, 303)
        Me.cmdHighscore.Name = "cmdHighscore"
        Me.cmdHighscore.Size = New System.Drawing.Size(104, 35)
        Me.cmdHighscore.TabIndex = 2
        Me.cmdHighscore.Text = "Highscore"
        Me.cmdHighscore.UseVisualStyleBackColor = False
        '
        'lblGebissen
        '
        Me.lblGebissen.AutoSize = True
        Me.lblGebissen.BackColor = System.Drawing.Color.Black
        Me.lblGebissen.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGebissen.ForeColor = System.Drawing.Color.White
        Me.lblGebissen.Location = New System.Drawing.Point(87, 148)
        Me.lblGebissen.Name = "lblGebissen"
        Me.lblGebissen.Size = New System.Drawing.Size(189, 17)
        Me.lblGebissen.TabIndex = 45
        Me.lblGebissen.Text = "Du hast dich selbst gebissen"
        Me.lblGebissen.Visible = False
        '
        'cmdNein
        '
        Me.cmdNein.BackColor = System.Drawing.Color.Silver
        Me.cmdNein.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNein.Location = New System.Drawing.Point(223, 206)
        Me.cmdNein.Name = "cmdNein"
        Me.cmdNein.Size = New System.Drawing.Size(75, 25)
        Me.cmdNein.TabIndex = 5
        Me.cmdNein.Text = "Nein"
        Me.cmdNein.UseVisualStyleBackColor = False
        Me.cmdNein.Visible = False
        '
        'cmdJa
        '
        Me.cmdJa.BackColor = System.Drawing.Color.Silver
        Me.cmdJa.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdJa.Location = New System.Drawing.Point(49, 206)
        Me.cmdJa.Name = "cmdJa"
        Me.cmdJa.Size = New System.Drawing.Size(75, 25)
        Me.cmdJa.TabIndex = 4
        Me.cmdJa.Text = "Ja"
        Me.cmdJa.UseVisualStyleBackColor = False
        Me.cmdJa.Visible = False
        '
        'lblEnde
        '
        Me.lblEnde.AutoSize = True
        Me.lblEnde.BackColor = System.Drawing.Color.Black
        Me.lblEnde.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEnde.ForeColor = System.Drawing.Color.White
        Me.lblEnde.Location = New System.Drawing.Point(68, 171)
        Me.lblEnde.Name = "lblEnde"
        Me.lblEnde.Size = New System.Drawing.Size(220, 20)
        Me.lblEnde.TabIndex = 44
        Me.lblEnde.Text = "Willst du noch einmal spielen?"
        Me.lblEnde.Visible = False
        '
        'lblNamen
        '
        Me.lblNamen.AutoSize = True
        Me.lblNamen.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNamen.Location = New System.Drawing.Point(9, 268)
        Me.lblNamen.Name = "lblNamen"
        Me.lblNamen.Size = New System.Drawing.Size(153, 17)
        Me.lblNamen.TabIndex = 41
        Me.lblNamen.Text = "Gib deinen Namen ein:"
        '
        'txtNamen
        '
        Me.txtNamen.Location = New System.Drawing.Point(168, 268)
        Me.txtNamen.Name = "txtNamen"
        Me.txtNamen.Size = New System.Drawing.Size(192, 20)
        Me.txtNamen.TabIndex = 0
        '
        'lblWand
        '
        Me.lblWand.AutoSize = True
        Me.lblWand.BackColor = System.Drawing.Color.Black
        Me.lblWand.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWand.ForeColor = System.Drawing.Color.White
        Me.lblWand.Location = New System.Drawing.Point(87, 148)
        Me.lblWand.Name = "lblWand"
        Me.lblWand.Size = New System.Drawing.Size(190, 17)
        Me.lblWand.TabIndex = 46
        Me.lblWand.Text = "Du bist in die Wand gekracht"
        Me.lblWand.Visible = False
        '
        'picCandy
        '
        Me.picCandy.BackColor = System.Drawing.Color.Transparent
        Me.picCandy.Enabled = False
        Me.picCandy.Image = My.Resources.Resources.Candy
        Me.picCandy.Location = New System.Drawing.Point(296, 150)
        Me.picCandy.Name = "picCandy"
        Me.picCandy.Size = New System.Drawing.Size(15, 15)
        Me.picCandy.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picCandy.TabIndex = 47
        Me.picCandy.TabStop = False
        Me.picCandy.Visible = False
        '
        'picBugSnake
        '
        Me.picBugSnake.BackColor = System.Drawing.Color.Transparent
        Me.picBugSnake.Image = My.Resources.Resources.BugSnake
        Me.picBugSnake.Location = New System.Drawing.Point(166, 241)
        Me.picBugSnake.Name = "picBugSnake"
        Me.picBugSnake.Size = New System.Drawing.Size(15, 15)
        Me.picBugSnake.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picBugSnake.TabIndex = 7
        Me.picBugSnake.TabStop = False
        Me.picBugSnake.Visible = False
        '
        'picSnake
        '
        Me.picSnake.BackColor = System.Drawing.Color.Transparent
        Me.picSnake.Image = My.Resources.Resources.snake
        Me.picSnake.Location = New System.Drawing.Point(120, 180)
        Me.picSnake.Name = "picSnake"
        Me.picSnake.Size = New System.Drawing.Size(15, 15)
        Me.picSnake.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picSnake.TabIndex = 5
        Me.picSnake.TabStop = False
        Me.picSnake.Visible = False
        '
        'picBug
        '
        Me.picBug.BackColor = System.Drawing.Color.Transparent
        Me.picBug.Image = My.Resources.Resources.bug
        Me.picBug.Location = New System.Drawing.Point(134, 224)
        Me.picBug.Name = "picBug"
        Me.picBug.Size = New System.Drawing.Size(15, 15)
        Me.picBug.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picBug.TabIndex = 4
        Me.picBug.TabStop = False
        Me.picBug.Visible = False
        '
        'picApple
        '
        Me.picApple.BackColor = System.Drawing.Color.Transparent
        Me.picApple.Image = My.Resources.Resources.apple
        Me.picApple.Location = New System.Drawing.Point(52, 241)
        Me.picApple.Name = "picApple"
        Me.picApple.Size = New System.Drawing.Size(15, 15)
        Me.picApple.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picApple.TabIndex = 3
        Me.picApple.TabStop = False
        Me.picApple.Visible = False
        '
        'picStartBild
        '
        Me.picStartBild.Image = My.Resources.Resources.StartBild
        Me.picStartBild.Location = New System.Drawing.Point(52, 46)
        Me.picStartBild.Name = "picStartBild"
        Me.picStartBild.Size = New System.Drawing.Size(283, 156)
        Me.picStartBild.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picStartBild.TabIndex = 2
        Me.picStartBild.TabStop = False
        '
        'tmrCandy
        '
        Me.tmrCandy.Interval = 1000
        '
        'nyiSnake
        '
        Me.nyiSnake.ContextMenuStrip = Me.cmsSnake
        Me.nyiSnake.Icon = CType(resources.GetObject("nyiSnake.Icon"), System.Drawing.Icon)
        Me.nyiSnake.Text = "Snake Game"
        Me.nyiSnake.Visible = True
        '
        'cmsSnake
        '
        Me.cmsSnake.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HighscoreToolStripMenuItem, Me.ToolStripMenuItem1, Me.StartenToolStripMenuItem, Me.BeendenToolStripMenuItem})
        Me.cmsSnake.Name = "cmsSnake"
        Me.cmsSnake.Size = New System.Drawing.Size(129, 76)
        '
        'HighscoreToolStripMenuItem
        '
        Me.HighscoreToolStripMenuItem.Name = "HighscoreToolStripMenuItem"
        Me.HighscoreToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.HighscoreToolStripMenuItem.Text = "Highscore"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(125, 6)
        '
        'StartenToolStripMenuItem
        '
        Me.StartenToolStripMenuItem.Name = "StartenToolStripMenuItem"
        Me.StartenToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.StartenToolStripMenuItem.Text = "Starten"
        '
        'BeendenToolStripMenuItem
        '
        Me.BeendenToolStripMenuItem.Name = "BeendenToolStripMenuItem"
        Me.BeendenToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.BeendenToolStripMenuItem.Text = "Beenden"
        '
        'SnakeGame
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(375, 375)
        Me.Controls.Add(Me.picCandy)
        Me.Controls.Add(Me.lblWand)
        Me.Controls.Add(Me.lblGebissen)
        Me.Controls.Add(Me.cmdNein)
        Me.Controls.Add(Me.cmdJa)
        Me.Controls.Add(Me.lblEnde)
        Me.Controls.Add(Me.lblNamen)
        Me.Controls.Add(Me.txtNamen)
        Me.Controls.Add(Me.cmdHighscore)
        Me.Controls.Add(Me.picBugSnake)
        Me.Controls.Add(Me.lblPaused)
        Me.Controls.Add(Me.picSnake)
        Me.Controls.Add(Me.picBug)
        Me.Controls.Add(Me.picApple)
        Me.Controls.Add(Me.picStartBild)
        Me.Controls.Add(Me.cmdBeenden)
        Me.Controls.Add(Me.cmdStart)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SnakeGame"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Snake"
        CType(Me.picCandy, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBugSnake, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSnake, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBug, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picApple, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picStartBild, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsSnake.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdStart As System.Windows.Forms.Button
    Friend WithEvents cmdBeenden As System.Windows.Forms.Button
    Friend WithEvents picStartBild As System.Windows.Forms.PictureBox
    Friend WithEvents picApple As System.Windows.Forms.PictureBox
    Friend WithEvents picBug As System.Windows.Forms.PictureBox
    Friend WithEvents picSnake As System.Windows.Forms.PictureBox
    Friend WithEvents lblPaused As System.Windows.Forms.Label
    Friend WithEvents tmrSnakebewegt As System.Windows.Forms.Timer
    Friend WithEvents picBugSnake As System.Windows.Forms.PictureBox
    Friend WithEvents cmdHighscore As System.Windows.Forms.Button
    Friend WithEvents lblGebissen As System.Windows.Forms.Label
    Friend WithEvents cmdNein As System.Windows.Forms.Button
    Friend WithEvents cmdJa As System.Windows.Forms.Button
    Friend WithEvents lblEnde As System.Windows.Forms.Label
    Friend WithEvents lblNamen As System.Windows.Forms.Label
    Friend WithEvents txtNamen As System.Windows.Forms.TextBox
    Friend WithEvents lblWand As System.Windows.Forms.Label
    Friend WithEvents picCandy As System.Windows.Forms.PictureBox
    Friend WithEvents tmrCandy As System.Windows.Forms.Timer
    Friend WithEvents nyiSnake As System.Windows.Forms.NotifyIcon
    Friend WithEvents cmsSnake As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents HighscoreToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StartenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BeendenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
End Namespace
