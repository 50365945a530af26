// Stand-in for DevExpress DevExpress.Spreadsheet.CellValue, written from this project's callers.
using System;
using ClosedXML.Excel;

namespace DevExpress.Spreadsheet
{
    /// <summary>The value of a cell; its text is what ToString gives (a DataRow stores that).</summary>
    public class CellValue : IConvertible
    {
        readonly XLCellValue value;
        internal CellValue(XLCellValue value) { this.value = value; }

        /// <summary>The text of a text cell, else null.</summary>
        public string TextValue { get { return value.IsText ? value.GetText() : null; } }

        public bool IsEmpty { get { return value.IsBlank; } }

        public override string ToString() { return value.IsBlank ? "" : value.ToString(); }

        TypeCode IConvertible.GetTypeCode() { return TypeCode.Object; }
        bool IConvertible.ToBoolean(IFormatProvider p) { return value.IsBoolean ? value.GetBoolean() : Convert.ToBoolean(ToString(), p); }
        byte IConvertible.ToByte(IFormatProvider p) { return Convert.ToByte(Number(p)); }
        char IConvertible.ToChar(IFormatProvider p) { return Convert.ToChar(ToString(), p); }
        DateTime IConvertible.ToDateTime(IFormatProvider p) { return value.IsDateTime ? value.GetDateTime() : Convert.ToDateTime(ToString(), p); }
        decimal IConvertible.ToDecimal(IFormatProvider p) { return Convert.ToDecimal(Number(p)); }
        double IConvertible.ToDouble(IFormatProvider p) { return Number(p); }
        short IConvertible.ToInt16(IFormatProvider p) { return Convert.ToInt16(Number(p)); }
        int IConvertible.ToInt32(IFormatProvider p) { return Convert.ToInt32(Number(p)); }
        long IConvertible.ToInt64(IFormatProvider p) { return Convert.ToInt64(Number(p)); }
        sbyte IConvertible.ToSByte(IFormatProvider p) { return Convert.ToSByte(Number(p)); }
        float IConvertible.ToSingle(IFormatProvider p) { return Convert.ToSingle(Number(p)); }
        string IConvertible.ToString(IFormatProvider p) { return ToString(); }
        object IConvertible.ToType(Type t, IFormatProvider p) { return Convert.ChangeType(ToString(), t, p); }
        ushort IConvertible.ToUInt16(IFormatProvider p) { return Convert.ToUInt16(Number(p)); }
        uint IConvertible.ToUInt32(IFormatProvider p) { return Convert.ToUInt32(Number(p)); }
        ulong IConvertible.ToUInt64(IFormatProvider p) { return Convert.ToUInt64(Number(p)); }

        double Number(IFormatProvider p) { return value.IsNumber ? value.GetNumber() : Convert.ToDouble(ToString(), p); }
    }
}
