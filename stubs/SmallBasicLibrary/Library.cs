// Stand-in for Microsoft's Small Basic library (not served by any registry), written from the calls
// in src/_SmallBasicProgram.cs: Math, Array and Program do the real work; TextWindow has no window
// of its own here; Sound is a device and plays nothing.
using System;
using System.Threading;

namespace Microsoft.SmallBasic.Library
{
    public static class Math
    {
        private static readonly Random random = new Random();

        public static Primitive Remainder(Primitive dividend, Primitive divisor) => dividend.Number % divisor.Number;

        /// <summary>A whole number from 1 to maxNumber.</summary>
        public static Primitive GetRandomNumber(Primitive maxNumber) => random.Next(1, (int)maxNumber.Number + 1);
    }

    public static class Array
    {
        public static Primitive GetItemCount(Primitive array) => array.Count;
    }

    public static class Program
    {
        /// <summary>The program's own folder, without a closing separator.</summary>
        public static Primitive Directory => AppDomain.CurrentDomain.BaseDirectory.TrimEnd('/', '\\');

        public static void Delay(Primitive milliseconds) => Thread.Sleep((int)milliseconds.Number);

        public static void End() => Environment.Exit(0);
    }

    public static class TextWindow
    {
        /// <summary>The program never opens a text window, so there is nothing to wait for.</summary>
        public static void PauseIfVisible()
        {
        }
    }

    /// <summary>Stand-in for the sound device: plays nothing.</summary>
    public static class Sound
    {
        public static void Play(Primitive filePath)
        {
        }

        public static void Stop(Primitive filePath)
        {
        }
    }
}

namespace Microsoft.SmallBasic.Library.Internal
{
    public static class SmallBasicApplication
    {
        /// <summary>Nothing to prepare: the graphics window opens when it is first used.</summary>
        public static void BeginProgram()
        {
        }

        /// <summary>Keeps the graphics window open until it is closed.</summary>
        public static void EndProgram() => GraphicsWindow.WaitUntilClosed();
    }
}
