namespace TelmeVia
{
    /// <summary>
    /// Price list of a movement line.
    /// </summary>
    public class Cenik
    {
    }
}
