/*
 * Runs a command sent by a server and wraps the outcome in a ServerZeroResponse. The command
 * arrives as a space-separated string or a token list. Optional "path=" and "[ProjectId=" tokens
 * are first removed from the list; they set the process-wide working directory and the connection
 * string. The first token then picks the action, and only "A" (a CFDI download) exists. Any
 * exception along the way becomes a response with OK false and the exception message.
 */
using SATDownloaderCore.Classes;
using SATDownloaderCore.Entities;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;

public class CLS_Execute
{
    public CLS_Execute() { }

    /// <summary>
    /// Method to execute a SatDownloader options
    /// </summary>
    /// <param name="id">Identifier send from Server</param>
    /// <param name="args">Identifier with all parameters to execute a SatDownloader options</param>
    public object ExecuteOption(string id, string args, string path)
    {
        // Splitting on single spaces means a date or folder containing a space becomes several
        // tokens and shifts every later position.
        var listparameters = args.Split(' ').ToList();
        return ExecuteOptionByList(id, listparameters, path);
    }

    /// <summary>
    /// Method to execute a SatDownloader options
    /// </summary>
    /// <param name="id">Identifier send from Server</param>
    public object ExecuteOptionByList(string id, List<string> parameters, string path)
    {
        try
        {
            // The option is read before the removals below, which is why it must be the first
            // token.
            var option = parameters[0];
            // Both steps remove their tokens from the list, so the positional reads in
            // GetDownloadInfoFromParameters see only the option and download arguments.
            ConfigureEnvironment(parameters, path);
            ChangeConnection(parameters);
            SysFunctions.ConfigureConnectionString();
            switch (option)
            {
                case "A":
                    string resultDescription = DownloadCfdis(parameters);
                    // With no pipe in the description this builds ten fields, e.g.
                    // "1|True|done|||||||"; 9 pipes give 10 fields, which GetResponseFromString
                    // requires.
                    return GetResponseFromString($"{1}|{true}|{resultDescription?.Trim()}|||||||");
                default:
                    throw new Exception($"La opción especificada [{option}] no existe");
            }
        }
        catch (Exception ex)
        {
            return GetResponseFromString($"{0}|{false}|{ex.Message?.Trim()}|||||||");
        }
    }

    private void ConfigureEnvironment(List<string> parameters, string path)
    {
        // Contains, not a prefix test, so the first token holding "path=" anywhere is taken.
        string pathParameter = parameters.Find(x => x.Contains("path="));
        if (string.IsNullOrEmpty(pathParameter))
            Environment.CurrentDirectory = path;
        else
        {
            Environment.CurrentDirectory = pathParameter.Replace("path=", "");
            parameters.Remove(pathParameter);
        }
    }

    private static void ChangeConnection(List<string> parameters)
    {
        var idProject = parameters.Find(x => x.Contains("[ProjectId="));
        if (idProject == null)
            SysFunctions.ConfigureConnectionString();
        else
        {
            // Takes the first run of digits, so "[ProjectId=12]" gives 12; with no digits the
            // empty string makes Convert.ToInt32 throw, and ExecuteOptionByList reports the
            // failure.
            string value = Regex.Match(idProject, @"\d+").Value;
            SysFunctions.ConfigureConnectionString(Convert.ToInt32(value));
            parameters.Remove(idProject);
        }
    }

    private string DownloadCfdis(List<string> parameters)
    {
        // Positions 0 to 5 are option, start date, end date, emitted flag, received flag and
        // last-days count.
        if (parameters.Count < 6)
            throw new Exception("Hacen falta parámetros");
        DownloadInfo downloadInfo = GetDownloadInfoFromParameters(parameters);
        string result = PhpProcess.RunProcess(downloadInfo, false, false);
        // Any output containing "error" in any letter case counts as failure, and the whole output
        // becomes the message.
        if (result.ToUpper().Contains("ERROR"))
            throw new Exception(result);
        return result;
    }

    private static DownloadInfo GetDownloadInfoFromParameters(List<string> parameters)
    {
        DownloadInfo downloadInfo = new DownloadInfo()
        {
            StartDate = DateTime.Parse(parameters[1]),
            EndDate = DateTime.Parse(parameters[2]),
            Emited = parameters[3] == "1",
            Received = parameters[4] == "2",
        };

        // A non-numeric or non-positive value keeps the explicit dates.
        int.TryParse(parameters[5], out int last);
        if (last > 0)
        {
            // For last = 7 the window runs from midnight seven days ago to 23:59:59 yesterday.
            downloadInfo.StartDate = DateTime.Today.AddDays(last * -1);
            downloadInfo.EndDate = DateTime.Today.AddSeconds(-1);
        }

        if (parameters.Count > 6)
            downloadInfo.OutputFolder = parameters[6];
        else
            downloadInfo.OutputFolder = Path.Combine(Environment.CurrentDirectory, "Importacion xml");

        if (parameters.Count > 7)
        {
            string valueParameter = parameters[7];
            downloadInfo.CerFolder = valueParameter;
        }
        else if (File.Exists("Lorvavex.sys"))
        {
            // Reached only without a seventh argument; the relative File.Exists check uses the
            // working directory set by ConfigureEnvironment.
            downloadInfo.CerFolder = Path.Combine(Environment.CurrentDirectory, "Temp");
            // The certificate folder is filled locally only when Lorvavex.sys exists in the working
            // directory.
            new Fiel(new SQLFunctions(SysFunctions.Global)).DownloadLocal(downloadInfo.CerFolder);
        }

        return downloadInfo;
    }

    private ServerZeroResponse GetResponseFromString(string resultMessage)
    {
        try
        {
            ServerZeroResponse response = new ServerZeroResponse();
            string[] messageSplit = resultMessage.Split('|');
            // With fewer than ten fields the response keeps OK false and null Description and
            // Data; fields beyond the tenth are dropped.
            if (messageSplit.Length >= 10)
            {
                response.OK = messageSplit[1].ToLower().Trim() == "true";
                response.Description = messageSplit[2];

                DataTable tableResult = new DataTable("Response");
                for (int i = 1; i <= 10; i++)
                {
                    tableResult.Columns.Add(string.Format("Campo{0}", i.ToString()), typeof(string));
                }

                DataRow fila = tableResult.NewRow();
                for (int i = 0; i <= 9; i++)
                {
                    fila[i] = messageSplit[i];
                }

                tableResult.Rows.Add(fila);

                DataSet ds = new DataSet("Result");
                ds.Tables.Add(tableResult);
                // Data holds the XML of DataSet "Result" with one "Response" row whose Campo1 to
                // Campo10 columns carry the fields in order.
                response.Data = ds.GetXml();
            }
            return response;
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message);
        }
    }
}
