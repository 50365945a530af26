/*
 * Keeps a text file of progress lines for SAT metadata requests, one file per user request, and
 * reads it back. WriteStatus appends one pipe-separated line per call, so the file builds up a
 * history. The first RestoreStatus overload copies each request's newest line onto the requests,
 * the second returns every line, and DropFile and ExistFile delete or test the file. The file name
 * comes from the user request id, while each line is keyed by a request's IdSolicitud, so one file
 * can hold several requests. Every method catches its own exceptions and writes them to the
 * console.
 */
using System;
using System.Collections.Generic;
using System.IO;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;

namespace SATProcessCore.EntityObjects.SATWSProcess
{
    public class MetadataStatus
    {
        /// <summary>
        /// Files sit under Metadata/Requests inside the application's base directory, and the path
        /// is fixed for each instance.
        /// </summary>
        private String DirectoryPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Metadata", "Requests");
        /// <summary>
        /// Every method builds the file name by replacing {0} with the user request id through
        /// string Replace.
        /// </summary>
        private String BaseFileName = "MetadataStatus-{0}.txt";
        private Char[] Separator = new Char[] { '|' };

        public String IDRequest { get; set; }
        public Int32 Total { get; set; }
        public bool Sent { get; set; }
        public bool Verified { get; set; }
        public bool Downloaded { get; set; }
        public bool Imported { get; set; }
        public bool Processed { get; set; }
        public bool IsValid { get; set; }

        public MetadataStatus() { }

        public MetadataStatus(String IDRequest, Int32 Total, bool Sent, bool Verified, bool Downloaded, bool Imported, bool Processed, bool IsValid)
        {
            this.IDRequest = IDRequest;
            this.Total = Total;
            this.Sent = Sent;
            this.Verified = Verified;
            this.Downloaded = Downloaded;
            this.Imported = Imported;
            this.Processed = Processed;
            this.IsValid = IsValid;
        }

        /// <summary>
        /// The key written is solicitudSAT.IdSolicitud rather than Status.IDRequest, and the file
        /// name comes from IdSolicitudUsuario.
        /// </summary>
        public void WriteStatus(CLS_SolicitudInfo solicitudSAT, MetadataStatus Status)
        {
            try
            {
                if (!Directory.Exists(DirectoryPath))
                {
                    Directory.CreateDirectory(DirectoryPath);
                }

                String FilePath = Path.Combine(DirectoryPath, BaseFileName.Replace("{0}", solicitudSAT.IdSolicitudUsuario));
                // For example, IdSolicitud A1 and Total 5 with only Sent true give
                // |A1|5|True|False|False|False|False|False| followed by a newline; the readers
                // drop the empty pieces left by the leading and trailing pipes.
                String Line = String.Format("|{0}|{1}|{2}|{3}|{4}|{5}|{6}|{7}|{8}",
                    solicitudSAT.IdSolicitud,
                    Status.Total,
                    Status.Sent,
                    Status.Verified,
                    Status.Downloaded,
                    Status.Imported,
                    Status.Processed,
                    Status.IsValid,
                    Environment.NewLine);

                // Appends rather than overwrites and creates the file on the first write, so
                // earlier lines stay as history.
                File.AppendAllText(FilePath, Line);
            }
            catch (Exception ex)
            {
                // Failures are only printed, so the caller cannot tell whether the line was
                // written.
                Console.WriteLine("WriteStatus: " + ex.Message);
            }
        }

