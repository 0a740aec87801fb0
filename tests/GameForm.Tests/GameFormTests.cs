/*
 * Drives the real game form end to end. Buttons are clicked with PerformClick, and keys and mouse
 * go through PlayedForm's calls into the protected handlers. Timer ticks are raised by hand, so
 * every step happens at once and in order. Peek reads private fields and moves the food, which
 * lets a test park it where the snake will not meet it. Each test shows a new form and disposes it
 * at the end.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;
using SnakeGame;
using Xunit;
using Point = SnakeGame.Point;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace GameForm.Tests
{
    internal static class Peek
    {
        public static T Get<T>(object owner, string field)
        {
            // GetField with these flags does not see private fields declared in a base class, so
            // the search climbs from PlayedForm to GameForm. A name found in no class leaves type
            // null and ends in a NullReferenceException.
            var type = owner.GetType();
            while (type.GetField(field, BindingFlags.Instance | BindingFlags.NonPublic) == null) type = type.BaseType;
            return (T)type.GetField(field, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(owner);
        }

        public static Snake SnakeOf(GameBoard board) => Get<Snake>(board, "snake");

        public static int Length(Snake snake) => Get<List<Point>>(snake, "body").Count;

        public static Food FoodOf(GameBoard board) => Get<Food>(board, "food");

        public static void PutFood(GameBoard board, int x, int y) =>
            typeof(Food).GetProperty("Position").SetValue(FoodOf(board), new Point(x, y));
    }

    /// <summary>The program's form, with its key and mouse entry points reachable.</summary>
    internal class PlayedForm : SnakeGame.GameForm
    {
        /// <summary>
        /// Arrow keys go through ProcessCmdKey with an empty message and letters through OnKeyDown,
        /// the two paths the steering test expects to work.
        /// </summary>
        public void Arrow(Keys key)
        {
            var message = new Message();
            ProcessCmdKey(ref message, key);
        }

        public void Key(Keys key) => OnKeyDown(new KeyEventArgs(key));

        /// <summary>
        /// The event's coordinates stay 0: the drag test sets Cursor.Position instead and expects
        /// the window to follow the screen cursor.
        /// </summary>
        public void Down(MouseButtons button) => OnMouseDown(new MouseEventArgs(button, 1, 0, 0, 0));

        public void Move() => OnMouseMove(new MouseEventArgs(MouseButtons.None, 0, 0, 0, 0));

        public void Up() => OnMouseUp(new MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0));
    }

    public class GameFormTests : IDisposable
    {
        private readonly PlayedForm form = new PlayedForm();

        public GameFormTests() => form.Show();

        public void Dispose() => form.Dispose();

        private GameBoard Board => Peek.Get<GameBoard>(form, "gameBoard");
        private Timer Timer => Peek.Get<Timer>(form, "gameTimer");
        private Button StartButton => Peek.Get<Button>(form, "restartButton");
        private Point Head => Peek.SnakeOf(Board).Head;
        private string Label(string field) => Peek.Get<Label>(form, field).Text;

        /// <summary>
        /// Calls the timer's protected OnTick, which raises Tick at once on the test thread, so a
        /// step happens without waiting for the interval, whether the timer is enabled or not.
        /// </summary>
        private void Tick() =>
            typeof(Timer).GetMethod("OnTick", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(Timer, new object[] { EventArgs.Empty });

        // Starts a game with the food parked in a corner, off the snake's way.
        private void Start()
        {
            StartButton.PerformClick();
            Peek.PutFood(Board, 0, 0);
        }

        // Eats the given number of times straight ahead on row 10, then parks the food again.
        private void EatAhead(int meals)
        {
            for (int i = 0; i < meals; i++)
            {
                // The head stays on row 10 heading right, so the next cell is always one step
                // ahead.
                Peek.PutFood(Board, Head.X + 1, 10);
                Tick();
            }
            Peek.PutFood(Board, 0, 0);
        }

        private void TickUntilOver()
        {
            // Thirty ticks are far more than the ten or so steps from the middle to the right
            // wall; the loop ends early once game over stops the timer.
            for (int i = 0; i < 30 && Timer.Enabled; i++) Tick();
        }

        [Fact]
        public void Start_HeadsRightFromTheMiddle_AndTheButtonReadsRestart()
        {
            Assert.Equal("Start", StartButton.Text);
            Start();
            Assert.Equal("Restart", StartButton.Text);
            Assert.False(StartButton.Visible);
            Assert.True(Timer.Enabled);
            Assert.Equal(new Point(10, 10), Head);
            Tick();
            Assert.Equal(new Point(11, 10), Head);
        }

        [Fact]
        public void ArrowsAndWasdSteer_ReversalIsRefused_TwoPressesLandOnTwoTicks()
        {
            Start();
            // Left reverses the starting direction and is ignored. Up and Left then queue and land
            // one per tick, and S, D, W, A walk a small square back to (10,9).
            form.Arrow(Keys.Left);
            Tick();
            Assert.Equal(new Point(11, 10), Head);
            form.Arrow(Keys.Up);
            form.Arrow(Keys.Left);
            Tick();
            Assert.Equal(new Point(11, 9), Head);
            Tick();
            Assert.Equal(new Point(10, 9), Head);
            form.Key(Keys.S);
            Tick();
            form.Key(Keys.D);
            Tick();
            form.Key(Keys.W);
            Tick();
            form.Key(Keys.A);
            Tick();
            Assert.Equal(new Point(10, 9), Head);
            Assert.False(Board.IsGameOver);
        }

        [Fact]
        public void Food_AddsTen_GrowsTheSnake_AndComesBackOffTheSnake()
        {
            Start();
            Peek.PutFood(Board, 11, 10);
            Tick();
            Assert.Equal("Score: 10", Label("scoreLabel"));
            Assert.False(Peek.SnakeOf(Board).IsOnSnake(Peek.FoodOf(Board).Position));
            Peek.PutFood(Board, 0, 0);
            Tick();
            // The growth shows one tick after the meal: three cells have become four.
            Assert.Equal(4, Peek.Length(Peek.SnakeOf(Board)));
        }

        [Fact]
        public void Wall_EndsTheGame_AndHighScoreTakesTheScore_ThenSpaceRestarts()
        {
            Start();
            EatAhead(1);
            TickUntilOver();
            Assert.True(Board.IsGameOver);
            // X 20 is the column past the right wall, reached after the meal at x 11.
            Assert.Equal(20, Head.X);
            Assert.True(Peek.Get<Label>(form, "gameOverLabel").Visible);
            Assert.True(StartButton.Visible);
            Assert.Equal("Restart", StartButton.Text);
            Assert.Equal("High Score: 10", Label("highScoreLabel"));
            form.Key(Keys.Space);
            Assert.False(Board.IsGameOver);
            Assert.True(Timer.Enabled);
            Assert.Equal("Score: 0", Label("scoreLabel"));
            Assert.Equal("High Score: 10", Label("highScoreLabel"));
            Assert.Equal(new Point(10, 10), Head);
        }

        [Fact]
        public void RestartButton_AfterHittingTheBody_StartsAnew()
        {
            Start();
            EatAhead(2);
            // With five cells the Up, Left, Down turn brings the head back onto the body at
            // (11,10), one cell ahead of the tail.
            form.Arrow(Keys.Up);
            Tick();
            form.Arrow(Keys.Left);
            Tick();
            form.Arrow(Keys.Down);
            Tick();
            Assert.True(Board.IsGameOver);
            Assert.False(Timer.Enabled);
            StartButton.PerformClick();
            Assert.False(Board.IsGameOver);
            Assert.Equal(0, Board.Score);
            Assert.Equal(20, Board.HighScore);
        }

        [Fact]
        public void EasyMode_WaitsAtTheWall_AndSlowsEachTickBy50()
        {
            Peek.Get<CheckBox>(form, "easyModeCheckBox").Checked = true;
            // Easy mode adds 50 ms to the medium tick of 150.
            Assert.Equal(200, Timer.Interval);
            Start();
            // Nine ticks reach (19,10), the last column, and the other six leave the head waiting
            // there instead of ending the game.
            for (int i = 0; i < 15; i++) Tick();
            Assert.Equal(new Point(19, 10), Head);
            Assert.False(Board.IsGameOver);
            Assert.True(Timer.Enabled);
            form.Arrow(Keys.Down);
            Tick();
            Assert.Equal(new Point(19, 11), Head);
        }

        [Fact]
        public void Speed_LowMediumHigh_SetsTheTick()
        {
            var speed = Peek.Get<ComboBox>(form, "speedComboBox");
            Assert.Equal(150, Timer.Interval);
            speed.SelectedIndex = 0;
            Assert.Equal(200, Timer.Interval);
            speed.SelectedIndex = 2;
            Assert.Equal(100, Timer.Interval);
            speed.SelectedIndex = 1;
            Assert.Equal(150, Timer.Interval);
        }

        [Fact]
        public void LeftMouse_DragsTheWindow_AndCloseButtonEndsIt()
        {
            var start = form.Location;
            Cursor.Position = new System.Drawing.Point(100, 100);
            // A right press followed by a move must not drag the window.
            form.Down(MouseButtons.Right);
            Cursor.Position = new System.Drawing.Point(130, 120);
            form.Move();
            Assert.Equal(start, form.Location);
            Cursor.Position = new System.Drawing.Point(100, 100);
            form.Down(MouseButtons.Left);
            Cursor.Position = new System.Drawing.Point(130, 120);
            form.Move();
            form.Up();
            // After the left button is released, moving further leaves the window where the drag
            // put it, 30 right and 20 down.
            Cursor.Position = new System.Drawing.Point(200, 200);
            form.Move();
            Assert.Equal(new System.Drawing.Point(start.X + 30, start.Y + 20), form.Location);
            Peek.Get<Button>(form, "closeButton").PerformClick();
            Assert.True(form.IsDisposed);
        }
    }
}
