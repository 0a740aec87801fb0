// Stand-in for the renderer of Microsoft's Small Basic library (not served by any registry), written
// from the calls in src/_SmallBasicProgram.cs: a plain Windows Forms window, run on a thread of its
// own, that draws the shapes and holds the buttons, while the program's thread sleeps in
// Program.Delay.
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Threading;
using System.Windows.Forms;

namespace Microsoft.SmallBasic.Library
{
    /// <summary>One drawn shape; its colours, font and size are fixed when it is made.</summary>
    internal sealed class Shape
    {
        public string Name, Kind;
        public float X, Y, Width, Height;
        public Color Brush, Pen;
        public Font Font;
        public string Text;
        public Image Image;
        public int Opacity = 100;
    }

    internal sealed class Canvas : Form
    {
        /// <summary>Shapes in the order they were made, which is the order they are drawn in.</summary>
        internal readonly List<Shape> Shapes = new List<Shape>();
        internal string LastKey = "";
        private int made;

        public Canvas()
        {
            DoubleBuffered = true;
            KeyPreview = true;
            BackColor = Color.White;
            StartPosition = FormStartPosition.CenterScreen;
        }

        internal string NewName(string kind) => kind + ++made;

        internal Shape Find(Primitive name) => Shapes.Find(shape => shape.Name == name.ToString());

        protected override void OnKeyDown(KeyEventArgs e)
        {
            LastKey = e.KeyCode.ToString();
            base.OnKeyDown(e);
        }

        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            base.OnFormClosed(e);
            Program.End();
        }

        private static Color Faded(Color color, int opacity) => Color.FromArgb(color.A * opacity / 100, color);