        /// <summary>
        /// Updates the given requests in place from the file; Total is read but is not copied onto
        /// them.
        /// </summary>
        public void RestoreStatus(String IDUserRequest, List<CLS_SolicitudInfo> Requests)
        {
            try
            {
                string[] Lines;
                List<MetadataStatus> Statuses = new List<MetadataStatus>();

                String FilePath = Path.Combine(DirectoryPath, BaseFileName.Replace("{0}", IDUserRequest));
                // A missing file throws here, and the outer catch then leaves every request
                // unchanged.
                Lines = File.ReadAllLines(FilePath);

                foreach (String Line in Lines)
                {
                    // An empty field in the middle would be dropped too and shift every later
                    // index; a short or malformed line is skipped and the other lines are still read.
                    try
                    {
                    String[] Items = Line.Replace(Environment.NewLine, "").Split(Separator, StringSplitOptions.RemoveEmptyEntries);

                    MetadataStatus Status = new MetadataStatus
                    {
                        IDRequest = Items[0],
                        Total = Convert.ToInt32(Items[1]),
                        Sent = Convert.ToBoolean(Items[2]),
                        Verified = Convert.ToBoolean(Items[3]),
                        Downloaded = Convert.ToBoolean(Items[4]),
                        Imported = Convert.ToBoolean(Items[5]),
                        Processed = Convert.ToBoolean(Items[6]),
                        IsValid = Convert.ToBoolean(Items[7])
                    };

                    Statuses.Add(Status);
                    }
                    catch (Exception ex)
                    {
                        Console.WriteLine("RestoreStatus: " + ex.Message);
                    }
                }

                foreach (CLS_SolicitudInfo Request in Requests)
                {
                    // Matches on IdSolicitud; a request with no line in the file keeps its current
                    // flags.
                    List<MetadataStatus> statusList = Statuses.FindAll(x => x.IDRequest == Request.IdSolicitud);

                    if (statusList.Count > 0)
                    {
                        // The last matching line is the most recent append, so it wins over
                        // earlier states of the same request.
                        int last = statusList.Count - 1;
                        MetadataStatus Status = statusList[last];
                        Request.Sent = Status.Sent;
                        Request.Verified = Status.Verified;
                        Request.Downloaded = Status.Downloaded;
                        Request.Imported = Status.Imported;
                        Request.Processed = Status.Processed;
                        Request.IsValid = Status.IsValid;
                    }
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine("RestoreStatus: " + ex.Message);
            }
        }

        /// <summary>
        /// Returns every parsed line in file order, repeats included, and never returns null; a
        /// missing file gives an empty list.
        /// </summary>
        public List<MetadataStatus> RestoreStatus(String IDUserRequest)
        {

            List<MetadataStatus> Statuses = new List<MetadataStatus>();

            try
            {
                String FilePath = Path.Combine(DirectoryPath, BaseFileName.Replace("{0}", IDUserRequest));
                String[] Lines = File.ReadAllLines(FilePath);

                // Unlike the other overload, a bad line ends the loop, and the catch then returns
                // only the lines parsed before it.
                foreach (String Line in Lines)
                {
                    String[] Items = Line.Replace(Environment.NewLine, "").Split(Separator, StringSplitOptions.RemoveEmptyEntries);

                    MetadataStatus Status = new MetadataStatus
                    {
                        IDRequest = Items[0],
                        Total = Convert.ToInt32(Items[1]),
                        Sent = Convert.ToBoolean(Items[2]),
                        Verified = Convert.ToBoolean(Items[3]),
                        Downloaded = Convert.ToBoolean(Items[4]),
                        Imported = Convert.ToBoolean(Items[5]),
                        Processed = Convert.ToBoolean(Items[6]),
                        IsValid = Convert.ToBoolean(Items[7])
                    };

                    Statuses.Add(Status);
                }

                return Statuses;
            }
            catch (Exception ex)
            {
                Console.WriteLine("RestoreStatus: " + ex.Message);
                return Statuses;
            }
        }

        /// <summary>
        /// Once the file is deleted, ExistFile returns false and both RestoreStatus overloads find
        /// nothing.
        /// </summary>
        public void DropFile(String IDUserRequest)
        {
            try
            {
                String FilePath = Path.Combine(DirectoryPath, BaseFileName.Replace("{0}", IDUserRequest));

                if (File.Exists(FilePath))
                {
                    File.Delete(FilePath);
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine("DropFile: " + ex.Message);
            }
        }

        public Boolean ExistFile(String IDUserRequest)
        {
            try
            {
                String FilePath = Path.Combine(DirectoryPath, BaseFileName.Replace("{0}", IDUserRequest));
                return File.Exists(FilePath);
            }
            catch (Exception ex)
            {
                // An error while checking reports false, the same as a missing file.
                Console.WriteLine("ExistFile: " + ex.Message);
                return false;
            }
        }
    }
}
