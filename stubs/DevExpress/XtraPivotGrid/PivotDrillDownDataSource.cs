// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotDrillDownDataSource, written from this project's callers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;

namespace DevExpress.XtraPivotGrid
{
    /// <summary>The source records behind a pivot cell, as a list a grid can show.</summary>
    public class PivotDrillDownDataSource : IList, ITypedList
    {
        readonly List<object> records;
        readonly PropertyDescriptorCollection fields;

        internal PivotDrillDownDataSource(List<object> records, PropertyDescriptorCollection fields)
        {
            this.records = records;
            this.fields = fields;
        }

        public int RowCount { get { return records.Count; } }

        public object GetValue(int rowIndex, string fieldName) { return XtraEditors.ListSource.Field(records[rowIndex], fieldName); }

        public object this[int index] { get { return records[index]; } set { throw new NotSupportedException(); } }

        public PropertyDescriptorCollection GetItemProperties(PropertyDescriptor[] listAccessors) { return fields; }

        public string GetListName(PropertyDescriptor[] listAccessors) { return ""; }

        public int Count { get { return records.Count; } }
        public bool IsReadOnly { get { return true; } }
        public bool IsFixedSize { get { return true; } }
        public bool IsSynchronized { get { return false; } }
        public object SyncRoot { get { return this; } }
        public int Add(object value) { throw new NotSupportedException(); }
        public void Clear() { throw new NotSupportedException(); }
        public bool Contains(object value) { return records.Contains(value); }
        public int IndexOf(object value) { return records.IndexOf(value); }
        public void Insert(int index, object value) { throw new NotSupportedException(); }
        public void Remove(object value) { throw new NotSupportedException(); }
        public void RemoveAt(int index) { throw new NotSupportedException(); }
        public void CopyTo(Array array, int index) { ((ICollection)records).CopyTo(array, index); }
        public IEnumerator GetEnumerator() { return records.GetEnumerator(); }
    }
}
