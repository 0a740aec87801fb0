/// <summary>
/// Hands control at start-up straight to the Small Basic program's _Main routine.
/// </summary>
internal static class Start
{
    private static void Main()
    {
        _SmallBasicProgram._Main();
    }
}
