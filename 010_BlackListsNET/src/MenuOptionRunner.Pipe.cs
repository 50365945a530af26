/// <summary>
/// The other piece of MenuOptionRunner: how it is made with its option key, and the installer's
/// progress handed on to the main program through the pipe.
/// </summary>
public sealed partial class MenuOptionRunner
{
    public MenuOptionRunner(string OptionKeys) : base(OptionKeys)
    {
    }

    private void OnProgressPercent(int Percent)
    {
        this.WriteProgress(Percent);
    }
}
