/*
 * Result of a download step with a code, a result kind, a message and the list of downloaded
 * files. There is no IResult copy constructor; FilesDownload stays null unless a constructor that
 * takes a list receives one, and the constructors without a message leave Message null, so either
 * may be null when read.
 */
using System;
using System.Collections.Generic;

namespace SATProcessCore.EntityObjects.SATWSProcess
{
    public class ResultDonwload : IResult
    {
        public String Code { get; set; }
        public eTypeResult Result { get; set; }
        public String Message { get; set; }
        /// <summary>
        /// The list reference is kept as given, not copied.
        /// </summary>
        public List<String> FilesDownload { get; set; }

        public ResultDonwload() { }

        public ResultDonwload(String code, eTypeResult result)
        {
            Code = code;
            Result = result;
        }

        public ResultDonwload(String code, eTypeResult result, String message)
        {
            Code = code;
            Result = result;
            Message = message;
        }

        public ResultDonwload(String code, eTypeResult result, List<String> filesDownload)
        {
            Code = code;
            Result = result;
            FilesDownload = filesDownload;
        }

        public ResultDonwload(String code, eTypeResult result, String message, List<String> filesDownload)
        {
            Code = code;
            Result = result;
            Message = message;
            FilesDownload = filesDownload;
        }
    }
}
