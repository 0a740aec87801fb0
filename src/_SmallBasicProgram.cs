/*
 * Runs a Small Basic snake game on a 10 by 10 grid drawn below a 50-pixel header. _Main sets up
 * the window, the score button and a four-cell snake, then loops forever. Each pass plays a sound,
 * waits a delay that shrinks as the score grows, checks for self-collision, walls and apples, then
 * moves and redraws the snake. All state lives in shared static fields, so the subroutines depend
 * on the order _Main calls them. The game ends only through Program.End, either in the loop's wall
 * branch or in checkhit.
 */
using Microsoft.SmallBasic.Library;
using Microsoft.SmallBasic.Library.Internal;

/// <summary>
/// Represents the _SmallBasicProgram class.
/// </summary>
internal sealed class _SmallBasicProgram
{
	private static Primitive scorelabel;
	private static Primitive update;
	private static Primitive snak;
	private static Primitive score;
	private static Primitive bugs;
	private static Primitive scoretext;
	private static Primitive blockwidth;
	/// <summary>
	/// Holds the snake as a 1-based array of cells, each a two-element array with [1] as column and
	/// [2] as row. Both run 1..10 on the board, and entry 1 is the head.
	/// </summary>
	private static Primitive snakepos;
	private static Primitive j;
	private static Primitive i;
	private static Primitive newshape;
	/// <summary>
	/// foodx and foody are 0-based (0..9), one less than the matching snakepos coordinates.
	/// </summary>
	private static Primitive food;
	private static Primitive foodx;
	private static Primitive foody;
	private static Primitive snakebod;
	private static Primitive snakehead;
	private static Primitive snakeeye;
	private static Primitive snakeeye2;
	private static Primitive snakeeye3;
	/// <summary>
	/// Set to "True" or "False" by hitswall and compared as text in the main loop.
	/// </summary>
	private static Primitive wall;
	private static Primitive len;

	/// <summary>
	/// Defines the entry point of the application.
	/// </summary>
	internal static void _Main()
	{
		SmallBasicApplication.BeginProgram();
		GraphicsWindow.Width = 450;
		GraphicsWindow.Height = 500;
		GraphicsWindow.FontName = "Courier New";
		GraphicsWindow.BrushColor = "black";
		GraphicsWindow.FontSize = 35;
		scorelabel = Shapes.AddText("Score: ");
		GraphicsWindow.FontName = "Courier New";
		GraphicsWindow.BrushColor = "black";
		GraphicsWindow.FontSize = 15;
		update = Shapes.AddText("(now  with  cool  music!)");
		Shapes.Move(update, 200, 20);
		snak = Shapes.AddText("fun snake game :)");
		Shapes.Move(snak, 250, 5);
		score = 0;
		bugs = 0;
		GraphicsWindow.FontSize = 20;
		scoretext = Controls.AddButton(score, 127, 5.5);
		// The window is 450 wide, so each cell is 45 pixels square.
		blockwidth = GraphicsWindow.Width / 10;
		GraphicsWindow.Title = "SNAKE GAMES !!";
		// SetArrayValue returns the updated array. The inner call sets one coordinate of a cell,
		// and the outer call stores that cell back into snakepos. These lines place the head at
		// (4,4), with the body at (3,4), (2,4) and (1,4), so the snake lies flat and faces right.
		snakepos = Primitive.SetArrayValue(Primitive.SetArrayValue(4, Primitive.GetArrayValue(snakepos, 1), 1), snakepos, 1);
		snakepos = Primitive.SetArrayValue(Primitive.SetArrayValue(4, Primitive.GetArrayValue(snakepos, 1), 2), snakepos, 1);
		snakepos = Primitive.SetArrayValue(Primitive.SetArrayValue(3, Primitive.GetArrayValue(snakepos, 2), 1), snakepos, 2);
		snakepos = Primitive.SetArrayValue(Primitive.SetArrayValue(4, Primitive.GetArrayValue(snakepos, 2), 2), snakepos, 2);
		snakepos = Primitive.SetArrayValue(Primitive.SetArrayValue(2, Primitive.GetArrayValue(snakepos, 3), 1), snakepos, 3);
		snakepos = Primitive.SetArrayValue(Primitive.SetArrayValue(4, Primitive.GetArrayValue(snakepos, 3), 2), snakepos, 3);
		snakepos = Primitive.SetArrayValue(Primitive.SetArrayValue(1, Primitive.GetArrayValue(snakepos, 4), 1), snakepos, 4);
		snakepos = Primitive.SetArrayValue(Primitive.SetArrayValue(4, Primitive.GetArrayValue(snakepos, 4), 2), snakepos, 4);
		// The board must be drawn first so that the food and snake shapes added after it appear on
		// top.
		createboard();
		createfood();
		drawsnake();
		while (Primitive.ConvertToBoolean("True"))
		{
			Sound.Play(Program.Directory + "\\eek.mp3");
			// The delay is 315 - 2*score while that stays above 65 ms. For example, score 10 gives
			// 295 ms, and from score 125 onward the delay is fixed at 65 ms.
			if (Primitive.ConvertToBoolean(score * 2 < 250))
			{
				Program.Delay(315 - (score * 2));
			}
			else
			{
				Program.Delay(65);
			}

			// The checks run on the position drawn last pass, before the move. A wall exit is
			// therefore caught one pass after the head leaves the grid.
			checkhit();
			hitswall();
			eatsapple();
			if (Primitive.ConvertToBoolean(wall == "True"))
			{
				Sound.Stop(Program.Directory + "\\eek.mp3");
				Sound.Stop(Program.Directory + "\\womp.mp3");
				Sound.Play(Program.Directory + "\\womp.mp3");
				GraphicsWindow.ShowMessage("You hit a wall!", "Game Over!");
				Program.End();
			}
			else
			{
				movesnake();
				drawsnake();
			}
		}

		TextWindow.PauseIfVisible();
		SmallBasicApplication.EndProgram();
	}

