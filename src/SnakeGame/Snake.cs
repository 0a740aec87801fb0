/*
 * Models the snake as a list of grid cells with the head at index 0 and the tail last, plus a
 * Direction enum. Key presses go into a queue of at most two turns, each checked against the turn
 * before it. Each step takes one turn from the queue, adds a head one cell that way and drops the
 * tail. Normal play calls Move and then the collision checks. Easy mode calls
 * ProcessDirectionQueue, tests the cell with GetNextHeadPosition and WouldHitSelf, and only then
 * calls MoveWithoutDirectionUpdate.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Linq;

namespace SnakeGame
{
    public enum Direction
    {
        Up,
        Down,
        Left,
        Right,

    }

    public class Snake
    {
        private List<Point> body;
        /// <summary>
        /// currentDirection is the way the last step went and nextDirection the way the coming step
        /// goes; both change together when a queued turn is taken.
        /// </summary>
        private Direction currentDirection;
        private Direction nextDirection; // 下一个方向（用于方向缓冲）
        /// <summary>
        /// Holds up to two pending turns, so two quick presses within one tick both take effect on
        /// later ticks.
        /// </summary>
        private Queue<Direction> directionQueue; // 方向队列，用于存储连续的按键
        public Color HeadColor { get; private set; }
        public Color BodyColor { get; private set; }
        public bool IsAlive { get; private set; }

        public Snake(int startX, int startY)
        {
            HeadColor = Color.DarkGreen;
            BodyColor = Color.LimeGreen;
            IsAlive = true;
            // 初始方向为向右
            currentDirection = Direction.Right;
            nextDirection = Direction.Right;
            directionQueue = new Queue<Direction>();
            body = new List<Point>();
            // 初始化3格长的蛇
            for (int i = 0; i < GameSettings.InitialSnakeLength; i++)
            {
                // Cells run leftward from the start point: (10,10) gives (10,10),(9,10),(8,10),
                // with the body behind a right-facing head.
                body.Add(new Point(startX - i, startY));
            }
        }

        // 蛇头位置
        public Point Head
        {
            // First throws on an empty list, but body is never empty: the constructor and Reset
            // fill it, and moves keep its count.
            get { return body.First(); }
        }

        // 设置移动方向（防止反向移动）
        public void SetDirection(Direction direction)
        {
            // 限制方向队列大小，最多存储2个方向
            if (directionQueue.Count < 2)
            {
                // 获取队列中最后一个方向或当前方向作为参考
                Direction referenceDirection = directionQueue.Count > 0 ? directionQueue.ToArray()[directionQueue.Count - 1] : nextDirection;

                // 使用参考方向进行有效性检查
                if (IsValidDirectionChangeFrom(referenceDirection, direction))
                {
                    // The reference is the last queued turn, else nextDirection. While moving
                    // Right, Up and then Left are both accepted, with Left checked against Up; a
                    // third press while two are queued is dropped.
                    directionQueue.Enqueue(direction);
                }
            }
        }
        // 简单模式下的方向设置，允许任何方向（但不允许完全反向）
        public void SetDirectionEasyMode(Direction direction)
        {
            // Uses the same checks as SetDirection, reverse turns included.
            if (directionQueue.Count < 2)
            {
                Direction referenceDirection = directionQueue.Count > 0 ? directionQueue.ToArray()[directionQueue.Count - 1] : nextDirection;

                if (IsValidDirectionChangeFrom(referenceDirection, direction))
                {
                    directionQueue.Enqueue(direction);
                }
            }
        }

        // 检查从一个方向到另一个方向的转换是否有效
        private bool IsValidDirectionChangeFrom(Direction from, Direction to)
        {
            if (from == Direction.Left && to == Direction.Right) return false;
            if (from == Direction.Right && to == Direction.Left) return false;
            if (from == Direction.Up && to == Direction.Down) return false;
            if (from == Direction.Down && to == Direction.Up) return false;
            return true;
        }

        // 计算下一个头部位置
        public Point GetNextHeadPosition()
        {
            // Y grows downward because rows are drawn at Y*CellSize; Point is a struct, so newHead
            // is a copy and the body is untouched.
            Point newHead = Head;
            switch (nextDirection)
            {
                case Direction.Up: newHead.Y -= 1; break;
                case Direction.Down: newHead.Y += 1; break;
                case Direction.Left: newHead.X -= 1; break;
                case Direction.Right: newHead.X += 1; break;
            }
            return newHead;
        }

        // 计算指定方向下的下一个头部位置
        public Point GetNextHeadPositionForDirection(Direction direction)
        {
            Point newHead = Head;
            switch (direction)
            {
                case Direction.Up: newHead.Y -= 1; break;
                case Direction.Down: newHead.Y += 1; break;
                case Direction.Left: newHead.X -= 1; break;
                case Direction.Right: newHead.X += 1; break;
            }
            return newHead;
        }

        // 强制设置方向
        public void ForceDirection(Direction direction)
        {
            // The queue is left as is, so pending turns still apply after this call.
            currentDirection = direction;
            nextDirection = direction;
        }

        // 检查指定位置是否是蛇的身体（排除尾巴，可以移动到尾巴位置）
        public bool WouldHitSelf(Point nextPosition)
        {
            // The last cell is skipped because the tail leaves it on the same step. After Grow the
            // tail is duplicated, so that cell is still caught through body[Count-2].
            for (int i = 0; i < body.Count - 1; i++)
            {
                if (body[i] == nextPosition)
                {
                    return true;
                }
            }
            return false;
        }

        // 检查是否可以改变方向（防止反向移动）
        private bool IsValidDirectionChange(Direction newDirection)
        {
            // Like IsValidDirectionChangeFrom, but always checked against currentDirection.
            if (currentDirection == Direction.Left && newDirection == Direction.Right) return false;
            if (currentDirection == Direction.Right && newDirection == Direction.Left) return false;
            if (currentDirection == Direction.Up && newDirection == Direction.Down) return false;
            if (currentDirection == Direction.Down && newDirection == Direction.Up) return false;
            return true;
        }

        // 处理方向队列
        public void ProcessDirectionQueue()
        {
            if (directionQueue.Count > 0)
            {
                Direction dequeuedDirection = directionQueue.Dequeue();
                // A dequeued turn that reverses the last step is discarded, and nothing else is
                // dequeued on this tick.
                if (IsValidDirectionChangeFrom(currentDirection, dequeuedDirection))
                {
                    nextDirection = dequeuedDirection;
                    currentDirection = dequeuedDirection;
                }
            }
        }

        // 移动逻辑
        public void Move()
        {
            if (!IsAlive) return;

            // 处理方向队列
            ProcessDirectionQueue();
            currentDirection = nextDirection;

            // 新增头部根据新方向生成
            Point newHead = Head;
            switch (currentDirection)
            {
                case Direction.Up: newHead.Y -= 1; break;
                case Direction.Down: newHead.Y += 1; break;
                case Direction.Left: newHead.X -= 1; break;
                case Direction.Right: newHead.X += 1; break;
            }
            // Inserting then removing keeps the length; after Grow the removed cell is the
            // duplicate, so the snake keeps one more cell.
            body.Insert(0, newHead);
            // 移除尾部（形成移动效果）
            body.RemoveAt(body.Count - 1);
        }

        // 移动但不处理方向队列
        public void MoveWithoutDirectionUpdate()
        {
            if (!IsAlive) return;

            // 使用当前nextDirection移动，但不处理队列
            Point newHead = Head;
            // Unlike Move, this method does not read the queue; the board takes the turn earlier
            // so it can test the cell first.
            switch (nextDirection)
            {
                case Direction.Up: newHead.Y -= 1; break;
                case Direction.Down: newHead.Y += 1; break;
                case Direction.Left: newHead.X -= 1; break;
                case Direction.Right: newHead.X += 1; break;
            }

            // 只更新currentDirection，不处理方向队列
            currentDirection = nextDirection;

            body.Insert(0, newHead);
            body.RemoveAt(body.Count - 1);
        }

        // 吃到食物后增长
        public void Grow()
        {
            // 在尾部复制最后一个节点（实现增长）
            Point lastTail = body.Last();
            // For example, length 3 [H,A,T] becomes [H,A,T,T], and the next move gives [H',H,A,T],
            // four distinct cells.
            body.Add(lastTail);
        }

        // 自身碰撞检测
        public bool CheckSelfCollision()
        {
            Point head = Head;
            // 从第2个节点开始检查（避免头和第1个节点碰撞）
            for (int i = 1; i < body.Count; i++)
            {
                // This runs after Move, so the tail has already left its cell and a head moving
                // into that cell is not a hit.
                if (body[i] == head)
                {
                    IsAlive = false;
                    return true; // 碰撞
                }
            }
            return false;
        }

        // 墙壁碰撞检测
        public bool CheckWallCollision(int boardWidth, int boardHeight)
        {
            Point head = Head;
            // For example, heading right from x=19 the head reaches x=20, which is ≥ boardWidth
            // 20.
            if (head.X < 0 || head.X >= boardWidth || head.Y < 0 || head.Y >= boardHeight)
            {
                IsAlive = false;
                return true; // 碰撞
            }
            return false;
        }

        // 绘制蛇
        public void Draw(Graphics graphics)
        {
            for (int i = 0; i < body.Count; i++)
            {
                // 蛇头和身体颜色区分
                var color = (i == 0) ? HeadColor : BodyColor;
                // Each cell is 19 px square with a 1 px gap; the head is drawn first, and any
                // later cell drawn on the same spot covers it.
                using (var brush = new SolidBrush(color))
                {
                    graphics.FillRectangle(
                        brush,
                        body[i].X * GameSettings.CellSize,
                        body[i].Y * GameSettings.CellSize,
                        GameSettings.CellSize - 1,
                        GameSettings.CellSize - 1
                    );
                }
            }
        }

        // 重置蛇
        public void Reset(int startX, int startY)
        {
            body.Clear();
            // Clearing the queue stops turns pressed before a restart from applying to the new
            // game.
            directionQueue.Clear(); // 清空方向队列
            for (int i = 0; i < GameSettings.InitialSnakeLength; i++)
            {
                body.Add(new Point(startX - i, startY));
            }
            currentDirection = Direction.Right; // 重置方向
            nextDirection = Direction.Right; // 重置下一个方向
            IsAlive = true;
        }

        // 检查某个位置是否在蛇身上
        public bool IsOnSnake(Point point)
        {
            // List.Contains uses Point's Equals, and unlike WouldHitSelf it counts the tail cell.
            return body.Contains(point);
        }
    }
}
