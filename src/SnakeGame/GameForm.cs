/*
 * Hosts the game in a borderless window. It holds labels for score and high score, a 400×400 panel
 * the board paints into, a Start/Restart button and a game-over label over that panel, an
 * easy-mode box and a speed list. A Windows Forms timer drives play: each tick updates the board,
 * refreshes the labels and invalidates the panel, whose Paint handler draws through an off-screen
 * buffer. Play begins only when RestartGame starts the timer, and it stops on game over. Arrow
 * keys are taken in ProcessCmdKey and WASD and Space in KeyDown, and dragging the form's own
 * surface moves the window.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SnakeGame
{
    public class GameForm : Form
    {
        private GameBoard gameBoard;
        /// <summary>
        /// A Windows Forms timer raises Tick on the UI thread, so its handler touches the board and
        /// controls without locking.
        /// </summary>
        private Timer gameTimer;
        /// <summary>
        /// These hold the screen cursor position and the form location at mouse-down; each move
        /// offsets the form by how far the cursor has travelled since then.
        /// </summary>
        private System.Drawing.Point lastCursor;
        private System.Drawing.Point lastForm;
        private bool isDragging = false;
        private bool gameStarted = false;  // 标记游戏是否已开始
        private BufferedGraphicsContext bufferedGraphicsContext;
        /// <summary>
        /// The off-screen buffer is sized to the panel; every Paint draws the whole board into it
        /// and copies it out in one step.
        /// </summary>
        private BufferedGraphics bufferedGraphics;
        /// <summary>
        /// Kept only so OnFormClosed can dispose the Graphics created for the buffer.
        /// </summary>
        private Graphics panelGraphics;
        private Label scoreLabel;
        private Label highScoreLabel;
        private Label gameOverLabel;
        private Button restartButton;
        private Panel gamePanel;
        private CheckBox easyModeCheckBox;
        private Button closeButton;
        private ComboBox speedComboBox;
        private Label speedLabel;

        public GameForm()
        {
            // The controls must exist before InitializeGame, which sizes the buffer from
            // gamePanel.
            InitializeComponents();
            InitializeGame();
        }

        private void InitializeComponents()
        {
            // 设置全局背景色
            this.Text = "";

            // The 400-pixel panel at y=50 ends at y=450, leaving the strip below it for the
            // options at y=460.
            Size = new Size(450, 530);  // 进一步调整窗口大小
            FormBorderStyle = FormBorderStyle.None;
            MaximizeBox = false;
            StartPosition = FormStartPosition.CenterScreen;
            BackColor = Color.FromArgb(40, 40, 40);
            // 初始化分数标签
            scoreLabel = new Label
            {
                Text = "Score: 0",
                Location = new System.Drawing.Point(10, 10),
                Size = new Size(100, 30),
                Font = new Font("Arial", 12, FontStyle.Bold),
                ForeColor = Color.White,
            };
            // 初始化最高分标签
            highScoreLabel = new Label
            {
                Text = "High Score: 0",
                Location = new System.Drawing.Point((ClientSize.Width - 150) / 2, 10),
                Size = new Size(150, 30),
                Font = new Font("Arial", 12, FontStyle.Bold),
                ForeColor = Color.Gold,
                TextAlign = ContentAlignment.MiddleCenter
            };
            // 简单模式复选框
            easyModeCheckBox = new CheckBox
            {
                Text = "Easy Mode",
                Location = new System.Drawing.Point(20, 460),
                Size = new Size(100, 25),
                Font = new Font("Arial", 10),
                ForeColor = Color.Cyan,
                Checked = false
            };
            // 速度标签
            speedLabel = new Label
            {
                Text = "Speed:",
                Location = new System.Drawing.Point(140, 460), // Easy Mode右侧
                Size = new Size(50, 25),
                Font = new Font("Arial", 10),
                ForeColor = Color.White
            };
            // 速度选择下拉框
            speedComboBox = new ComboBox
            {
                Location = new System.Drawing.Point(195, 460), // 速度标签右侧
                Size = new Size(80, 25),
                Font = new Font("Arial", 10),
                DropDownStyle = ComboBoxStyle.DropDownList
            };
            // 添加速度选项
            speedComboBox.Items.AddRange(new object[] { "Low", "Medium", "High" });
            // Index 1 maps to GameSettings.InitialSpeed in UpdateGameSpeed, so the first game runs
            // at the chosen speed.
            speedComboBox.SelectedIndex = 1; // 默认中等速度
            // 添加选择变化事件
            speedComboBox.SelectedIndexChanged += SpeedComboBox_SelectedIndexChanged;
            // 添加复选框状态变化事件
            easyModeCheckBox.CheckedChanged += EasyModeCheckBox_CheckedChanged;
            // 创建关闭按钮并美化
            closeButton = new Button
            {
                Text = "✕",
                Size = new Size(25, 25),
                Location = new System.Drawing.Point(ClientSize.Width - 30, 5),
                Font = new Font("Arial", 12, FontStyle.Bold),
                ForeColor = Color.White,
                BackColor = Color.FromArgb(40, 40, 40),  // 与窗口背景一致
                FlatStyle = FlatStyle.Flat,
                Cursor = Cursors.Hand
            };
            // The hover and press colors equal the background, so the only hover cue is the text
            // turning red.
            closeButton.FlatAppearance.BorderSize = 0;
            closeButton.FlatAppearance.BorderColor = Color.FromArgb(40, 40, 40);
            closeButton.FlatAppearance.MouseOverBackColor = Color.FromArgb(40, 40, 40);
            closeButton.FlatAppearance.MouseDownBackColor = Color.FromArgb(40, 40, 40);
            closeButton.MouseEnter += (s, e) => closeButton.ForeColor = Color.Red; // 悬停时变红
            closeButton.MouseLeave += (s, e) => closeButton.ForeColor = Color.White; // 离开时恢复白色
                                                                                     // 绑定关闭事件
            closeButton.Click += CloseButton_Click;

            // 初始化游戏面板（调整位置）
            gamePanel = new Panel
            {
                Location = new System.Drawing.Point(20, 50),  // 调整面板起始位置
                Size = new Size(GameSettings.BoardWidth * GameSettings.CellSize,
                               GameSettings.BoardHeight * GameSettings.CellSize),
                BackColor = Color.Black,
            };

            // Its location is set after construction because it needs the label's Width: on the
            // 400×400 panel it sits at ((400-250)/2, (400-50)/2-30) = (75,145).
            gameOverLabel = new Label
            {
                Text = "GAME OVER",
                Size = new Size(250, 50), // 固定尺寸
                Font = new Font("Arial", 24, FontStyle.Bold),
                ForeColor = Color.Red,
                BackColor = Color.Transparent, // 透明背景
                TextAlign = ContentAlignment.MiddleCenter, // 文字居中
                Visible = false,
                AutoSize = false // 禁用自动调整大小
            };
            // 计算Game Over居中位置
            gameOverLabel.Location = new System.Drawing.Point(
                (gamePanel.Width - gameOverLabel.Width) / 2,
                (gamePanel.Height - gameOverLabel.Height) / 2 - 30 // 上移一点给按钮留空间
            );

            // The same centering puts the button at ((400-100)/2, (400-40)/2+30) = (150,210),
            // below the label; it starts visible as the Start button.
            restartButton = new Button
            {
                Text = "Start",
                Size = new Size(100, 40),
                Font = new Font("Arial", 12, FontStyle.Bold),
                BackColor = Color.LimeGreen,
                ForeColor = Color.White,
                FlatStyle = FlatStyle.Flat,
                Visible = true,  // 初始显示，方便开始游戏
            };
            // 计算Restart按钮居中位置
            restartButton.Location = new System.Drawing.Point(
                (gamePanel.Width - restartButton.Width) / 2,
                (gamePanel.Height - restartButton.Height) / 2 + 30 // 下移一点
            );
            // Start and Restart share this handler; RestartGame relabels the button the first time
            // it runs.
            restartButton.Click += RestartButton_Click;

            // 将控件添加到gamePanel
            gamePanel.Controls.Add(gameOverLabel);
            // As children of the panel, these controls sit over whatever the board paints there.
            gamePanel.Controls.Add(restartButton);

            // 绑定事件
            gamePanel.Paint += GamePanel_Paint;

            // 添加控件到窗体
            Controls.Add(scoreLabel);
            Controls.Add(highScoreLabel);
            Controls.Add(closeButton);
            Controls.Add(gamePanel);
            Controls.Add(easyModeCheckBox); // 添加复选框到窗体
                                            // 添加速度控件到窗体
            Controls.Add(speedLabel);
            Controls.Add(speedComboBox);

            // 绑定键盘事件
            KeyDown += GameForm_KeyDown;
            // KeyPreview lets the form's KeyDown see WASD and Space even while a child control has
            // focus.
            KeyPreview = true;
            // 添加窗体自身的鼠标拖动事件
            this.MouseDown += GameForm_MouseDown;
            // Only the form's own surface is wired, so presses on the panel, labels or buttons do
            // not drag the window.
            this.MouseMove += GameForm_MouseMove;
            this.MouseUp += GameForm_MouseUp;


        }
        private void InitializeGame()
        {
            gameBoard = new GameBoard();

            // 配置双缓冲
            bufferedGraphicsContext = BufferedGraphicsManager.Current;
            // The buffer is allocated once, for the panel's size at startup; panelGraphics is
            // assigned inside the call so it can be disposed later.
            bufferedGraphics = bufferedGraphicsContext.Allocate(
                panelGraphics = gamePanel.CreateGraphics(),
                new Rectangle(0, 0, gamePanel.Width, gamePanel.Height)
            );

            gameTimer = new Timer();
            // The timer is created stopped and RestartGame starts it, so nothing moves until Start
            // is clicked.
            gameTimer.Interval = GameSettings.InitialSpeed;
            gameTimer.Tick += GameTimer_Tick;

            Focus();
            // 确保Start按钮在面板上方
            restartButton.BringToFront();
        }

        private void GameTimer_Tick(object sender, EventArgs e)
        {
            // The board steps first, then the labels update and a repaint is requested; on game
            // over the timer stops, so the final frame stays on screen.
            gameBoard.Update();
            UpdateUI();
            gamePanel.Invalidate(); // 触发重绘
            if (gameBoard.IsGameOver)
            {
                gameTimer.Stop();
                ShowGameOver();
            }
        }

        private void GamePanel_Paint(object sender, PaintEventArgs e)
        {
            // 使用双缓冲绘制
            gameBoard.Draw(bufferedGraphics.Graphics);
            // The board clears to black before drawing, so nothing from the previous frame
            // survives in the buffer.
            bufferedGraphics.Render(e.Graphics);
        }

        private void GameForm_KeyDown(object sender, KeyEventArgs e)
        {
            // Once the game is over only Space passes. Before the first Start, IsGameOver is
            // false, so Space does nothing and steering keys queue turns that Restart later
            // clears.
            if (gameBoard.IsGameOver && e.KeyCode != Keys.Space) return;

            switch (e.KeyCode)
            {
                case Keys.Up:
                case Keys.W:
                    gameBoard.SetSnakeDirection(Direction.Up);
                    break;
                case Keys.Down:
                case Keys.S:
                    gameBoard.SetSnakeDirection(Direction.Down);
                    break;
                case Keys.Left:
                case Keys.A:
                    gameBoard.SetSnakeDirection(Direction.Left);
                    break;
                case Keys.Right:
                case Keys.D:
                    gameBoard.SetSnakeDirection(Direction.Right);
                    break;
                case Keys.Space:
                    if (gameBoard.IsGameOver)
                    {
                        RestartGame();
                    }
                    break;
            }
        }

        private void UpdateUI()
        {
            scoreLabel.Text = $"Score: {gameBoard.Score}";
            // HighScore changes only when a game ends, so this label only changes after a game is
            // over.
            highScoreLabel.Text = $"High Score: {gameBoard.HighScore}";


        }

        private void ShowGameOver()
        {
            gameOverLabel.Visible = true;
            restartButton.Visible = true;
            // 确保元素在前景绘制
            gameOverLabel.BringToFront();
            restartButton.BringToFront();
        }

        private void RestartButton_Click(object sender, EventArgs e)
        {
            RestartGame();
        }

        private void CloseButton_Click(object sender, EventArgs e)
        {
            // 退出应用程序
            this.Close();
        }

        private void GameForm_MouseDown(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left)
            {
                isDragging = true;
                lastCursor = Cursor.Position;
                lastForm = this.Location;
            }
        }
        private void GameForm_MouseMove(object sender, MouseEventArgs e)
        {
            if (isDragging)
            {
                // Cursor.Position and Location are both screen coordinates. For example, with the
                // form at (100,100), a press at (300,120) and the cursor now at (350,130), the
                // form moves to (150,110).
                this.Location = new System.Drawing.Point(lastForm.X + (Cursor.Position.X - lastCursor.X),
                                         lastForm.Y + (Cursor.Position.Y - lastCursor.Y));
            }
        }

        private void GameForm_MouseUp(object sender, MouseEventArgs e)
        {
            // Releasing any mouse button ends dragging, not just the left one.
            isDragging = false;
        }



        // 简单模式复选框状态变化
        private void EasyModeCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            // This takes effect on the next Update, because the branch is chosen on each tick;
            // later key presses also go to the matching setter.
            gameBoard.EasyMode = easyModeCheckBox.Checked;
            // 更新游戏速度
            UpdateGameSpeed();
            // 确保窗口获得焦点以接收键盘事件
            this.Focus();
        }
        // 速度选择变化事件
        private void SpeedComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            UpdateGameSpeed();
            // 确保窗口获得焦点以接收键盘事件
            this.Focus();
        }
        private void UpdateGameSpeed()
        {
            // Low is 200 ms, Medium 150 and High 100, plus 50 in easy mode; for example, High with
            // easy mode gives 150 ms per step. A larger interval means a slower snake, and with no
            // selection the default of 150 stays.
            int baseSpeed = GameSettings.InitialSpeed; // 默认中等速度

            switch (speedComboBox.SelectedIndex)
            {
                case 0: // Low
                    baseSpeed = 200;
                    break;
                case 1: // Medium
                    baseSpeed = GameSettings.InitialSpeed;
                    break;
                case 2: // High
                    baseSpeed = 100;
                    break;
            }

            // 如果启用简单模式，降低速度
            if (easyModeCheckBox.Checked)
            {
                baseSpeed += 50;
            }

            gameTimer.Interval = baseSpeed;
        }
        private void RestartGame()
        {
            // 如果是第一次开始游戏，设置gameStarted为true
            if (!gameStarted)
            {
                // Runs only on the first call, so the Start label changes to Restart once.
                gameStarted = true;
                restartButton.Text = "Restart"; // 开始后按钮文本改为Restart
            }

            // The board is reset before the timer starts, so the first tick moves the fresh snake;
            // UpdateUI and Invalidate show the zero score and the new board at once.
            gameBoard.Restart();
            gameOverLabel.Visible = false;
            restartButton.Visible = false;
            gameTimer.Start();
            UpdateUI();
            gamePanel.Invalidate();
        }

        protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
        {
            // 处理方向键的特殊情况，确保按键事件被正确捕获
            if (!gameBoard.IsGameOver)
            {
                // Arrows are handled here before a focused control such as the speed list can use
                // them, and returning true means KeyDown never sees them. keyData includes
                // modifiers, so Shift+Up falls through.
                switch (keyData)
                {
                    case Keys.Up:
                        gameBoard.SetSnakeDirection(Direction.Up);
                        return true;
                    case Keys.Down:
                        gameBoard.SetSnakeDirection(Direction.Down);
                        return true;
                    case Keys.Left:
                        gameBoard.SetSnakeDirection(Direction.Left);
                        return true;
                    case Keys.Right:
                        gameBoard.SetSnakeDirection(Direction.Right);
                        return true;
                }
            }
            // After game over, arrows reach the base handling and then KeyDown, which ignores
            // them.
            return base.ProcessCmdKey(ref msg, keyData);
        }

        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            // Buffers, the panel's graphics and the timer are disposed after the base close
            // handling; the null-conditional calls tolerate a form that failed during setup.
            base.OnFormClosed(e);
            // 释放双缓冲资源
            bufferedGraphics?.Dispose();
            panelGraphics?.Dispose();
            gameTimer?.Dispose();
        }
    }
}
