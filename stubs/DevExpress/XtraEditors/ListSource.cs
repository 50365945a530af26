// Part of the DevExpress stand-in: reads the rows and field values of a DataSource the way the
// grid and the lookup editors take it (DataTable, DataView, DataSet + member, BindingSource, lists).
using System;
using System.Collections;
using System.ComponentModel;
using System.Data;

namespace DevExpress.XtraEditors
{
    internal static class ListSource
    {
        public static IList Rows(object dataSource, string dataMember)
        {
            if (dataSource == null) return new object[0];
            var ds = dataSource as DataSet;
            if (ds != null)
            {
                if (!string.IsNullOrEmpty(dataMember) && ds.Tables.Contains(dataMember)) return ds.Tables[dataMember].DefaultView;
                return ds.Tables.Count > 0 ? (IList)ds.Tables[0].DefaultView : new object[0];
            }
            var src = dataSource as IListSource;
            if (src != null) return src.GetList();
            var list = dataSource as IList;
            if (list != null) return list;
            var e = dataSource as IEnumerable;
            if (e != null && !(dataSource is string)) { var a = new ArrayList(); foreach (var o in e) a.Add(o); return a; }
            return new object[0];
        }

        /// <summary>The value of a field of a row: a DataRowView or DataRow column, else a property.</summary>
        public static object Field(object row, string field)
        {
            if (row == null || string.IsNullOrEmpty(field)) return row;
            var drv = row as DataRowView;
            if (drv != null) return drv.Row.Table.Columns.Contains(field) ? drv[field] : null;
            var dr = row as DataRow;
            if (dr != null) return dr.Table.Columns.Contains(field) ? dr[field] : null;
            var p = TypeDescriptor.GetProperties(row).Find(field, true);
            return p == null ? null : p.GetValue(row);
        }

        public static DataRow DataRow(object row)
        {
            var drv = row as DataRowView;
            if (drv != null) return drv.Row;
            return row as DataRow;
        }

        /// <summary>Equality of two key values that may come in different numeric or text types.</summary>
        public static bool SameValue(object a, object b)
        {
            if (a is DBNull) a = null;
            if (b is DBNull) b = null;
            if (Equals(a, b)) return true;
            if (a == null || b == null) return false;
            if (a is IConvertible && b is IConvertible && !(a is string) && !(b is string))
            {
                try { return Convert.ToDecimal(a) == Convert.ToDecimal(b); } catch (Exception) { }
            }
            return string.Equals(Convert.ToString(a), Convert.ToString(b));
        }

        /// <summary>The names of the fields of the rows of a list.</summary>
        public static PropertyDescriptorCollection FieldsOf(IList rows)
        {
            var typed = rows as ITypedList;
            if (typed != null) return typed.GetItemProperties(null);
            if (rows != null && rows.Count > 0 && rows[0] != null) return TypeDescriptor.GetProperties(rows[0]);
            return new PropertyDescriptorCollection(null);
        }
    }
}
