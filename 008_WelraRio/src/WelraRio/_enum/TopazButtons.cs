namespace WelraRio._enum
{
    /// <summary>
    /// The Topaz pad's LCD hotspot numbers, as TopazPad.SetLCD adds them.
    /// </summary>
    public enum TopazButtons
    {
        Save = 1,
        Clear = 2,
        Next = 3
    }
}