	/// <summary>
	/// Represents the createboard subroutine.
	/// </summary>
	internal static void createboard()
	{
		j = 0;
		while (Primitive.ConvertToBoolean(j <= 9))
		{
			i = 0;
			while (Primitive.ConvertToBoolean(i <= 9))
			{
				// A cell is lime when its column and row have the same parity, which gives a
				// checkerboard. For example, (0,0) is lime and (1,0) is green.
				if (Primitive.ConvertToBoolean(Math.Remainder(i, 2) == Math.Remainder(j, 2)))
				{
					GraphicsWindow.BrushColor = "lime";
				}
				else
				{
					GraphicsWindow.BrushColor = "green";
				}

				newshape = Shapes.AddRectangle(blockwidth, blockwidth);
				// The 50-pixel vertical offset leaves room for the score header. Every other shape
				// uses the same offset.
				Shapes.Move(newshape, (blockwidth * i), ((blockwidth * j) + 50));
				i = (i + 1);
			}

			j = (j + 1);
		}
	}

	/// <summary>
	/// Represents the createfood subroutine.
	/// </summary>
	internal static void createfood()
	{
		// Removes the previous apple image before a new one is placed.
		Shapes.Remove(food);
		GraphicsWindow.BrushColor = "red";
		GraphicsWindow.PenColor = "red";
		// GetRandomNumber(10) yields 1..10, so subtracting 1 gives a 0-based cell.
		foodx = (Math.GetRandomNumber(10) - 1);
		foody = (Math.GetRandomNumber(10) - 1);
		i = 1;
		// Compares the candidate against every snake cell, adding 1 to convert to the 1-based
		// grid. After each reroll, i resets to 1, so the scan restarts until no cell matches.
		while (Primitive.ConvertToBoolean(i <= Array.GetItemCount(snakepos)))
		{
			if (Primitive.ConvertToBoolean(Primitive.op_And(
						Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, i), 1) == (foodx + 1),
						Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, i), 2) == (foody + 1))))
			{
				foodx = (Math.GetRandomNumber(10) - 1);
				foody = (Math.GetRandomNumber(10) - 1);
				i = 1;
			}
			else
			{
				i = (i + 1);
			}
		}

		food = Shapes.AddImage(Program.Directory + "\\apple(1).png");
		Shapes.Move(food, (foodx * blockwidth), ((foody * blockwidth) + 50));
	}

	/// <summary>
	/// Represents the drawsnake subroutine.
	/// </summary>
	internal static void drawsnake()
	{
		GraphicsWindow.BrushColor = "blue";
		GraphicsWindow.PenColor = "blue";
		i = 1;
		// Body shape i is drawn at snakepos entry i+1, because entry 1 is the head and is drawn
		// separately below.
		while (Primitive.ConvertToBoolean(i <= (Array.GetItemCount(snakepos) - 1)))
		{
			Shapes.Remove(Primitive.GetArrayValue(snakebod, i));
			// Each segment is removed and recreated every frame. Its size of blockwidth-2 is
			// placed 1 pixel into the cell, leaving a thin gap between segments.
			snakebod = Primitive.SetArrayValue(Shapes.AddRectangle((blockwidth - 2), (blockwidth - 2)), snakebod, i);
			Shapes.Move(Primitive.GetArrayValue(snakebod, i), (((Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, (i + 1)), 1) - 1) * blockwidth) + 1), (((Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, (i + 1)), 2) - 1) * blockwidth) + 51));
			Shapes.SetOpacity(Primitive.GetArrayValue(snakebod, i), 70);
			i = (i + 1);
		}

		GraphicsWindow.BrushColor = "blue";
		GraphicsWindow.PenColor = "blue";
		Shapes.Remove(snakehead);
		snakehead = Shapes.AddRectangle(blockwidth, blockwidth);
		// The head fills the whole cell at full size and sits over the body at 70 opacity.
		Shapes.Move(snakehead, ((Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, 1), 1) - 1) * blockwidth), (((Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, 1), 2) - 1) * blockwidth) + 50));
		Shapes.SetOpacity(snakehead, 70);
		GraphicsWindow.BrushColor = "white";
		Shapes.Remove(snakeeye);
		// The white eye is 37 pixels wide and inset 4 pixels from the cell edge.
		snakeeye = Shapes.AddEllipse((blockwidth - 8), (blockwidth - 8));
		Shapes.Move(snakeeye, (((Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, 1), 1) - 1) * blockwidth) + 4), (((Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, 1), 2) - 1) * blockwidth) + 54));
		GraphicsWindow.PenColor = "white";
		GraphicsWindow.BrushColor = "black";
		// The two 10-pixel pupils sit side by side at y+67.5 while moving up or down. For any
		// other key they are stacked vertically at x+17.5, so the pupils follow the heading.
		if (Primitive.ConvertToBoolean(Primitive.op_Or(GraphicsWindow.LastKey == "W", GraphicsWindow.LastKey == "S")))
		{
			Shapes.Remove(snakeeye2);
			snakeeye2 = Shapes.AddEllipse((blockwidth - 35), (blockwidth - 35));
			Shapes.Move(snakeeye2, (((Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, 1), 1) - 1) * blockwidth) + 10), (((Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, 1), 2) - 1) * blockwidth) + 67.5));
			Shapes.Remove(snakeeye3);
			snakeeye3 = Shapes.AddEllipse((blockwidth - 35), (blockwidth - 35));
			Shapes.Move(snakeeye3, (((Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, 1), 1) - 1) * blockwidth) + 25), (((Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, 1), 2) - 1) * blockwidth) + 67.5));
		}
		else
		{
			Shapes.Remove(snakeeye2);
			snakeeye2 = Shapes.AddEllipse((blockwidth - 35), (blockwidth - 35));
			Shapes.Move(snakeeye2, (((Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, 1), 1) - 1) * blockwidth) + 17.5), (((Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, 1), 2) - 1) * blockwidth) + 60));
			Shapes.Remove(snakeeye3);
			snakeeye3 = Shapes.AddEllipse((blockwidth - 35), (blockwidth - 35));
			Shapes.Move(snakeeye3, (((Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, 1), 1) - 1) * blockwidth) + 17.5), (((Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, 1), 2) - 1) * blockwidth) + 75));
		}
	}

	/// <summary>
	/// Represents the movesnake subroutine.
	/// </summary>
	internal static void movesnake()
	{
		// Walks from the tail toward the head, copying each cell from the one ahead of it. Going
		// backward keeps each source cell unchanged until it has been copied.
		i = Array.GetItemCount(snakepos);
		while (Primitive.ConvertToBoolean(i >= 2))
		{
			snakepos = Primitive.SetArrayValue(Primitive.SetArrayValue(Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, (i - 1)), 1), Primitive.GetArrayValue(snakepos, i), 1), snakepos, i);
			snakepos = Primitive.SetArrayValue(Primitive.SetArrayValue(Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, (i - 1)), 2), Primitive.GetArrayValue(snakepos, i), 2), snakepos, i);
			i = (i + -1);
		}

		// Only W, S and A turn the head up, down or left. Any other last key, including none,
		// moves it right, which matches the starting heading.
		if (Primitive.ConvertToBoolean(GraphicsWindow.LastKey == "W"))
		{
			snakepos = Primitive.SetArrayValue(Primitive.SetArrayValue((Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, 1), 2) - 1), Primitive.GetArrayValue(snakepos, 1), 2), snakepos, 1);
		}
		else if (Primitive.ConvertToBoolean(GraphicsWindow.LastKey == "S"))
		{
			snakepos = Primitive.SetArrayValue(Primitive.SetArrayValue((Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, 1), 2) + 1), Primitive.GetArrayValue(snakepos, 1), 2), snakepos, 1);
		}
		else if (Primitive.ConvertToBoolean(GraphicsWindow.LastKey == "A"))
		{
			snakepos = Primitive.SetArrayValue(Primitive.SetArrayValue((Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, 1), 1) - 1), Primitive.GetArrayValue(snakepos, 1), 1), snakepos, 1);
		}
		else
		{
			snakepos = Primitive.SetArrayValue(Primitive.SetArrayValue((Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, 1), 1) + 1), Primitive.GetArrayValue(snakepos, 1), 1), snakepos, 1);
		}
	}

	/// <summary>
	/// Represents the hitswall subroutine.
	/// </summary>
	internal static void hitswall()
	{
		// The head is out of bounds when either coordinate leaves 1..10. For example, column 11
		// after moving right from column 10 sets wall.
		if (Primitive.ConvertToBoolean(Primitive.op_Or(
					Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, 1), 1) > 10,
					Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, 1), 1) < 1)))
		{
			wall = "True";
		}
		else if (Primitive.ConvertToBoolean(Primitive.op_Or(
					Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, 1), 2) > 10,
					Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, 1), 2) < 1)))
		{
			wall = "True";
		}
		else
		{
			wall = "False";
		}
	}

	/// <summary>
	/// Represents the eatsapple subroutine.
	/// </summary>
	internal static void eatsapple()
	{
		// Subtracts 1 from the head's 1-based cell to compare against the 0-based food
		// coordinates.
		if (Primitive.ConvertToBoolean(Primitive.op_And(
					(Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, 1), 1) - 1) == foodx,
					(Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, 1), 2) - 1) == foody)))
		{
			score = (score + 1);
			// Every tenth apple (score 10, 20, and so on) plays a different sound instead of the
			// crunch.
			if (Primitive.ConvertToBoolean(Math.Remainder(score, 10) != 0))
			{
				Sound.Stop(Program.Directory + "\\crunch.mp3");
				Sound.Play(Program.Directory + "\\crunch.mp3");
				Shapes.Remove(food);
			}
			else
			{
				Sound.Stop(Program.Directory + "\\yay.mp3");
				Sound.Play(Program.Directory + "\\yay.mp3");
			}

			Controls.SetButtonCaption(scoretext, score);
			// Appends a new tail cell one column right of the current last cell. The next
			// movesnake shift overwrites it with the old tail position, so the snake grows by one
			// segment.
			len = Array.GetItemCount(snakepos);
			snakepos = Primitive.SetArrayValue(Primitive.SetArrayValue((Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, len), 1) + 1), Primitive.GetArrayValue(snakepos, (len + 1)), 1), snakepos, (len + 1));
			snakepos = Primitive.SetArrayValue(Primitive.SetArrayValue(Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, len), 2), Primitive.GetArrayValue(snakepos, (len + 1)), 2), snakepos, (len + 1));
			// Runs after the snake grows, so the new apple also avoids the appended cell.
			createfood();
		}
	}

	/// <summary>
	/// Represents the checkhit subroutine.
	/// </summary>
	internal static void checkhit()
	{
		// Compares each cell from index 2 onward against the head. A match shows a crash sound and
		// message, then ends the program.
		i = 2;
		while (Primitive.ConvertToBoolean(i <= (Array.GetItemCount(snakepos) + 1)))
		{
			if (Primitive.ConvertToBoolean(Primitive.op_And(
						Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, i), 1) == Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, 1), 1),
						Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, i), 2) == Primitive.GetArrayValue(Primitive.GetArrayValue(snakepos, 1), 2))))
			{
				Sound.Stop(Program.Directory + "\\eek.mp3");
				Sound.Stop(Program.Directory + "\\womp.mp3");
				Sound.Play(Program.Directory + "\\womp.mp3");
				GraphicsWindow.ShowMessage("You crashed into yourself!", "Game Over!");
				Program.End();
			}

			i = (i + 1);
		}
	}
}
