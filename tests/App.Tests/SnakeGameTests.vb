<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Drives the Visual Basic form through its controls and events, in a folder of its own that holds
' the shipped score.txt.
Public Class SnakeGameTests
    Implements IDisposable

    ''' <summary>
    ''' Saved so Dispose can put back the working directory that the constructor changes.
    ''' </summary>
    Private ReadOnly home As String = Environment.CurrentDirectory
    ''' <summary>
    ''' xUnit builds a new class instance for each test, so each test gets its own random folder and
    ''' its own copy of score.txt.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly game As SnakeGame.SnakeGame

    Public Sub New()
        Directory.CreateDirectory(folder)
        ' Copies the score.txt that ships beside the test assembly, so the relative path
        ' "score.txt" used by the tests resolves to this copy.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "score.txt"), Path.Combine(folder, "score.txt"))
        ' The current directory is process-wide, which is why the assembly attribute turns off
        ' parallel test runs; the form is created after this line so that relative file access
        ' lands in folder.
        Environment.CurrentDirectory = folder
        game = New SnakeGame.SnakeGame()
        ' Showing the form makes its controls visible, and PerformClick only clicks a button that
        ' can be selected.
        game.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        game.Dispose()
        ' The directory is restored before the delete because the process's current directory
        ' cannot be removed.
        Environment.CurrentDirectory = home
        Directory.Delete(folder, True)
    End Sub

    Private Shared Sub Raise(target As Object, method As String, e As EventArgs)
        ' Invokes the protected On-method by name, which raises the event to the form's handlers
        ' just as real input or a timer interval would.
        target.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, {e})
    End Sub

    Private Sub Tick()
        Raise(game.tmrSnakebewegt, "OnTick", EventArgs.Empty)
    End Sub

    Private Sub Press(key As Keys)
        Raise(game, "OnKeyDown", New KeyEventArgs(key))
    End Sub

    ' Returns True when the key is refused.
    Private Shared Function Typed(target As Control, c As Char) As Boolean
        Dim e As New KeyPressEventArgs(c)
        Raise(target, "OnKeyPress", e)
        ' The form's KeyPress handler sets Handled to refuse a character.
        Return e.Handled
    End Function

    ' Starts a game with apple and bug parked in the corner, off the snake's path.
    Private Sub Start(name As String)
        game.txtNamen.Text = name
        game.cmdStart.PerformClick()
        ' Point.Empty is the top left cell, away from the head at (120, 180), which starts out
        ' moving right.
        game.picApple.Location = Point.Empty
        game.picBug.Location = Point.Empty
    End Sub

    ' Puts the item on the cell that the head enters on the next tick.
    Private Sub Ahead(item As PictureBox, dx As Integer, dy As Integer)
        item.Location = New Point(game.picSnake.Left + dx, game.picSnake.Top + dy)
    End Sub

    ' The body segments' cells, from the head's neighbour to the tail.
    Private ReadOnly Property Body As Point()
        Get
            ' Skips the first six picture boxes as the form's fixed ones, leaving the segments the
            ' game adds, in the order they were added.
            Return game.Controls.OfType(Of PictureBox)().Skip(6).Select(Function(p) p.Location).ToArray()
        End Get
    End Property

    Private ReadOnly Property Segments As Integer
        Get
            Return Body.Length
        End Get
    End Property

    <Fact>
    Public Sub NameEntry_RefusesNumbersAndOtherKeys_AndEnterStarts()
        Assert.False(game.cmdStart.Enabled)
        ' A name made of digits is cleared and flagged red by the text change itself, not by any
        ' key press.
        game.txtNamen.Text = "42"
        Assert.Equal("", game.txtNamen.Text)
        Assert.Equal(Color.Red, game.lblNamen.ForeColor)
        Assert.False(game.cmdStart.Enabled)
        For Each c In "!? -."
            Assert.True(Typed(game.txtNamen, c))
        Next
        ' Letters, digits and umlauts pass, as do ChrW(8) (Backspace) and Ctrl+A, Ctrl+C and
        ' Ctrl+V (codes 1, 3 and 22), so editing and the clipboard still work.
        For Each c In "aZ7äÖü" & ChrW(8) & ChrW(1) & ChrW(3) & ChrW(22)
            Assert.False(Typed(game.txtNamen, c))
        Next
        ' Enter with an empty name does not start the game, so the button stays visible.
        Typed(game.txtNamen, ChrW(13))
        Assert.True(game.cmdStart.Visible)
        game.txtNamen.Text = "Anna"
        Assert.True(game.cmdStart.Enabled)
        ' Enter with a valid name acts like the start button: the button hides and the move timer
        ' runs.
        Typed(game.txtNamen, ChrW(13))
        Assert.False(game.cmdStart.Visible)
        Assert.True(game.tmrSnakebewegt.Enabled)
    End Sub

    <Fact>
    Public Sub Start_ShowsTheGameAndTheSnakeMovesEachTick()
        Start("Anna")
        Assert.False(game.txtNamen.Visible Or game.cmdHighscore.Visible Or game.picStartBild.Visible)
        Assert.True(game.picSnake.Visible And game.picApple.Visible And game.picBug.Visible)
        Assert.Equal(3, Segments)
        ' The head starts on the 15-pixel grid that apples, bugs and candy are placed on.
        Assert.Equal(New Point(120, 180), game.picSnake.Location)
        Tick()
        ' One tick moves the head one 15-pixel cell right, and each segment takes the cell ahead
        ' of it.
        Assert.Equal(New Point(135, 180), game.picSnake.Location)
        Assert.Equal({New Point(120, 180), New Point(105, 180), New Point(90, 180)}, Body)
        Assert.Equal("Punkte: 0 Space = Pause", game.Text)
    End Sub

    <Fact>
    Public Sub TrayMenu_StartsOnlyWithAName()
        ' Without a name the tray item does not start the game and only marks the label red.
        game.StartenToolStripMenuItem.PerformClick()
        Assert.False(game.tmrSnakebewegt.Enabled)
        Assert.Equal(Color.Red, game.lblNamen.ForeColor)
        game.txtNamen.Text = "Anna"
        game.StartenToolStripMenuItem.PerformClick()
        Assert.True(game.tmrSnakebewegt.Enabled)
        Assert.False(game.cmdStart.Visible)
    End Sub

    <Fact>
    Public Sub ArrowKeysSteer_SpacePauses_ShiftGoesOn()
        Start("Anna")
        Dim before = game.picSnake.Location
        Press(Keys.Down)
        Tick()
        Assert.Equal(New Point(before.X, before.Y + 15), game.picSnake.Location)
        Press(Keys.Left)
        Tick()
        ' Down and then left take the head from (120, 180) to (120, 195) and then to (105, 195).
        Assert.Equal(New Point(before.X - 15, before.Y + 15), game.picSnake.Location)
        Press(Keys.Space)
        Assert.True(game.lblPaused.Visible)
        Assert.False(game.tmrSnakebewegt.Enabled)
        Assert.Equal("Punkte: 0 Shift = Weiter", game.Text)
        ' A real Shift press delivers the ShiftKey key code together with the Shift modifier.
        Press(Keys.ShiftKey Or Keys.Shift)
        Assert.False(game.lblPaused.Visible)
        Assert.True(game.tmrSnakebewegt.Enabled)
    End Sub

    <Fact>
    Public Sub AppleAndBug_ChangeTheScoreAndGrowTheSnake()
        Start("Anna")
        ' Eating the apple gives 1 point, grows the snake from 3 to 4 segments and moves the apple
        ' off the head.
        Ahead(game.picApple, 15, 0)
        Tick()
        Assert.Equal("Punkte: 1 Space = Pause", game.Text)
        Assert.Equal(4, Segments)
        Assert.NotEqual(game.picSnake.Location, game.picApple.Location)
        game.picApple.Location = Point.Empty
        ' The bug takes the point away but still grows the snake, to 5 segments.
        Ahead(game.picBug, 15, 0)
        Tick()
        Assert.Equal("Punkte: 0 Space = Pause", game.Text)
        Assert.Equal(5, Segments)
        ' The segment grown on the top left cell does not bite the head that eats there.
        game.picBug.Location = New Point(360, 360)
        ' Placing the head at (15, 0) and turning it left sends it into (0, 0), where the apple is
        ' parked.
        game.picSnake.Location = New Point(15, 0)
        Press(Keys.Left)
        Tick()
        Assert.Equal("Punkte: 1 Space = Pause", game.Text)
        Assert.True(game.tmrSnakebewegt.Enabled)
    End Sub

    <Fact>
    Public Sub Candy_ShowsAtTwentyPointsForTenSeconds_AndGivesTen()
        Start("Anna")
        ' The first fifteen apples take the head from x = 120 to 345. Turning down for the last
        ' five keeps it off the right wall at 375.
        For i = 1 To 20
            If i = 16 Then Press(Keys.Down)
            If i < 16 Then Ahead(game.picApple, 15, 0) Else Ahead(game.picApple, 0, 15)
            ' Checked before each tick, so the candy may appear only once the score reaches 20.
            Assert.False(game.picCandy.Visible)
            Tick()
        Next
        Assert.Equal("Punkte: 20 Space = Pause", game.Text)
        Assert.True(game.picCandy.Visible)
        game.picApple.Location = Point.Empty
        ' Ten candy-timer ticks use up its showing time, and the following move tick hides the
        ' candy.
        For i = 1 To 10
            Raise(game.tmrCandy, "OnTick", EventArgs.Empty)
        Next
        Tick()
        Assert.False(game.picCandy.Visible)
        ' Back at 20 after a bug and an apple, the candy shows again.
        Ahead(game.picBug, 0, 15)
        Tick()
        game.picBug.Location = Point.Empty
        Ahead(game.picApple, 0, 15)
        Tick()
        game.picApple.Location = Point.Empty
        Assert.True(game.picCandy.Visible)
        ' The candy adds 10 points, from 20 to 30, and is hidden when eaten.
        Ahead(game.picCandy, 0, 15)
        Tick()
        Assert.Equal("Punkte: 30 Space = Pause", game.Text)
        Assert.False(game.picCandy.Visible)
    End Sub

    <Fact>
    Public Sub Wall_EndsTheGame()
        Start("Anna")
        ' The loop ends when a wall hit stops the move timer; the head, moving right from 120,
        ' stops at x = 375.
        Do While game.tmrSnakebewegt.Enabled
            Tick()
        Loop
        Assert.Equal(375, game.picSnake.Left)
        Assert.True(game.lblWand.Visible And game.lblEnde.Visible And game.cmdJa.Visible And game.cmdNein.Visible)
        Assert.False(game.lblGebissen.Visible)
        ' The last row, where items are placed too, lies inside the wall.
        Using other As New SnakeGame.SnakeGame()
            other.Show()
            other.txtNamen.Text = "Bob"
            other.cmdStart.PerformClick()
            Raise(other, "OnKeyDown", New KeyEventArgs(Keys.Down))
            Do While other.tmrSnakebewegt.Enabled
                Raise(other.tmrSnakebewegt, "OnTick", EventArgs.Empty)
            Loop
            Assert.Equal(375, other.picSnake.Top)
        End Using
    End Sub

    <Fact>
    Public Sub OwnBody_EndsTheGame_AndNeinCloses()
        Start("Anna")
        Tick()
        Press(Keys.Left)
        ' Turning straight back left puts the head onto its own neighbour segment, which counts as
        ' a bite.
        Tick()
        Assert.False(game.tmrSnakebewegt.Enabled)
        Assert.True(game.lblGebissen.Visible And game.lblEnde.Visible)
        Assert.False(game.lblWand.Visible)
        ' Nein closes the form and disposes it.
        game.cmdNein.PerformClick()
        Assert.True(game.IsDisposed)
    End Sub

    <Fact>
    Public Sub NewRecord_IsWrittenAtOnce_AndReadBackByTheNextGame()
        Start("Anna")
        Ahead(game.picApple, 15, 0)
        Tick()
        ' The record is written as soon as the point is scored: score on the first line (trimmed)
        ' and name on the second.
        Dim lines = File.ReadAllLines("score.txt")
        Assert.Equal("1", lines(0).Trim())
        Assert.Equal("Anna", lines(1))
        Using second As New SnakeGame.SnakeGame()
            second.Show()
            second.txtNamen.Text = "Bob"
            second.cmdStart.PerformClick()
            second.picApple.Location = New Point(second.picSnake.Left + 15, second.picSnake.Top)
            ' Bob's single point only ties Anna's stored 1, so the stored record keeps her name.
            Raise(second.tmrSnakebewegt, "OnTick", EventArgs.Empty)
        End Using
        Assert.Equal("Anna", File.ReadAllLines("score.txt")(1))
    End Sub

    <Fact>
    Public Sub Highscore_ShowsTheStoredScoreAndPlayer()
        ' Overwrites this test's copy so the expected text is known.
        File.WriteAllText("score.txt", "7" & vbCrLf & "Bob" & vbCrLf)
        Dim shown As String = Nothing
        ' The highscore box blocks PerformClick in its own message loop. This timer still fires
        ' there, reads the box's private string fields and closes the box so the click returns.
        Dim closer As New Timer() With {.Interval = 200}
        AddHandler closer.Tick,
            Sub()
                For Each box In Application.OpenForms.OfType(Of Form)().Where(Function(f) f.Text = "Highscore").ToList()
                    ' TryCast yields Nothing for fields that are not strings, and Join writes
                    ' those as empty text.
                    shown = String.Join("|", box.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).Select(Function(f) TryCast(f.GetValue(box), String)))
                    box.Close()
                Next
            End Sub
        closer.Start()
        game.HighscoreToolStripMenuItem.PerformClick()
        closer.Dispose()
        Assert.Contains("Der Highscore liegt bei 7 Punkten. Der beste Spieler ist Bob", shown)
    End Sub

    <Fact>
    Public Sub Beenden_Closes()
        Dim disposed = False
        ' Records the disposal of nyiSnake, so the test sees that Beenden disposes it along with
        ' the form.
        AddHandler game.nyiSnake.Disposed, Sub() disposed = True
        game.cmdBeenden.PerformClick()
        Assert.True(game.IsDisposed)
        Assert.True(disposed)
        Using other As New SnakeGame.SnakeGame()
            other.Show()
            ' The tray menu's Beenden item closes the form as well.
            other.BeendenToolStripMenuItem.PerformClick()
            Assert.True(other.IsDisposed)
        End Using
    End Sub
End Class
