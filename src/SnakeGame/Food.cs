/*
 * Holds the food cell and draws it, and defines the integer Point used for grid coordinates across
 * the game. GameBoard calls Generate at start, after each meal and on restart, passing the snake
 * so the chosen cell avoids its body. Draw scales the cell by CellSize onto the panel.
 */
using System;
using System.Drawing;
using System.Linq;

namespace SnakeGame
{
    public class Food
    {
        private Random random;
        public Point Position { get; private set; }
        public Color Color { get; private set; }

        public Food()
        {
            random = new Random();
            // 食物颜色设为马鞍棕色
            Color = Color.SaddleBrown;
        }

        // 生成随机食物位置（不与蛇重叠）
        public void Generate(int boardWidth, int boardHeight, Snake snake)
        {
            // With no free cell left the food goes off the board, where the head never reaches it.
            if (Enumerable.Range(0, boardWidth * boardHeight)
                .All(i => snake.IsOnSnake(new Point(i % boardWidth, i / boardWidth))))
            {
                Position = new Point(-1, -1);
                return;
            }
            do
            {
                // Uniform draws repeat until a cell is off the snake; with 390 of 400 cells taken,
                // about 40 draws are needed on average.
                Position = new Point(
                    random.Next(0, boardWidth),
                    random.Next(0, boardHeight)
                );
            } while (snake.IsOnSnake(Position));
        }

        // 绘制食物
        public void Draw(Graphics graphics)
        {
            using (var brush = new SolidBrush(Color))
            {
                // At (-1,-1) the ellipse lands at (-20,-20), outside the drawn area.
                graphics.FillEllipse(
                    brush,
                    Position.X * GameSettings.CellSize,
                    Position.Y * GameSettings.CellSize,
                    GameSettings.CellSize,
                    GameSettings.CellSize
                );
            }
        }
    }

    // 简易坐标结构
    public struct Point
    {
        /// <summary>
        /// Inside SnakeGame this struct hides System.Drawing.Point, so other files write
        /// System.Drawing.Point for pixel positions.
        /// </summary>
        public int X { get; set; }
        public int Y { get; set; }

        public Point(int x, int y)
        {
            X = x;
            Y = y;
        }

        // 正确重写Equals和GetHashCode
        public override bool Equals(object obj)
        {
            if (!(obj is Point)) return false; // 类型检查更安全
            Point other = (Point)obj;
            return X == other.X && Y == other.Y;
        }

        public override int GetHashCode()
        {
            // Int32 hashes to its own value, so (3,5) gives 3^5 = 6.
            return X.GetHashCode() ^ Y.GetHashCode(); // 使用异或组合哈希码
        }

        // 运算符重载
        public static bool operator ==(Point a, Point b)
        {
            return a.X == b.X && a.Y == b.Y;
        }

        public static bool operator !=(Point a, Point b) => !(a == b);
    }
}
