/// <summary>
/// The program's hidden strings (LocalizedText.a(n), LocalizedText.GetString(n), Ra.a(n)). Their text is not in the first
/// commit: each call gives back its number.
/// </summary>
internal static class LocalizedText
{
    internal static string a(int n) { return n.ToString(); }

    internal static string GetString(int n) { return n.ToString(); }
}

internal static class Ra
{
    internal static string a(int n) { return n.ToString(); }
}
