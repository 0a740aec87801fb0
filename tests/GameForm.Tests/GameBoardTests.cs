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

        // Eats twice along row 10, so the snake is five long with its head at (12,10).
        private static GameBoard FiveLong(bool easy)
        {
            var board = new GameBoard { EasyMode = easy };
            Peek.PutFood(board, 11, 10);
            board.Update();
            Peek.PutFood(board, 12, 10);
            board.Update();
            Peek.PutFood(board, 0, 19);
            return board;
        }

        [Fact]
        public void DirectionQueue_HoldsTwoTurns_EachCheckedAgainstTheTurnBefore()
        {
            var snake = new Snake(10, 10);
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
            Assert.Equal(4, Peek.Length(snake));
            Assert.True(snake.IsOnSnake(new Point(8, 10)));
            snake.Move();
            Assert.Equal(4, Peek.Length(snake));
            Assert.False(snake.IsOnSnake(new Point(8, 10)));
        }

        [Fact]
        public void SelfCollision_EndsTheGame_ButTheCellTheTailLeavesIsFree()
        {
            var four = new GameBoard();
            Peek.PutFood(four, 11, 10);
            four.Update();
            Peek.PutFood(four, 0, 19);
            Steer(four, Direction.Up, Direction.Left, Direction.Down);
            Assert.False(four.IsGameOver);

            var five = FiveLong(false);
            Steer(five, Direction.Up, Direction.Left, Direction.Down);
            Assert.True(five.IsGameOver);
            Assert.Equal(20, five.HighScore);
        }

        [Fact]
        public void EasyMode_WaitsBeforeItsBody_AndBeforeATurnIntoTheWall()
        {
            var board = FiveLong(true);
            Steer(board, Direction.Up, Direction.Left, Direction.Down);
            Assert.False(board.IsGameOver);
            Assert.Equal(new Point(11, 9), Peek.SnakeOf(board).Head);
            Steer(board, Direction.Left);
            Assert.Equal(new Point(10, 9), Peek.SnakeOf(board).Head);

            var edge = new GameBoard { EasyMode = true };
            Peek.PutFood(edge, 0, 19);
            Steer(edge, Direction.Up);
            for (int i = 0; i < 9; i++) edge.Update();
            Steer(edge, Direction.Right, Direction.Up);
            Assert.Equal(new Point(11, 0), Peek.SnakeOf(edge).Head);
            Assert.False(edge.IsGameOver);
        }

        [Fact]
        public void HighScore_ComesAtGameOver_AndOutlastsRestartAndALowerGame()
        {
            var board = new GameBoard();
            Peek.PutFood(board, 11, 10);
            board.Update();
            Peek.PutFood(board, 0, 19);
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
