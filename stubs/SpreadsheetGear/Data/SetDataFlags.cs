// Stand-in for SpreadsheetGear.Data.SetDataFlags, written from this project's callers.
using System;

namespace SpreadsheetGear.Data
{
    [Flags]
    public enum SetDataFlags { None = 0, AllText = 1, AllAsText = AllText, AllAsString = AllText, NoColumnHeaders = 2 }
}
