/*
 * Builds command lines that run the bundled php.exe on one of three scripts, then starts them as
 * hidden child processes and returns what they print to standard output. The static members
 * resolve php\php.exe and scripts\ against the current directory, and the instance members resolve
 * them against the execution path given to the constructor; only the instance members can set a
 * timeout. GetParameters and GetUUIDParameters check the required paths and credentials, create
 * the output folder, and quote and escape each argument. The private RunProcess runs php directly
 * when the string starts with the resolved php path, and hands any other string to cmd.exe.
 */
using SATDownloaderCore.Entities;
using SATDownloaderCore.Entities.Enums;
using System;
using System.Diagnostics;
using System.IO;

namespace SATDownloaderCore.Classes
{
    public class PhpProcess
    {
        /// <summary>
        /// These paths are relative and are combined with a base folder before use, so that folder
        /// must contain both the php and scripts subfolders.
        /// </summary>
        private const string _scriptFileName = @"scripts\download.php";
        private const string _scriptCancellatedFileName = @"scripts\cancellated.php";
        private const string _scriptUUIDFileName = @"scripts\uuid.php";
        private const string _phpFileName = @"php\php.exe";

        /// <summary>
        /// Folder that holds php\php.exe and scripts\; the static members use the current directory.
        /// </summary>
        private readonly string _executionPath;

        public PhpProcess(string executionPath)
        {
            _executionPath = executionPath;
        }

        /// <summary>
        /// isDailyDownload is taken in the callers' form; no caller passes true and the scripts get
        /// nothing for it.
        /// </summary>
        public static string RunProcess(DownloadInfo downloadInfo, bool isCiecAuth = false, bool downloadCanceled = false, bool isDailyDownload = false)
        {
            // The last argument here is the TypeDownloand name (XML, METADATOS or AMBOS), not the
            // DownloadType name used by the instance overload.
            var parameters = GetParameters(downloadInfo, isCiecAuth, downloadCanceled, Environment.CurrentDirectory, downloadInfo.TypeDownloand.ToString());
            return RunProcess(parameters);
        }

        /// <summary>
        /// Runs the scripts under the execution path. The script gets DownloadType by name
        /// (OnlyCfdi, OnlyCanceled, Both); a run longer than timeInMinutes is stopped.
        /// </summary>
        public string RunProcess(DownloadInfo downloadInfo, bool isCiecAuth, bool isCancellated, int timeInMinutes)
        {
            var parameters = GetParameters(downloadInfo, isCiecAuth, isCancellated, _executionPath, downloadInfo.DownloadType.ToString());
            return RunProcess(parameters, timeInMinutes);
        }

        public string RunProcess(string parameters, int timeInMinutes)
        {
            return RunProcess(parameters, _executionPath, timeInMinutes);
        }

        public static string RunProcess(string parameters)
        {
            return RunProcess(parameters, Environment.CurrentDirectory, 0);
        }

        /// <summary>
        /// timeInMinutes 0 waits for the process however long it runs.
        /// </summary>
        private static string RunProcess(string parameters, string basePath, int timeInMinutes)
        {
            var phpPrefix = new FileInfo(Path.Combine(basePath, _phpFileName)).FullName + " ";
            var process = new Process();
            // The match ignores case. A string built against another folder, such as one from
            // GetUUIDParametersCIEC (current directory) run through an instance whose execution
            // path differs, falls through to cmd.exe.
            if (parameters != null && parameters.StartsWith(phpPrefix, StringComparison.OrdinalIgnoreCase))
            {
                process.StartInfo.FileName = phpPrefix.TrimEnd();
                process.StartInfo.Arguments = parameters.Substring(phpPrefix.Length);
            }
            else
            {
                process.StartInfo.FileName = "cmd.exe";
                process.StartInfo.Arguments = "/C \"" + parameters;
            }
            // UseShellExecute must be false for standard output to be redirected.
            process.StartInfo.UseShellExecute = false;
            process.StartInfo.RedirectStandardOutput = true;
            process.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
            process.StartInfo.WorkingDirectory = basePath;
            process.StartInfo.CreateNoWindow = true;
            process.Start();
            // Reading starts before any wait, so the child cannot stall on a full output pipe
            // while this thread waits for it to exit.
            var output = process.StandardOutput.ReadToEndAsync();
            // Minutes are turned into milliseconds, for example 5 gives 300000. The product only
            // fits in an int up to 35791 minutes.
            if (timeInMinutes > 0 && !process.WaitForExit(timeInMinutes * 60000))
            {
                // After the kill, the pending output read is abandoned and the caller gets a
                // TimeoutException instead of partial output.
                process.Kill();
                throw new TimeoutException($"ERROR: el proceso de descarga no terminó en {timeInMinutes} minutos.");
            }
            // Result blocks until the child closes its output. The WaitForExit that follows makes
            // sure the process has fully exited before returning.
            var result = output.Result;
            process.WaitForExit();
            return result;
        }

