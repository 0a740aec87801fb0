/*
 * Tests GameBoard and Snake with no window, one Update per step. The food is placed by reflection,
 * so every meal comes exactly where a test wants it. Steer turns and steps once per turn, and Fed
 * feeds the snake along row 10 before parking the food in a corner.
 */
using SnakeGame;
using Xunit;
using Point = SnakeGame.Point;

namespace GameForm.Tests
{
    public class GameBoardTests
    {
        private static void Steer(GameBoard board, params Direction[] turns)
        {
            foreach (var turn in turns)
            {
                board.SetSnakeDirection(turn);
                board.Update();
            }
        }

        // Eats the given number of times along row 10, each meal one cell longer, then parks the food
        // in a corner off the snake's way.
        private static GameBoard Fed(int meals, bool easy = false)
        {
            var board = new GameBoard { EasyMode = easy };
            // The head starts at (10,10) heading right, so x 11, 12 and so on are the next steps.
            for (int x = 11; x < 11 + meals; x++)
            {
                Peek.PutFood(board, x, 10);
                board.Update();
            }
            Peek.PutFood(board, 0, 19);
            return board;
        }

        [Fact]
        public void DirectionQueue_HoldsTwoTurns_EachCheckedAgainstTheTurnBefore()
        {
            var snake = new Snake(10, 10);
            // Up is kept and Down is refused as Up's reversal. Left is kept, and the last Down
            // finds two turns already waiting, so the moves go Up, Left, Left.
            snake.SetDirection(Direction.Up);
            snake.SetDirection(Direction.Down);
            snake.SetDirection(Direction.Left);
            snake.SetDirection(Direction.Down);
            snake.Move();
            Assert.Equal(new Point(10, 9), snake.Head);
            snake.Move();
            Assert.Equal(new Point(9, 9), snake.Head);
            snake.Move();
            Assert.Equal(new Point(8, 9), snake.Head);
        }

        [Fact]
        public void Grow_KeepsTheTailForOneMove()
        {
            var snake = new Snake(10, 10);
            snake.Grow();
            snake.Move();
            // The snake starts three cells long, ending at (8,10); after Grow the first move keeps
            // that cell and the second drops it.
            Assert.Equal(4, Peek.Length(snake));
            Assert.True(snake.IsOnSnake(new Point(8, 10)));
            snake.Move();
            Assert.Equal(4, Peek.Length(snake));
            Assert.False(snake.IsOnSnake(new Point(8, 10)));
        }

        [Fact]
        public void SelfCollision_EndsTheGame_ButTheCellTheTailLeavesIsFree()
        {
            var four = Fed(1);
            // With four cells the Down lands on the cell the tail leaves in that same step. With
            // five it lands on body that stays, at (11,10).
            Steer(four, Direction.Up, Direction.Left, Direction.Down);
            Assert.False(four.IsGameOver);

            var five = Fed(2);
            Steer(five, Direction.Up, Direction.Left, Direction.Down);
            Assert.True(five.IsGameOver);
            Assert.Equal(20, five.HighScore);
        }

        [Fact]
        public void EasyMode_WaitsBeforeItsBody_AndBeforeATurnIntoTheWall()
        {
            var board = Fed(2, easy: true);
            Steer(board, Direction.Up, Direction.Left, Direction.Down);
            Assert.False(board.IsGameOver);
            Assert.Equal(new Point(11, 9), Peek.SnakeOf(board).Head);
            Steer(board, Direction.Left);
            Assert.Equal(new Point(10, 9), Peek.SnakeOf(board).Head);

            var edge = new GameBoard { EasyMode = true };
            Peek.PutFood(edge, 0, 19);
            Steer(edge, Direction.Up);
            // Up and nine more steps reach (10,0), and Right goes to (11,0); the Up into the wall
            // then leaves the head there.
            for (int i = 0; i < 9; i++) edge.Update();
            Steer(edge, Direction.Right, Direction.Up);
            Assert.Equal(new Point(11, 0), Peek.SnakeOf(edge).Head);
            Assert.False(edge.IsGameOver);
        }

        [Fact]
        public void HighScore_ComesAtGameOver_AndOutlastsRestartAndALowerGame()
        {
            var board = Fed(1);
            Assert.Equal(0, board.HighScore);
            while (!board.IsGameOver) board.Update();
            Assert.Equal(10, board.HighScore);
            board.Update();
            Assert.Equal(20, Peek.SnakeOf(board).Head.X);
            board.Restart();
            Peek.PutFood(board, 0, 19);
            Assert.Equal(0, board.Score);
            while (!board.IsGameOver) board.Update();
            Assert.Equal(10, board.HighScore);
        }
    }
}
