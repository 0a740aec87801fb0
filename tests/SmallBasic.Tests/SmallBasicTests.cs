/*
 * Tests the Small Basic snake program against the stub library. Each test sets the program's
 * static fields by reflection and runs one subroutine, or the whole _Main on its own thread. It
 * then reads back the fields and the shapes on the one shared graphics window. Snake cells are
 * Small Basic arrays counted from 1, and keys are pressed through the window's own OnKeyDown.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Microsoft.SmallBasic.Library;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace SmallBasic.Tests
{
    /// <summary>Runs the program's own subroutines on the replacement library, and reads what they drew.</summary>
    public class SmallBasicTests
    {
        private static FieldInfo Field(string name) =>
            typeof(_SmallBasicProgram).GetField(name, BindingFlags.Static | BindingFlags.NonPublic);

        private static Primitive Get(string name) => (Primitive)Field(name).GetValue(null);

        private static void Set(string name, Primitive value) => Field(name).SetValue(null, value);

        /// <summary>
        /// Each cell is an array whose item 1 is the column and item 2 the row, and the snake lists
        /// cells from index 1, head first. Every SetArrayValue returns a new array, so each result
        /// is assigned back.
        /// </summary>
        private static Primitive Cells(int[][] cells)
        {
            Primitive snake = default(Primitive);
            for (int i = 0; i < cells.Length; i++)
            {
                var cell = Primitive.SetArrayValue(cells[i][1], Primitive.SetArrayValue(cells[i][0], default(Primitive), 1), 2);
                snake = Primitive.SetArrayValue(cell, snake, i + 1);
            }
            return snake;
        }

        private static string Cell(int index)
        {
            var cell = Primitive.GetArrayValue(Get("snakepos"), index);
            return $"{Primitive.GetArrayValue(cell, 1)},{Primitive.GetArrayValue(cell, 2)}";
        }

        private static Shape Find(Primitive name) => GraphicsWindow.On(canvas => canvas.Find(name));

        /// <summary>
        /// Runs the protected OnKeyDown on the window's thread, so the canvas records LastKey as a
        /// real key press would.
        /// </summary>
        private static void Press(Keys key) => GraphicsWindow.On(canvas =>
            typeof(Control).GetMethod("OnKeyDown", BindingFlags.Instance | BindingFlags.NonPublic)
                .Invoke(canvas, new object[] { new KeyEventArgs(key) }));

        private static void WaitFor(Func<bool> condition)
        {
            var clock = Stopwatch.StartNew();
            while (!condition()) Assert.True(clock.ElapsedMilliseconds < 10000, "timed out");
        }

        // The apple's cell, counted from 1 like the snake's.
        private static string AppleCell()
        {
            var apple = Find(Get("food"));
            // The food's stored coordinates count from 0, so the drawn position is turned back
            // into a cell counted from 1. An apple at (315,275) gives 315/45+1 = 8 and
            // (275-50)/45+1 = 6, which is 8,6; the 50 is the header above the board.
            return (int)(apple.X / 45) + 1 + "," + ((int)((apple.Y - 50) / 45) + 1);
        }

        private static float HeadX() => Find(Get("snakehead"))?.X ?? -1;

        // Runs the whole program until it has drawn the snake; the test stops it long before the wall.
        private static Thread RunMain()
        {
            // Clearing these makes HeadX read -1 until this run draws its own snake, so a head
            // left by an earlier test cannot end the wait.
            Set("snakehead", default(Primitive));
            Set("snakepos", default(Primitive));
            var main = new Thread(_SmallBasicProgram._Main) { IsBackground = true };
            main.Start();
            WaitFor(() => HeadX() >= 0);
            return main;
        }

        private static void Stop(Thread thread)
        {
            thread.Abort();
            thread.Join();
        }

        private static void Start(int[][] snake, int foodx, int foody)
        {
            // Setting the block width and cells directly lets a subroutine run alone, without
            // _Main having set up the board.
            Set("blockwidth", 45);
            Set("snakepos", Cells(snake));
            Set("foodx", foodx);
            Set("foody", foody);
        }

        [Fact]
        public void Window_ShowsHeader_ScoreButton_Checkerboard_Apple_AndSnakeHeadingRight()
        {
            var main = RunMain();
            float start = HeadX();
            // The head is first drawn at x 135; one move later it is at 180, one 45-pixel block to
            // the right.
            Assert.Equal(135, start);
            WaitFor(() => HeadX() > start);
            Assert.Equal(180, HeadX());
            Stop(main);

            Assert.Equal("SNAKE GAMES !!", GraphicsWindow.On(canvas => canvas.Text));
            Assert.Equal(new Size(450, 500), GraphicsWindow.On(canvas => canvas.ClientSize));
            Assert.Equal("Score: ", Find(Get("scorelabel")).Text);
            Assert.Equal("(now  with  cool  music!)", Find(Get("update")).Text);
            Assert.Equal("fun snake game :)", Find(Get("snak")).Text);
            Assert.Equal("0", GraphicsWindow.On(canvas => canvas.Controls[Get("scoretext").ToString()].Text));
            // Shape names share one running count on the shared window, so the board's 100 squares
            // are taken as the 100 rectangles ending at newshape. Square k sits at column k%10,
            // row k/10, and is Lime where both have the same parity, as at k = 11, and Green
            // otherwise, as at k = 1.
            int last = int.Parse(Get("newshape").ToString().Substring("Rectangle".Length));
            for (int k = 0; k < 100; k++)
            {
                var cell = Find("Rectangle" + (last - 99 + k));
                Assert.Equal(new PointF(45 * (k % 10), 45 * (k / 10) + 50), new PointF(cell.X, cell.Y));
                Assert.Equal(k % 2 == k / 10 % 2 ? Color.Lime.ToArgb() : Color.Green.ToArgb(), cell.Brush.ToArgb());
            }
            var apple = Find(Get("food"));
            Assert.Equal("Image", apple.Kind);
            Assert.Equal(new SizeF(45, 45), new SizeF(apple.Width, apple.Height));
            Assert.DoesNotContain(AppleCell(), Enumerable.Range(1, 4).Select(Cell));
        }

        [Fact]
        public void Delay_ShrinksWithTheScore_ToNoLessThan65()
        {
            var main = RunMain();
            var clock = Stopwatch.StartNew();
            WaitFor(() => HeadX() == 180);
            long slow = clock.ElapsedMilliseconds;
            // The score of 200 takes effect from the next step, so timing starts only once the
            // head has reached 225.
            Set("score", 200);
            WaitFor(() => HeadX() == 225);
            clock.Restart();
            WaitFor(() => HeadX() == 270);
            long fast = clock.ElapsedMilliseconds;
            Stop(main);
            Assert.InRange(slow, 300, 1000);
            Assert.InRange(fast, 60, 200);
        }

        [Fact]
        public void WasdSteer_AnyOtherKeyMovesRight_AndTheBodyFollows()
        {
            var snake = new[] { new[] { 5, 5 }, new[] { 4, 5 }, new[] { 3, 5 }, new[] { 2, 5 } };
            // W, A and S move the head up, left and down from 5,5, while D and any other key, such
            // as Space, move it right to 6,5. Each time the old head becomes cell 2 and the tail
            // 2,5 drops off, leaving 3,5 as cell 4.
            foreach (var (key, head) in new[] { (Keys.W, "5,4"), (Keys.A, "4,5"), (Keys.S, "5,6"), (Keys.D, "6,5"), (Keys.Space, "6,5") })
            {
                Start(snake, 0, 0);
                Press(key);
                Assert.Equal(key.ToString(), GraphicsWindow.LastKey.ToString());
                _SmallBasicProgram.movesnake();
                Assert.Equal(head, Cell(1));
                Assert.Equal("5,5", Cell(2));
                Assert.Equal("3,5", Cell(4));
            }
        }

        [Fact]
        public void Apple_AddsOneOnTheButton_GrowsTheSnakeByOne_AndComesBackOffTheSnake()
        {
            // Food at 4,4 counts from 0, so it stands on cell 5,5, the head.
            Start(new[] { new[] { 5, 5 }, new[] { 4, 5 }, new[] { 3, 5 }, new[] { 2, 5 } }, 4, 4);
            Set("score", 3);
            Set("scoretext", Controls.AddButton(3, 127, 5.5));
            _SmallBasicProgram.eatsapple();
            Assert.Equal("4", Get("score").ToString());
            Assert.Equal("4", GraphicsWindow.On(canvas => canvas.Controls[Get("scoretext").ToString()].Text));
            Assert.Equal("5", Microsoft.SmallBasic.Library.Array.GetItemCount(Get("snakepos")).ToString());
            Assert.DoesNotContain(AppleCell(), Enumerable.Range(1, 5).Select(Cell));
            Press(Keys.D);
            _SmallBasicProgram.movesnake();
            // The move after the meal keeps 2,5, so the snake stays five cells long.
            Assert.Equal(new[] { "6,5", "5,5", "4,5", "3,5", "2,5" }, Enumerable.Range(1, 5).Select(Cell));
        }

        [Fact]
        public void CreateFood_RerollsUntilItFindsTheOneFreeCell()
        {
            // All 100 cells but k = 57, which is column 8, row 6, are taken, so the random draw
            // repeats until it picks that cell. The cell is stored from 0 as 7,5 and drawn at
            // (7*45, 5*45+50).
            var cells = Enumerable.Range(0, 100).Where(k => k != 57).Select(k => new[] { k % 10 + 1, k / 10 + 1 }).ToArray();
            Start(cells, 0, 0);
            _SmallBasicProgram.createfood();
            Assert.Equal("7,5", Get("foodx") + "," + Get("foody"));
            var apple = Find(Get("food"));
            Assert.Equal(new PointF(315, 275), new PointF(apple.X, apple.Y));
        }

        [Fact]
        public void HitsWall_OnlyOutsideColumnsAndRows1To10()
        {
            foreach (var (col, row, wall) in new[] { (11, 5, "True"), (0, 5, "True"), (5, 11, "True"), (5, 0, "True"), (10, 10, "False"), (1, 1, "False") })
            {
                // Starting from True shows that the subroutine writes False for inside cells
                // rather than leaving the old value.
                Set("wall", "True");
                Start(new[] { new[] { col, row } }, 0, 0);
                _SmallBasicProgram.hitswall();
                Assert.Equal(wall, Get("wall").ToString());
            }
        }

        [Fact]
        public void CheckHit_PassesAStraightSnake_AndShowsGameOverWhenTheHeadIsOnTheBody()
        {
            Start(new[] { new[] { 5, 5 }, new[] { 4, 5 }, new[] { 3, 5 }, new[] { 2, 5 } }, 0, 0);
            // Runs on the test thread: a straight snake shows no message box that could block it.
            _SmallBasicProgram.checkhit();

            Start(new[] { new[] { 3, 5 }, new[] { 4, 5 }, new[] { 3, 5 }, new[] { 2, 5 } }, 0, 0);
            // The head at 3,5 is also cell 3, so checkhit opens a blocking message box. Running it
            // on its own thread lets the test find the box by its title, stop that thread and read
            // the text from the box's private fields.
            var check = new Thread(_SmallBasicProgram.checkhit) { IsBackground = true };
            check.Start();
            Form box = null;
            WaitFor(() => (box = GraphicsWindow.On(canvas => Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Text == "Game Over!"))) != null);
            Stop(check);
            var message = GraphicsWindow.On(canvas => box.GetType().GetFields(BindingFlags.Instance | BindingFlags.NonPublic)
                .Select(f => f.GetValue(box) as string).FirstOrDefault(text => text != null && text.Contains("crashed")));
            GraphicsWindow.On(canvas => { box.Close(); return 0; });
            Assert.Equal("You crashed into yourself!", message);
        }
    }
}
