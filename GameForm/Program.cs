/*
 * Runs the game's form as the main window of a Windows Forms message loop.
 */
using System;
using System.Windows.Forms;

namespace SnakeGame
{
    internal static class Program
    {
        [STAThread]
        private static void Main()
        {
            Application.Run(new GameForm());
        }
    }
}
