/*
 * Gives one process-wide logger with Info, Error, Debug and Warn methods, each passing the message
 * to a LoggerNative with the matching LogLevel. The single instance is created on first use of the
 * class. Its constructor builds a LoggerNative with the default configuration, which opens the log
 * file, and then rotates the file if it is already over the size limit.
 */
namespace SATProcessCore.Infraestructure.Logger
{
    public sealed class CustomLogger : ILogger
    {
        private readonly LoggerNative _logger;

        public static CustomLogger Instance { get; } = new CustomLogger();

        private CustomLogger()
        {
            this._logger = new LoggerNative();
            this._logger.RotateLogFile();
        }

        public void Info(string message)
        {
            this._logger.Log(message, LogLevel.Info);
        }

        public void Error(string message)
        {
            this._logger.Log(message, LogLevel.Error);
        }

        public void Debug(string message)
        {
            this._logger.Log(message, LogLevel.Debug);
        }

        public void Warn(string message)
        {
            this._logger.Log(message, LogLevel.Warning);
        }
    }
}