        private static string GetParameters(DownloadInfo downloadInfo, bool isCiecAuth, bool isCancellated, string basePath, string downloadType)
        {
            var phpPath = new FileInfo(Path.Combine(basePath, _phpFileName)).FullName;
            // isCancellated picks scripts\cancellated.php; otherwise scripts\download.php is used.
            var scriptPath = isCancellated ? new FileInfo(Path.Combine(basePath, _scriptCancellatedFileName)).FullName : new FileInfo(Path.Combine(basePath, _scriptFileName)).FullName;
            // Both dates are sent as day-month-year with 24-hour time, inside quotes because of
            // the space.
            var startDate = downloadInfo.StartDate.ToString("dd-MM-yyyy HH:mm:ss");
            var endDate = downloadInfo.EndDate.ToString("dd-MM-yyyy HH:mm:ss");
            var isEmited = downloadInfo.Emited ? 1 : 0;
            var isReceived = downloadInfo.Received ? 1 : 0;
            var outputPath = downloadInfo.OutputFolder;
            // A folder that is empty or only whitespace is rejected. Otherwise the folder is
            // created before the script runs.
            if (string.IsNullOrEmpty(outputPath?.Trim())) throw new Exception("Se requiere definir la ruta donde almacenar los archivos.");
            VerifyFolder(outputPath);
            var cerPath = downloadInfo.CerFolder;
            // The FIEL folder is required even under CIEC auth, although it is only put on the
            // command line when CIEC is not used.
            if (string.IsNullOrEmpty(cerPath?.Trim())) throw new Exception("Se requiere definir la ruta donde se recuperaran los archivos de la FIEL.");
            // The argument order is: script, start, end, emitted flag, received flag, output
            // folder, then either RFC and CIEC or the FIEL folder, and last the download type. The
            // two flags are the only unquoted values, each 1 or 0.
            var parameters = phpPath + " \"" + scriptPath + "\" \"" + startDate + "\" \"" + endDate + "\" " + string.Format("{0} {1} ", isEmited, isReceived) + "\"" + Escape(outputPath) + "\" ";
            if (isCiecAuth)
            {
                if (string.IsNullOrEmpty(downloadInfo.Rfc) || string.IsNullOrEmpty(downloadInfo.Ciec)) throw new Exception("Se requiere tener configurado el RFC y CIEC");
                parameters += "\"" + Escape(downloadInfo.Rfc) + "\" \"" + Escape(downloadInfo.Ciec) + "\"";
            }
            else
            {
                parameters += "\"" + Escape(cerPath) + "\"";
            }
            parameters += string.Format(" \"{0}\"", downloadType);
            return parameters;
        }

        /// <summary>
        /// Unlike GetUUIDParameters, this resolves paths against the current directory, needs no
        /// FIEL folder and appends no download type. The RFC and CIEC are not checked for empty
        /// values.
        /// </summary>
        public static string GetUUIDParametersCIEC(string uuidFile, bool isEmited, string outputPath, string rfc, string ciec)
        {
            var phpPath = new FileInfo(_phpFileName).FullName;
            var scriptPath = new FileInfo(_scriptUUIDFileName).FullName;
            if (string.IsNullOrEmpty(outputPath?.Trim())) throw new Exception("Se requiere definir la ruta donde almacenar los archivos.");
            VerifyFolder(outputPath);
            return string.Format("{0} \"{1}\" \"{2}\" {3} \"{4}\" \"{5}\" \"{6}\"", phpPath, scriptPath, Escape(uuidFile), isEmited ? 1 : 0, Escape(outputPath), Escape(rfc), Escape(ciec));
        }

        public static string GetUUIDParameters(string uuidFile, bool isEmited, string outputPath, string cerPath)
        {
            return GetUUIDParameters(uuidFile, isEmited, outputPath, cerPath, Environment.CurrentDirectory);
        }

        /// <summary>
        /// Same command line under the execution path, with the download type by name at the end.
        /// </summary>
        public string GetUUIDParameters(string uuidFile, bool isEmited, string outputPath, string cerPath, DownloadType downloadType)
        {
            return GetUUIDParameters(uuidFile, isEmited, outputPath, cerPath, _executionPath) + string.Format(" \"{0}\"", downloadType);
        }

        /// <summary>
        /// The argument order is: script, UUID file, emitted flag (1 or 0), output folder, FIEL
        /// folder.
        /// </summary>
        private static string GetUUIDParameters(string uuidFile, bool isEmited, string outputPath, string cerPath, string basePath)
        {
            var phpPath = new FileInfo(Path.Combine(basePath, _phpFileName)).FullName;
            var scriptPath = new FileInfo(Path.Combine(basePath, _scriptUUIDFileName)).FullName;
            if (string.IsNullOrEmpty(outputPath?.Trim())) throw new Exception("Se requiere definir la ruta donde almacenar los archivos.");
            VerifyFolder(outputPath);
            if (string.IsNullOrEmpty(cerPath?.Trim())) throw new Exception("Se requiere definir la ruta donde se recuperaran los archivos de la FIEL.");
            return string.Format("{0} \"{1}\" \"{2}\" {3} \"{4}\" \"{5}\"", phpPath, scriptPath, Escape(uuidFile), isEmited ? 1 : 0, Escape(outputPath), Escape(cerPath));
        }

        /// <summary>
        /// Only double quotes are escaped, with a backslash. A null value stays null, so
        /// concatenation inserts nothing between the quotes.
        /// </summary>
        private static string Escape(string value)
        {
            return value?.Replace("\"", "\\\"");
        }

        private static void VerifyFolder(string path)
        {
            if (!Directory.Exists(path)) Directory.CreateDirectory(path);
        }
    }
}
