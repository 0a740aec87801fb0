/*
 * Fixed tuning: a 20×20 grid of 20-pixel cells (a 400×400-pixel board), timer milliseconds, points
 * per food and starting length.
 */
namespace SnakeGame
{
    public static class GameSettings
    {
        public const int CellSize = 20;     // 每个格子20像素
        public const int BoardWidth = 20;   // 20列
        public const int BoardHeight = 20;  // 20行
        public const int InitialSpeed = 150;// 初始速度（150ms刷新一次）
        public const int ScorePerFood = 10; // 每吃一个食物加10分
        public const int InitialSnakeLength = 3; // 初始蛇长度
    }
}
