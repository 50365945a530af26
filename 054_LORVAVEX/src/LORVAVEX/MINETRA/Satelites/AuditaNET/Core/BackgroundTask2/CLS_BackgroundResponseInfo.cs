/*
 * A property bag that a background worker fills and hands to FireEvent, with typed slots for
 * messages, scalar results, a DataTable, dictionary entries and arbitrary objects, plus an SQL
 * step marker. Handlers read whichever slots the worker set, and nothing here records which slots
 * those are.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2
{
    public class CLS_BackgroundResponseInfo
    {
        #region Datos Miembros
        public Boolean IsProcessing { get; set; }

        public String MssgGral { get; set; }
        public String MssgDet { get; set; }
        public String MssgError { get; set; }
        public String StrValue { get; set; }
        public int IntValue { get; set; }
        public Double DoubleValue { get; set; }
        public decimal DecimalValue { get; set; }
        public Boolean BoolValue { get; set; }
        public DataTable TableValue { get; set; }

        public StepSQLType StepSQL { get; set; }
        public String StepCustom { get; set; }

        public DictionaryEntry DictionaryPair { get; set; }
        public List<DictionaryEntry> DictionaryList { get; set; }

        public Object Obj { get; set; }
        public List<Object> ObjList { get; set; }
        #endregion

        #region Enums
        /// <summary>
        /// The values are fixed from 0 to 4, with None as 0, so numeric conversions of this enum
        /// stay stable.
        /// </summary>
        public enum StepSQLType
        {
            None = 0,
            Selecting = 1,
            Inserting = 2,
            Updating = 3,
            Deleting = 4
        };
        #endregion

        #region Constructor

        /// <summary>
        /// Strings start empty and TableValue starts as a new empty DataTable, so those can be read
        /// without null checks; DictionaryList, Obj and ObjList start null, and DictionaryPair
        /// starts with a null Key and Value, so handlers must check them.
        /// </summary>
        public CLS_BackgroundResponseInfo()
        {
            IsProcessing = false;

            MssgGral = String.Empty;
            MssgDet = String.Empty;
            MssgError = String.Empty;
            StrValue = String.Empty;
            IntValue = 0;
            DoubleValue = 0;
            DecimalValue = 0;
            BoolValue = false;
            TableValue = new DataTable();

            StepSQL = StepSQLType.None;

            DictionaryPair = new DictionaryEntry();
            DictionaryList = null;

            Obj = null;
            ObjList = null;
        }
        #endregion
    }
}
