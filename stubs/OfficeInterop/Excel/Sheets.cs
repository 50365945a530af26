// Stand-in for Microsoft.Office.Interop.Excel.Sheets (Excel, COM), written from this project's callers.
using System.Collections.Generic;

namespace Microsoft.Office.Interop.Excel
{
    public class Sheets
    {
        private readonly List<Worksheet> items = new List<Worksheet>();

        internal Sheets(Application application)
        {
            items.Add(new Worksheet(application));
        }

        public int Count => items.Count;

        /// <summary>Sheets are numbered from 1.</summary>
        public Worksheet this[object Index] => items[System.Convert.ToInt32(Index) - 1];
    }
}
