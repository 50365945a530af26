using System;
using System.IO;

namespace SATProcessCore.Infraestructure.Logger
{
    /// <summary>
    /// Writes log lines to the console and, when enabled, appends them to a file. A rotation step
    /// archives the file once it grows past the configured size. The public constructor opens the
    /// file from a given or default LoggerConfiguration. The static Instance uses a private
    /// constructor that turns file output off and sets no configuration. Errors in file handling
    /// are printed to the console and never thrown to callers.
    /// </summary>
    public sealed class LoggerNative : ILoggerNative, IDisposable
    {
        private readonly LoggerConfiguration configuration;
        private StreamWriter logWriter;
        /// <summary>
        /// Starts true and is cleared only by the private constructor, so only the static Instance
        /// logs to the console alone.
        /// </summary>
        private bool writeToLogFile = true;

        /// <summary>
        /// Leaves configuration null and opens no file; it serves only the static Instance below.
        /// </summary>
        private LoggerNative()
        {
            this.writeToLogFile = false;
        }

        /// <summary>
        /// Passing null, or nothing, uses a new default LoggerConfiguration. The file is opened
        /// immediately in append mode.
        /// </summary>
        public LoggerNative(LoggerConfiguration configuration = null)
        {
            if (configuration == null)
            {
                this.configuration = new LoggerConfiguration();
            }
            else
            {
                this.configuration = configuration;
            }

            InitializeLogFile();
        }

        private static readonly LoggerNative instance = new LoggerNative();

        public static LoggerNative Instance
        {
            get
            {
                return instance;
            }
        }

        /// <summary>
        /// Each line has the form "timestamp [Level]: message", with the timestamp formatted by the
        /// current culture. The console always gets the line. The file gets it only when file
        /// output is on and a writer exists. AutoFlush sends each line to disk at once. A write
        /// failure is reported on the console and the message is not retried.
        /// </summary>
        public void Log(string message, LogLevel level)
        {
            string logMessage = $"{DateTime.Now} [{level}]: {message}";
            Console.WriteLine(logMessage);

            if (this.writeToLogFile && this.logWriter != null)
            {
                try
                {
                    this.logWriter.WriteLine(logMessage);
                }
                catch (Exception ex)
                {
                    this.LogError(ex, "Error writing to log file: " + ex.Message);
                }
            }
        }

        public void Dispose()
        {
            this.CloseLogFile();
        }

        /// <summary>
        /// Rotates only when the file exists and is larger than MaxFileSizeBytes. For example,
        /// "service.log" is moved to "service_yyyyMMdd_HHmmss.log" with the current time, and a
        /// fresh "service.log" is opened. The archive name has no directory part, so it is resolved
        /// against the current working directory. Any failure is printed to the console, and the
        /// previous writer state remains.
        /// </summary>
        public void RotateLogFile()
        {
            try
            {
                FileInfo logFileInfo = new FileInfo(this.configuration.LogFileName);

                if (logFileInfo.Exists && logFileInfo.Length > this.configuration.MaxFileSizeBytes)
                {
                    // Move the current log file to an archive
                    string archivePath = DateTime.Now.ToString("yyyyMMdd_HHmmss");
                    string archiveFilePath = Path.GetFileNameWithoutExtension(this.configuration.LogFileName)
                                             + "_" + archivePath + Path.GetExtension(this.configuration.LogFileName);

                    // The writer holds the file open, so it must be closed before File.Move can
                    // rename the file.
                    this.CloseLogFile();

                    File.Move(this.configuration.LogFileName, archiveFilePath);

                    // Create a new log file
                    this.InitializeLogFile();
                }
            }
            catch (Exception ex)
            {
                this.LogError(ex, "Error rotating log file: " + ex.Message);
            }
        }

        /// <summary>
        /// append: true keeps existing content, so restarting the process continues the same file
        /// until rotation.
        /// </summary>
        private void InitializeLogFile()
        {
            try
            {
                logWriter = new StreamWriter(this.configuration.LogFileName, append: true);
                logWriter.AutoFlush = true;
            }
            catch (Exception ex)
            {
                this.LogError(ex, "Error opening log file: " + ex.Message);
            }
        }

        /// <summary>
        /// logWriter keeps its closed instance after this, so a Log call after Dispose fails on
        /// write and only reports that on the console.
        /// </summary>
        private void CloseLogFile()
        {
            if (this.logWriter != null)
            {
                try
                {
                    this.logWriter.Close();
                    this.logWriter.Dispose();
                }
                catch (Exception ex)
                {
                    this.LogError(ex, "Error closing log file: " + ex.Message);
                }
            }
        }

        /// <summary>
        /// Prints the exception's type, message and stack trace to the console.
        /// </summary>
        private void LogError(Exception ex, string errorMessage)
        {
            Console.WriteLine("Error: " + ex.GetType().Name);
            Console.WriteLine("Message: " + ex.Message);
            Console.WriteLine("StackTrace: " + ex.StackTrace);
        }
    }
}
