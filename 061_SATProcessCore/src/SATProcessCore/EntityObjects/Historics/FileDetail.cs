/*
 * Names a file by its short name and full path and ties it to an internal UUID; the three-argument
 * constructor only assigns the values and checks nothing.
 */
using System;

namespace SATProcessCore.EntityObjects.Historics
{
    public class FileDetail
    {
        public String FileName { get; set; }
        public String FullName { get; set; }
        public String InternalUUID { get; set; }

        public FileDetail() { }

        public FileDetail(String fileName, String fullName, String internalUUID)
        {
            FileName = fileName;
            FullName = fullName;
            InternalUUID = internalUUID;
        }
    }
}