        protected override void OnPaint(PaintEventArgs e)
        {
            foreach (var shape in Shapes)
            {
                using (var brush = new SolidBrush(Faded(shape.Brush, shape.Opacity)))
                using (var pen = new Pen(Faded(shape.Pen, shape.Opacity)))
                {
                    switch (shape.Kind)
                    {
                        case "Rectangle":
                            e.Graphics.FillRectangle(brush, shape.X, shape.Y, shape.Width, shape.Height);
                            e.Graphics.DrawRectangle(pen, shape.X, shape.Y, shape.Width, shape.Height);
                            break;
                        case "Ellipse":
                            e.Graphics.FillEllipse(brush, shape.X, shape.Y, shape.Width, shape.Height);
                            e.Graphics.DrawEllipse(pen, shape.X, shape.Y, shape.Width, shape.Height);
                            break;
                        case "Text":
                            e.Graphics.DrawString(shape.Text, shape.Font, brush, shape.X, shape.Y);
                            break;
                        case "Image":
                            e.Graphics.DrawImage(shape.Image, shape.X, shape.Y, shape.Width, shape.Height);
                            break;
                    }
                }
            }
        }
    }

    public static class GraphicsWindow
    {
        private static readonly object opening = new object();
        private static Canvas window;
        private static Thread thread;

        /// <summary>Opens the window on first use and runs the action on the window's thread.</summary>
        internal static T On<T>(System.Func<Canvas, T> action)
        {
            lock (opening)
            {
                if (window == null)
                {
                    var ready = new ManualResetEvent(false);
                    thread = new Thread(() =>
                    {
                        var canvas = new Canvas();
                        _ = canvas.Handle;
                        window = canvas;
                        ready.Set();
                        Application.Run(canvas);
                    });
                    thread.IsBackground = true;
                    thread.SetApartmentState(ApartmentState.STA);
                    thread.Start();
                    ready.WaitOne();
                }
            }
            return (T)window.Invoke(action, window);
        }

        internal static void Redraw(System.Action<Canvas> change) => On(canvas =>
        {
            change(canvas);
            canvas.Invalidate();
            return 0;
        });

        internal static void WaitUntilClosed() => thread?.Join();

        public static Primitive Width
        {
            get => On(canvas => canvas.ClientSize.Width);
            set => Redraw(canvas => canvas.ClientSize = new Size((int)value.Number, canvas.ClientSize.Height));
        }

        public static Primitive Height
        {
            // This stub has only a setter, while Small Basic's GraphicsWindow.Height can also be
            // read, so code that reads the height does not compile against it.
            set => Redraw(canvas => canvas.ClientSize = new Size(canvas.ClientSize.Width, (int)value.Number));
        }

        public static Primitive Title
        {
            set => Redraw(canvas => canvas.Text = value.ToString());
        }

        public static Primitive BrushColor { get; set; } = "Black";

        public static Primitive PenColor { get; set; } = "Black";

        public static Primitive FontName { get; set; } = "Arial";

        /// <summary>In pixels.</summary>
        public static Primitive FontSize { get; set; } = 12;

        /// <summary>The name of the last key pressed in the window, such as "W".</summary>
        public static Primitive LastKey => On(canvas => canvas.LastKey);

        public static void ShowMessage(Primitive text, Primitive title) =>
            On(canvas => MessageBox.Show(canvas, text.ToString(), title.ToString()));

        internal static Color ToColor(Primitive name) => ColorTranslator.FromHtml(name.ToString());

        internal static Font CurrentFont => new Font(FontName.ToString(), (float)FontSize.Number, GraphicsUnit.Pixel);
    }

    public static class Shapes
    {
        private static Primitive Add(string kind, Primitive width, Primitive height, string text = null, Image image = null)
        {
            var shape = new Shape
            {
                Kind = kind,
                Width = (float)width.Number,
                Height = (float)height.Number,
                Brush = GraphicsWindow.ToColor(GraphicsWindow.BrushColor),
                Pen = GraphicsWindow.ToColor(GraphicsWindow.PenColor),
                Font = text == null ? null : GraphicsWindow.CurrentFont,
                Text = text,
                Image = image,
            };
            GraphicsWindow.Redraw(canvas =>
            {
                shape.Name = canvas.NewName(kind);
                canvas.Shapes.Add(shape);
            });
            return shape.Name;
        }

        public static Primitive AddRectangle(Primitive width, Primitive height) => Add("Rectangle", width, height);

        public static Primitive AddEllipse(Primitive width, Primitive height) => Add("Ellipse", width, height);

        public static Primitive AddText(Primitive text) => Add("Text", 0, 0, text.ToString());

        /// <summary>Takes a path with either kind of slash.</summary>
        public static Primitive AddImage(Primitive imageName)
        {
            // This stub loads only from a file path, while Small Basic's Shapes.AddImage also
            // takes a web address or a name loaded through ImageList.
            var image = Image.FromFile(imageName.ToString().Replace('\\', Path.DirectorySeparatorChar));
            return Add("Image", image.Width, image.Height, null, image);
        }

        public static void Move(Primitive shapeName, Primitive x, Primitive y) => GraphicsWindow.Redraw(canvas =>
        {
            if (canvas.Find(shapeName) is Shape shape)
            {
                shape.X = (float)x.Number;
                shape.Y = (float)y.Number;
            }
        });

        public static void Remove(Primitive shapeName) => GraphicsWindow.Redraw(canvas => canvas.Shapes.Remove(canvas.Find(shapeName)));

        /// <summary>Opacity from 0 (unseen) to 100 (solid).</summary>
        public static void SetOpacity(Primitive shapeName, Primitive level) => GraphicsWindow.Redraw(canvas =>
        {
            if (canvas.Find(shapeName) is Shape shape)
            {
                shape.Opacity = (int)level.Number;
            }
        });
    }

    public static class Controls
    {
        public static Primitive AddButton(Primitive caption, Primitive left, Primitive top)
        {
            var font = GraphicsWindow.CurrentFont;
            return GraphicsWindow.On(canvas =>
            {
                var button = new Button
                {
                    Name = canvas.NewName("Button"),
                    Text = caption.ToString(),
                    Font = font,
                    AutoSize = true,
                    Location = new Point((int)left.Number, (int)top.Number),
                };
                canvas.Controls.Add(button);
                return button.Name;
            });
        }

        public static void SetButtonCaption(Primitive buttonName, Primitive caption) =>
            GraphicsWindow.On(canvas => canvas.Controls[buttonName.ToString()].Text = caption.ToString());
    }
}
