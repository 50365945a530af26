/// <summary>
/// Defines a logging sink that records one message at one of four severity levels.
/// </summary>
public interface ILoggerNative
{
    void Log(string message, LogLevel level);
}

public enum LogLevel {
    Info,
    Debug,
    Warning,
    Error
}
