// Stand-in for DevExpress DevExpress.Utils.FormatInfo, written from this project's callers.
using System;

namespace DevExpress.Utils
{
    /// <summary>How a value is turned into text: a .NET format string for numbers or dates.</summary>
    public class FormatInfo
    {
        public FormatType FormatType { get; set; }
        public string FormatString { get; set; } = "";

        internal string GetDisplayText(object value)
        {
            if (value == null || value is DBNull) return "";
            if (!string.IsNullOrEmpty(FormatString))
            {
                var f = value as IFormattable;
                try
                {
                    if (f != null) return FormatString.Contains("{") ? string.Format(FormatString, value) : f.ToString(FormatString, null);
                    if (FormatString.Contains("{")) return string.Format(FormatString, value);
                }
                catch (FormatException) { }
            }
            return Convert.ToString(value);
        }
    }
}
