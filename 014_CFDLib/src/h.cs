/// <summary>
/// Stands in for the class that hands out the library's hidden strings. It gives back the
/// number it is asked for, as text, and nothing else.
/// </summary>
internal static class h
{
    public static string a(int n)
    {
        return n.ToString();
    }
}
