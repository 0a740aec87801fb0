' A single form runs a grid-based snake game that starts on a name entry screen. Once a valid name
' enables the start, a movement timer drives play. On each tick the body segments shift forward
' and the head moves one 15-pixel cell in the active direction. The apple, bug, candy and
' collision checks then run in that order on the new head cell. After the move, the highscore is
' compared and written to score.txt. The arrow keys set direction flags that the movement step
' reads, and several methods reuse the field x as their loop counter.
Namespace SnakeGame
Public Class SnakeGame
    ''' <summary>
    ''' The score goes up by 1 for an apple, down by 1 for a bug and up by 10 for a candy; Candy()
    ''' compares it with the bonus values.
    ''' </summary>
    Dim Punktzahl As Integer = 0
    ''' <summary>
    ''' Exactly one of the four direction flags is True at a time, because KeyDown clears the other
    ''' three, and play starts moving right.
    ''' </summary>
    Dim Snakeoben As Boolean = False
    Dim Snakeunten As Boolean = False
    Dim Snakelinks As Boolean = False
    Dim Snakerechts As Boolean = True
    Dim paused As Boolean = False
    Dim Apfelx As Integer
    Dim Apfely As Integer
    Dim Bugx As Integer
    Dim Bugy As Integer
    Dim Candyx As Integer
    Dim Candyy As Integer
    ''' <summary>
    ''' Number of segments in snakebody, which is filled from index 1 so index 0 stays unused; it
    ''' starts at 3 and grows by one for each apple or bug eaten.
    ''' </summary>
    Dim extrabody As Integer = 3
    ''' <summary>
    ''' Shared loop counter used by the movement shift, the placement loops and the collision loop;
    ''' none of these runs while another is mid-loop.
    ''' </summary>
    Dim x As Integer
    Dim filenumber As Integer
    Dim snakebody(200) As PictureBox
    Dim highscore As Integer = 0
    Dim Spieler As String = ""
    Dim besterSpieler As String = ""
    ''' <summary>
    ''' Counts tmrCandy ticks while the candy is out, and is reset to 0 whenever the score is not a
    ''' candy value.
    ''' </summary>
    Dim ZeitCandy As Integer = 0
    Dim countdown As Integer = 10

    ''' <summary>
    ''' No menu button has focus while the name box does, so all three return to Silver.
    ''' </summary>
    Private Sub txtNamen_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNamen.GotFocus
        cmdStart.BackColor = Color.Silver
        cmdBeenden.BackColor = Color.Silver
        cmdHighscore.BackColor = Color.Silver
    End Sub
    ''' <summary>
    ''' A purely numeric name such as "12" is cleared at once, which raises TextChanged again with
    ''' empty text and leaves start disabled. A mixed name such as "Max1" is accepted.
    ''' </summary>
    Private Sub txtNamen_TextChanged(sender As Object, e As EventArgs) Handles txtNamen.TextChanged
        Spieler = txtNamen.Text
        If IsNumeric(Spieler) = True Then
            txtNamen.Clear()
            lblNamen.ForeColor = Color.Red
            cmdStart.Enabled = False
        Else
            cmdStart.Enabled = True
            If txtNamen.Text = "" Then
                lblNamen.ForeColor = Color.Red
                cmdStart.Enabled = False
            Else
                cmdStart.Enabled = True
            End If
        End If
    End Sub

    Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click
        'Buttons unsichtbar
        cmdStart.Visible = False
        cmdBeenden.Visible = False
        cmdHighscore.Visible = False
        picStartBild.Visible = False
        txtNamen.Visible = False
        lblNamen.Visible = False

        'Picktures sichtbar
        picApple.Visible = True
        picBug.Visible = True
        picSnake.Visible = True
        tmrSnakebewegt.Enabled = True

        'BackColor
        Me.BackColor = Color.Black
        ' The form takes focus so that arrow keys, Space and Shift reach SnakeGame_KeyDown instead
        ' of a menu control.
        Me.Focus()

        'Schlangenkoerper erzeugen
        For x = 1 To extrabody
            snakebody(x) = New PictureBox
            snakebody(x).Image = My.Resources.snake
            snakebody(x).Width = 15
            snakebody(x).Height = 15
            snakebody(x).Left = 120 - 15 * x
            snakebody(x).Top = 180
            snakebody(x).SizeMode = PictureBoxSizeMode.StretchImage
            snakebody(x).BackColor = Color.Transparent
            Me.Controls.Add(snakebody(x))
        Next
        ' Placement runs after the body exists, because each placement method compares its item
        ' against every segment.
        NeuerApfel()
        NeuerKaefer()
        NeuerCandy()
        AppleBug()

        'Highscore gelesen
        filenumber = FreeFile()
        FileOpen(filenumber, "score.txt", OpenMode.Input)
        highscore = LineInput(filenumber)
        besterSpieler = LineInput(filenumber)
        FileClose(filenumber)
    End Sub

    'Der Apfel wird jedesmal wenn er gegessen wurde neu platziert
    Private Sub NeuerApfel()
        Randomize()
        ' Rnd() * 24 rounded by CInt gives a cell 0 to 24. Times 15 that is a pixel 0 to 360, on
        ' the same 15-pixel grid the head moves on. A 15-pixel item at 360 ends at 375, the client
        ' width and height.
        Apfely = CInt(Rnd() * 24)
        Apfelx = CInt(Rnd() * 24)
        picApple.Location = New Point(Apfelx * 15, Apfely * 15)
        ' If the random cell matches a segment, the method calls itself for a fresh cell, and the
        ' loop then goes on over the remaining segments.
        For x = 1 To extrabody
            If picApple.Location = snakebody(x).Location Then
                NeuerApfel()
            End If
        Next
    End Sub
    'Der Kaefer wird jedesmal wenn er gegessen wurde neu platziert
    Private Sub NeuerKaefer()
        Randomize()
        Bugy = CInt(Rnd() * 24)
        Bugx = CInt(Rnd() * 24)
        picBug.Location = New Point(Bugx * 15, Bugy * 15)
        For x = 1 To extrabody
            If picBug.Location = snakebody(x).Location Then
                NeuerKaefer()
            End If
        Next
    End Sub
    'Der Candy wird jedesmal wenn er gegessen wurde neu platziert
    Private Sub NeuerCandy()
        Randomize()
        Candyy = CInt(Rnd() * 24)
        Candyx = CInt(Rnd() * 24)
        picCandy.Location = New Point(Candyx * 15, Candyy * 15)
        For x = 1 To extrabody
            If picCandy.Location = snakebody(x).Location Then
                NeuerCandy()
            End If
        Next
    End Sub

    'Platziert den Kaefer neu, wenn er auf dem Apfel liegt
    Private Sub AppleBug()
        ' When the bug has landed on the apple's cell, it gets one new random cell.
        If picBug.Location = picApple.Location Then
            Randomize()
            Bugy = CInt(Rnd() * 24)
            Bugx = CInt(Rnd() * 24)
            picBug.Location = New Point(Bugx * 15, Bugy * 15)
        End If
    End Sub

    'Ein Klick auf cmdBeenden schliesst das Spiel
    Private Sub cmdBeenden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBeenden.Click
        Me.Close()
    End Sub

    'Bewegt die Snake bei jedem Tick
    Private Sub Snakebewegt()
        ' The shift walks from the tail toward the head, and each pass copies segment x-1 into x.
        ' With segments 1, 2, 3 at A, B, C, the first pass gives A, B, B and the second gives A,
        ' A, B. There segment 2 equals segment 1, so the loop stops.
        x = extrabody
        Do Until snakebody(2).Location = snakebody(1).Location
            snakebody(x).Location = snakebody(x - 1).Location
            x -= 1
        Loop
        ' This must run after the shift and before the head moves, so that the first segment
        ' takes the head's old cell.
        snakebody(1).Location = picSnake.Location
        ' Only one flag is True, so the head moves exactly one cell per tick.
        If Snakeoben = True Then
            picSnake.Top += -15
        End If
        If Snakeunten = True Then
            picSnake.Top += 15
        End If
        If Snakerechts = True Then
            picSnake.Left += 15
        End If
        If Snakelinks = True Then
            picSnake.Left += -15
        End If
        ' The checks look at the head's new cell, and the collision check comes after eating so
        ' that a grown tail is already included.
        KontrollierApfel()
        KontrollierKaefer()
        KontrollierCandy()
        KontrollierZusammenstoss()
        ' This runs every tick, so the candy stays active only while the score is exactly 20, 60
        ' or 100, and for ten seconds at most. For example, an apple at 19 gives 20 and shows the
        ' candy. Eating the candy at 20 gives 30, which hides it again.
        Candy()
        ' Segments added on eating start hidden on the tail's cell and are shown here.
        snakebody(extrabody).Visible = True
    End Sub
    ''' <summary>
    ''' NeuerApfel runs before the new segment is added, so the new apple only avoids the segments
    ''' that already exist.
    ''' </summary>
    Private Sub KontrollierApfel()
        If picSnake.Location = picApple.Location Then
            NeuerApfel()
            Punktzahl += 1
            'Schlangegroesser
            extrabody += 1
            ' The new segment starts hidden on the current tail's cell. On the next shift the old
            ' tail moves forward while this one stays behind, so the snake is one cell longer.
            snakebody(extrabody) = New PictureBox
            snakebody(extrabody).Image = My.Resources.snake
            snakebody(extrabody).Location = snakebody(extrabody - 1).Location
            snakebody(extrabody).Width = 15
            snakebody(extrabody).Height = 15
            snakebody(extrabody).SizeMode = PictureBoxSizeMode.StretchImage
            snakebody(extrabody).BackColor = Color.Transparent
            snakebody(extrabody).Visible = False
            Me.Controls.Add(snakebody(extrabody))
        End If
    End Sub
    ''' <summary>
    ''' A bug lowers the score but still lengthens the snake, and its added segment uses the
    ''' BugSnake image.
    ''' </summary>
    Private Sub KontrollierKaefer()
        If picSnake.Location = picBug.Location Then
            NeuerKaefer()
            Punktzahl -= 1
            extrabody += 1
            snakebody(extrabody) = New PictureBox
            snakebody(extrabody).Image = My.Resources.BugSnake
            snakebody(extrabody).Location = snakebody(extrabody - 1).Location
            snakebody(extrabody).Width = 15
            snakebody(extrabody).Height = 15
            snakebody(extrabody).SizeMode = PictureBoxSizeMode.StretchImage
            snakebody(extrabody).BackColor = Color.Transparent
            snakebody(extrabody).Visible = False
            Me.Controls.Add(snakebody(extrabody))
        End If
    End Sub
    Private Sub KontrollierCandy()
        ' A hidden candy keeps its location, so the Enabled test stops it from scoring while it is
        ' not shown.
        If picSnake.Location = picCandy.Location And picCandy.Enabled = True Then
            NeuerCandy()
            Punktzahl += 10
        End If
    End Sub

    'Beim Punktestand 20, 60 und 100 wird der Candy Spawn getimert 
    Private Sub Candy()
        ' Inside a candy score, the candy is shown and its timer runs only until ZeitCandy reaches
        ' 10.
        If Punktzahl = 20 Or Punktzahl = 60 Or Punktzahl = 100 Then
            ' Once tmrCandy has counted ten seconds, the candy stays away until the score changes.
            If ZeitCandy < 10 Then
                tmrCandy.Enabled = True
                picCandy.Visible = True
                picCandy.Enabled = True
            End If
        Else
            ' Resetting the count here gives the next candy score its own full ten ticks.
            ZeitCandy = 0
            tmrCandy.Enabled = False
            picCandy.Visible = False
            picCandy.Enabled = False
        End If
    End Sub

    'Me.clientrectangle greift die Abmessungen der Form ab und lässt zB die oberkante werten.
    'Snake gecrasht
    Private Sub KontrollierZusammenstoss()
        ' Segment 1 always holds the head's previous cell, so a match means the head moved into
        ' its body. Reversing direction ends the game at once: the head steps back to the cell
        ' that the shift has just given to segment 2.
        For x = 1 To extrabody
            If snakebody(x).Location = picSnake.Location Then
                tmrSnakebewegt.Enabled = False
                lblEnde.Visible = True
                cmdJa.Visible = True
                cmdNein.Visible = True
                lblGebissen.Visible = True
            End If
        Next
        ' The head's rectangle must stay inside the client area of 375 by 375. Left and Top 360
        ' are the last valid column and row, and 375 ends the game.
        If picSnake.Left < Me.ClientRectangle.Left Or picSnake.Top < Me.ClientRectangle.Top Or picSnake.Top + picSnake.Height > Me.ClientRectangle.Top + Me.ClientRectangle.Height Or picSnake.Left + picSnake.Width > Me.ClientRectangle.Left + Me.ClientRectangle.Width Then
            tmrSnakebewegt.Enabled = False
            lblEnde.Visible = True
            cmdJa.Visible = True
            cmdNein.Visible = True
            lblWand.Visible = True
        End If
    End Sub

    'Steuerung
    Private Sub SnakeGame_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' The flags are read only at the next tick, so if several arrows are pressed between
        ' ticks, only the last one counts.
        If e.KeyValue = 39 Then 'Right Arrow
            Snakeoben = False
            Snakeunten = False
            Snakelinks = False
            Snakerechts = True
        End If
        If e.KeyValue = 37 Then ' Left Arrow
            Snakeoben = False
            Snakeunten = False
            Snakelinks = True
            Snakerechts = False
        End If
        If e.KeyValue = 38 Then ' Up Arrow
            Snakeoben = True
            Snakeunten = False
            Snakelinks = False
            Snakerechts = False
        End If
        If e.KeyValue = 40 Then 'Down Arrow
            Snakeoben = False
            Snakeunten = True
            Snakelinks = False
            Snakerechts = False
        End If
        'PAUSE
        If e.KeyValue = 32 And Not paused And tmrSnakebewegt.Enabled Then 'Space
            paused = True
            lblPaused.Visible = True
            tmrSnakebewegt.Enabled = False
            Me.Text = "Punkte: " & Punktzahl & " Shift = Weiter"
        End If
        'CONTINUE
        If e.KeyCode = Keys.ShiftKey And paused Then 'Shift
            paused = False
            lblPaused.Visible = False
            tmrSnakebewegt.Enabled = True
            Me.Text = "Punkte: " & Punktzahl & " Space = Pause"
        End If
    End Sub


    ' Sorgt dafür dass die Schlange tickt
    Private Sub tmrSnakebewegt_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrSnakebewegt.Tick
        ' The move comes first so the highscore compares the score that includes this tick's
        ' eating.
        Snakebewegt()
        MaxPunktzahl()
        Me.Text = "Punkte: " & Punktzahl & " Space = Pause"
    End Sub

    ''' <summary>
    ''' The file is rewritten on every tick that raises the record. For example, with a highscore of
    ''' 5, reaching 6 writes 6 and the current name as two lines.
    ''' </summary>
    Private Sub MaxPunktzahl()
        If highscore < Punktzahl Then
            highscore = Punktzahl
            besterSpieler = Spieler
            filenumber = FreeFile()
            Debug.Print(filenumber)
            FileOpen(filenumber, "score.txt", OpenMode.Output)
            PrintLine(filenumber, highscore)
            PrintLine(filenumber, besterSpieler)
            FileClose(filenumber)
        End If
    End Sub
    ''' <summary>
    ''' The stored score and name are read fresh from score.txt each time, so the message shows what
    ''' the last game wrote.
    ''' </summary>
    Private Sub cmdHighscore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHighscore.Click
        filenumber = FreeFile()
        FileOpen(filenumber, "score.txt", OpenMode.Input)
        highscore = LineInput(filenumber)
        besterSpieler = LineInput(filenumber)
        MsgBox("Der Highscore liegt bei " & highscore & " Punkten. Der beste Spieler ist " & besterSpieler, MsgBoxStyle.OkOnly, "Highscore")
        FileClose(filenumber)
    End Sub
    'Leerzeichen, Sonderzeichen & Zahlen abhaken
    Private Sub txtNamen_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNamen.KeyPress
        ' Keys on the allowed list pass to the text box with Handled False, and every other
        ' character is swallowed. Enter (13) falls into the Else branch, so it never reaches the
        ' box but still triggers the start below.
        Dim index As Integer
        index = Asc(e.KeyChar.ToString().ToLower())
        'eingegebenes Zahlen/Zeichen des precedenten Keys
        If index = 8 Then 'Rücktaste/Backspace
            e.Handled = False
        ElseIf index = 1 Then 'STRG+A
            e.Handled = False
        ElseIf index = 3 Then 'STRG+C
            e.Handled = False
        ElseIf index = 22 Then 'STRG+V
            e.Handled = False
        ElseIf index = 196 Then 'Ä
            e.Handled = False
        ElseIf index = 214 Then 'Ö
            e.Handled = False
        ElseIf index = 220 Then 'Ü
            e.Handled = False
        ElseIf index = 228 Then 'ä
            e.Handled = False
        ElseIf index = 246 Then 'ö
            e.Handled = False
        ElseIf index = 252 Then 'ü
            e.Handled = False
        ElseIf index >= 48 And index <= 57 Then 'Zahlentaste
            e.Handled = False
        ElseIf index >= 65 And index <= 90 Then 'Großbuchstaben
            e.Handled = False
        ElseIf index >= 97 And index <= 122 Then 'Kleinbuchstaben
            e.Handled = False
        Else
            e.Handled = True
        End If
        'Enterkeycontrol
        If cmdStart.Enabled = True And index = 13 Then
            Call cmdStart_Click(sender, e)
        End If
    End Sub
    'Das Ja flag
    Private Sub cmdJa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdJa.Click
        ' Restarting relaunches the whole application, so the score, body segments and direction
        ' flags all begin fresh.
        Application.Restart()
    End Sub
    'Das Nein flag
    Private Sub cmdNein_Click(sender As Object, e As EventArgs) Handles cmdNein.Click
        Me.Close()
    End Sub

    'Candytimer
    Private Sub tmrCandy_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrCandy.Tick
        ' At 10 ticks the candy is hidden and the timer stopped. Candy() then leaves it off until
        ' the score changes, because ZeitCandy is no longer below 10.
        ZeitCandy += 1
        ' A tick during a pause stops the candy timer. After Shift resumes movement, the next call
        ' to Candy() turns the timer back on while the score is still a candy value.
        If paused = True Then
            tmrCandy.Enabled = False
        Else
            tmrCandy.Enabled = True
        End If
        If ZeitCandy = 10 Then
            picCandy.Visible = False
            picCandy.Enabled = False
            tmrCandy.Enabled = False
        Else

        End If

    End Sub
    Private Sub StartenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartenToolStripMenuItem.Click
        ' Spieler is kept up to date by txtNamen_TextChanged and is emptied when a numeric name is
        ' cleared, so the menu start follows the same name rule.
        If Spieler <> "" Then
            Call cmdStart_Click(sender, e)
        Else
            lblNamen.ForeColor = Color.Red
        End If
    End Sub
    Private Sub HighscoreToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HighscoreToolStripMenuItem.Click
        Call cmdHighscore_Click(sender, e)
    End Sub
    Private Sub BeendenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BeendenToolStripMenuItem.Click
        Me.Close()
    End Sub
    'Enterkey Control
    Private Sub SnakeGame_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim index As Integer
        index = Asc(e.KeyChar.ToString().ToLower())
        If cmdJa.Visible = True And index = 13 Then
            Call cmdJa_Click(sender, e)
        End If
    End Sub
    'GotFocusSnakeGameOver 
    Private Sub cmdJa_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdJa.GotFocus
        cmdJa.BackColor = Color.DimGray
        cmdNein.BackColor = Color.Silver
    End Sub
    Private Sub cmdNein_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNein.GotFocus
        cmdNein.BackColor = Color.DimGray
        cmdJa.BackColor = Color.Silver
    End Sub
    'GotFocus Hauptmenue
    Private Sub cmdStart_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.GotFocus
        cmdStart.BackColor = Color.DimGray
        cmdBeenden.BackColor = Color.Silver
        cmdHighscore.BackColor = Color.Silver
    End Sub
    Private Sub cmdBeenden_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBeenden.GotFocus
        cmdBeenden.BackColor = Color.DimGray
        cmdHighscore.BackColor = Color.Silver
        cmdStart.BackColor = Color.Silver
    End Sub
    Private Sub cmdHighscore_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHighscore.GotFocus
        cmdHighscore.BackColor = Color.DimGray
        cmdStart.BackColor = Color.Silver
        cmdBeenden.BackColor = Color.Silver
    End Sub
End Class
End Namespace
