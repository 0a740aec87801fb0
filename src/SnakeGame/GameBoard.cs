/*
 * Runs one game: it owns the snake, the food, the score and the high score, and advances them one
 * step per Update call from the form's timer. Normal mode moves first and ends the game on a wall
 * or self hit. Easy mode tests the next cell and holds the snake still instead, so it never ends
 * the game. Draw paints the grid, the food and the snake in that order, and Restart resets
 * everything but the high score.
 */
using System.Drawing;

namespace SnakeGame
{
    public class GameBoard
    {
        public bool IsGameOver { get; private set; }
        private Snake snake;
        private Food food;
        private int score;
        private int highScore;

        public int Score
        {
            get { return score; }
        }
        public int HighScore
        {
            get { return highScore; }
        }
        private bool easyMode;
        public bool EasyMode
        {
            get { return easyMode; }
            set { easyMode = value; }
        }

        public GameBoard()
        {
            // On the 20×20 board the snake starts at (10,10),(9,10),(8,10), facing right.
            snake = new Snake(
                GameSettings.BoardWidth / 2,
                GameSettings.BoardHeight / 2
            );
            food = new Food();
            food.Generate(GameSettings.BoardWidth, GameSettings.BoardHeight, snake);
            score = 0;
            highScore = 0;
            IsGameOver = false;
            easyMode = false; // 默认关闭简单模式

        }

        public void Update()
        {
            if (IsGameOver) return;

            if (!easyMode)
            {
                // 正常模式：按原逻辑运行
                snake.Move();

                // 碰撞检测
                if (snake.CheckWallCollision(GameSettings.BoardWidth, GameSettings.BoardHeight) ||
                    snake.CheckSelfCollision())
                {
                    // Returning skips the food check for a head that is off the board or inside
                    // the body.
                    GameOver();
                    return;
                }
            }
            else
            {
                // 简单模式逻辑
                // The queued turn is taken first, so the cell checked is the one the head enters.
                snake.ProcessDirectionQueue();
                // 检查下一个位置是否安全（不会撞墙或撞到自己）
                Point nextPosition = snake.GetNextHeadPosition();
                // If the turn just taken points at a wall or the body, the snake waits facing that
                // way until a later key picks a free direction.
                bool wouldHitWall = nextPosition.X < 0 || nextPosition.X >= GameSettings.BoardWidth ||
                                    nextPosition.Y < 0 || nextPosition.Y >= GameSettings.BoardHeight;
                // WouldHitSelf skips the tail cell, since the tail leaves it on the same step.
                bool wouldHitSelf = snake.WouldHitSelf(nextPosition);

                // 如果下一个位置不安全，蛇原地等待
                if (!wouldHitWall && !wouldHitSelf)
                {
                    snake.MoveWithoutDirectionUpdate();
                }
            }

            // 吃食物检测（两种模式共用）
            if (snake.Head == food.Position)
            {
                // Grow adds a copy of the tail, so the extra length shows on the next move; each
                // food adds 10 points.
                snake.Grow();
                score += GameSettings.ScorePerFood;
                // Generate retries until it finds a free cell; once the snake fills all 400 cells
                // it puts the food off the board.
                food.Generate(GameSettings.BoardWidth, GameSettings.BoardHeight, snake);
            }
        }

        public void SetSnakeDirection(Direction direction)
        {
            if (easyMode)
            {

                // Both setters apply the same reverse-turn check against the last queued or
                // pending direction.
                snake.SetDirectionEasyMode(direction);
            }
            else
            {
                snake.SetDirection(direction);
            }
        }

        // 检查当前方向是否会导致碰撞
        private bool WouldCollide()
        {
            // 计算下一个可能的位置
            Point nextPos = snake.GetNextHeadPosition();

            // 检查墙壁碰撞
            if (nextPos.X < 0 || nextPos.X >= GameSettings.BoardWidth ||
                nextPos.Y < 0 || nextPos.Y >= GameSettings.BoardHeight)
            {
                return true;
            }

            // 检查自身碰撞
            if (snake.WouldHitSelf(nextPos))
            {
                return true;
            }

            return false;
        }

        // 检查指定方向是否会导致碰撞
        private bool WouldCollideWithDirection(Direction direction)
        {
            // 计算在指定方向下的下一个位置
            Point nextPos = snake.GetNextHeadPositionForDirection(direction);

            // 检查墙壁碰撞
            if (nextPos.X < 0 || nextPos.X >= GameSettings.BoardWidth ||
                nextPos.Y < 0 || nextPos.Y >= GameSettings.BoardHeight)
            {
                // Unlike WouldCollide, the cell comes from the given direction rather than the
                // pending one, so a turn can be tested without changing the snake.
                return true;
            }

            // 检查自身碰撞
            if (snake.WouldHitSelf(nextPos))
            {
                return true;
            }

            return false;
        }

        public void Draw(Graphics graphics)
        {
            // 清空背景
            graphics.Clear(Color.Black);

            // 绘制灰色网格线
            for (int x = 0; x < GameSettings.BoardWidth; x++)
            {
                for (int y = 0; y < GameSettings.BoardHeight; y++)
                {
                    // 使用细边框绘制网格
                    using (var pen = new Pen(Color.DarkGray, 1))
                    {
                        // Each outline is CellSize-1 = 19 px square, and a new 1 px pen is created
                        // and disposed for every cell.
                        graphics.DrawRectangle(pen,
                            x * GameSettings.CellSize,
                            y * GameSettings.CellSize,
                            GameSettings.CellSize - 1,
                            GameSettings.CellSize - 1);
                    }
                }
            }

            // 绘制食物和蛇
            food.Draw(graphics);
            // Drawn after the food so the snake's cells are on top.
            snake.Draw(graphics);
        }

        private void GameOver()
        {
            IsGameOver = true;
            // 更新最高分
            if (score > highScore)
            {
                // The high score changes only here, so during play HighScore shows the best
                // finished game, not the running score.
                highScore = score;
            }
        }

        public void Restart()
        {
            // The snake is reset before Generate so the new food avoids the fresh body; highScore
            // is kept.
            snake.Reset(GameSettings.BoardWidth / 2, GameSettings.BoardHeight / 2);
            food.Generate(GameSettings.BoardWidth, GameSettings.BoardHeight, snake);
            score = 0;
            IsGameOver = false;
        }
    }
}
