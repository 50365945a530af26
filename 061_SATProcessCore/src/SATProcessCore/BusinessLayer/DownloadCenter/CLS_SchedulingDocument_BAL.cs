/*
 * Most members hand straight off to the one CLS_SchedulingDocument_DAL instance created in the
 * constructor, and the ConnectionString property reads and writes that same object's connection
 * string. GetDocumentSchedulingByDateRange adds one step of its own: it gets a DataTable from the
 * data layer and turns each row into a CLS_SchedulingDocument_Info through
 * GetEntityObject(DataRow). GetBookStructure builds a book descriptor and a template whose field
 * list comes from GetTemplateFieldCollection. That method parses a fixed set of comma-separated
 * field specs into template fields.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using SATProcessCore.BusinessLayer.DownloadCenter.Interfaces;
using SATProcessCore.DataLayer.DownloadCenter;
using SATProcessCore.EntityObjects.DownloadCenter;
using SATProcessCore.EntityObjects.Enums.DownloadCenter;
using SATProcessCore.Global;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace SATProcessCore.BusinessLayer.DownloadCenter
{
    public class CLS_SchedulingDocument_BAL : ISchedulingDocument
    {
        /// <summary>
        /// GetBookStructure uses this one value as the book name, the description, the header table
        /// name and the template name, so changing it changes all four together.
        /// </summary>
        public const string BookName = "SchedulingDocument";

        /// <summary>
        /// All data access goes through this single instance, so a value assigned to
        /// ConnectionString applies to every later call on this object.
        /// </summary>
        private CLS_SchedulingDocument_DAL DocumentSchedulingDAL;

        public string ConnectionString
        {
            get { return DocumentSchedulingDAL.ConnectionString; }
            set { DocumentSchedulingDAL.ConnectionString = value; }
        }

        /// <summary>
        /// GetBookStructure stamps this value on the template it builds.
        /// </summary>
        private string TemplateVersion = "1.0.2.5";

        /// <summary>
        /// The default empty string is passed through to the data layer unchanged; the connection
        /// string can also be assigned later through ConnectionString before any data call.
        /// </summary>
        public CLS_SchedulingDocument_BAL(string connectionString = "")
        {
            DocumentSchedulingDAL = new CLS_SchedulingDocument_DAL(connectionString);
        }

        public List<CLS_SchedulingDocument_Info> GetEntityObjects()
        {
            return DocumentSchedulingDAL.GetEntityObjects();
        }

        public CLS_SchedulingDocument_Info GetEntityObject(int Id)
        {
            return DocumentSchedulingDAL.GetEntityObject(Id);
        }

        public CLS_SchedulingDocument_Info GetRescheduledDocumentByScheduledDocumentID(int documentId)
        {
            return DocumentSchedulingDAL.GetRescheduledDocumentByScheduledDocumentID(documentId);
        }

        public CLS_SchedulingDocument_Info GetEntityObject(string DocumentKey, DateTime ExecutionDate)
        {
            return DocumentSchedulingDAL.GetEntityObject(DocumentKey, ExecutionDate);
        }

        public int UpdateStatus(int Id, eStatus Status)
        {
            return DocumentSchedulingDAL.UpdateStatus(Id, Status);
        }

        public int UpdateInformationById(int Id, string NewInformation)
        {
            return DocumentSchedulingDAL.UpdateInformationById(Id, NewInformation);
        }

        /// <summary>
        /// The same timestamp is passed as both the start and the end of the range, and the result
        /// comes back as entity objects rather than a DataTable.
        /// </summary>
        public List<CLS_SchedulingDocument_Info> GetDocumentSchedulingByCurrentDate()
        {
            DateTime CurrentDate = Funciones.GetDateTimeNow();
            return GetDocumentSchedulingByDateRange(CurrentDate, CurrentDate);
        }

        public DataTable GetDocumentSchedulingTableByDateRange(DateTime StartDate, DateTime EndDate)
        {
            return DocumentSchedulingDAL.GetDocumentSchedulingByDateRange(StartDate, EndDate);
        }

        /// <summary>
        /// This overload reads DateTime.Now directly, not Funciones.GetDateTimeNow, uses the same
        /// value for start and end, and returns the raw DataTable from GetDocumentsScheduling.
        /// </summary>
        public DataTable GetDocumentsSchedulingByCurrentDate()
        {
            return DocumentSchedulingDAL.GetDocumentsScheduling(DateTime.Now, DateTime.Now);
        }

        public DataTable GetDocumentsScheduling(DateTime StartDate, DateTime EndDate)
        {
            return DocumentSchedulingDAL.GetDocumentsScheduling(StartDate, EndDate);
        }

        public DataTable GetDocumentsSchedulingByDatesAndDocumentType(DateTime StartDate, DateTime EndDate, string DocumentTypeName)
        {
            return DocumentSchedulingDAL.GetDocumentsSchedulingByDatesAndDocumentType(StartDate, EndDate, DocumentTypeName);
        }

        public DataTable GetDocumentsSchedulingByDates(DateTime StartDate, DateTime EndDate, string DocumentTypeName, string Company)
        {
            return DocumentSchedulingDAL.GetDocumentsSchedulingByDates(StartDate, EndDate, DocumentTypeName, Company);
        }

        public DataTable GetDocumentsSchedulingById(int documentId)
        {
            return DocumentSchedulingDAL.GetDocumentsSchedulingById(documentId);
        }

        public DataTable GetDocumentsSchedulingByStatus(eStatus Status)
        {
            return DocumentSchedulingDAL.GetDocumentsSchedulingByStatus(Status);
        }

        public DataTable GetNotExecutedDocumentsScheduling()
        {
            return DocumentSchedulingDAL.GetNotExecutedDocumentsScheduling();
        }

        public List<CLS_SchedulingDocument_Info> GetRecurringDocumentSchedulingByDateAndStatus(DateTime StartDate, DateTime EndDate, eStatus Status, bool Sent)
        {
            return DocumentSchedulingDAL.GetRecurringDocumentSchedulingByDateAndStatus(StartDate, EndDate, Status, Sent);
        }

        public List<CLS_SchedulingDocument_Info> GetDocumentSchedulingWithOutExecuting(string DocumentKey, string SchedulingKey, DateTime Date)
        {
            return DocumentSchedulingDAL.GetDocumentSchedulingWithOutExecuting(DocumentKey, SchedulingKey, Date);
        }

        /// <summary>
        /// An empty list, not null, is returned when the data layer yields a null table or one with
        /// no rows. Otherwise each row is mapped in table order.
        /// </summary>
        public List<CLS_SchedulingDocument_Info> GetDocumentSchedulingByDateRange(DateTime StartDate, DateTime EndDate)
        {
            List<CLS_SchedulingDocument_Info> List_CLS_SchedulingDocument_Info = new List<CLS_SchedulingDocument_Info>();
            try
            {
                DataTable Table_CLS_SchedulingDocument_Info = DocumentSchedulingDAL.GetDocumentSchedulingByDateRange(StartDate, EndDate);
                if (Table_CLS_SchedulingDocument_Info == null || Table_CLS_SchedulingDocument_Info.Rows.Count <= 0)
                    return List_CLS_SchedulingDocument_Info;

                foreach (DataRow CLS_SchedulingDocument_Infow in Table_CLS_SchedulingDocument_Info.Rows)
                {
                    CLS_SchedulingDocument_Info CLS_SchedulingDocument_Info = GetEntityObject(CLS_SchedulingDocument_Infow);
                    List_CLS_SchedulingDocument_Info.Add(CLS_SchedulingDocument_Info);
                }
                return List_CLS_SchedulingDocument_Info;
            }
            catch (Exception ex)
            {
                // Any failure, including one thrown while mapping a row, is rethrown as a new
                // Exception that keeps the original as its inner exception.
                throw new Exception("GetDocumentSchedulingByCurrentDate: " + ex.Message, ex);
            }
        }

        public CLS_SchedulingDocument_Info GetEntityObject(DataRow row)
        {
            return DocumentSchedulingDAL.GetEntityObject(row);
        }

        /// <summary>
        /// A null argument throws before any data access. An Id of exactly 0 marks a new record and
        /// goes to Insert. Any other Id, negative ones included, goes to Update, and the data
        /// layer's int result is returned either way.
        /// </summary>
        public int Save(CLS_SchedulingDocument_Info SchedulingDocumentInfo)
        {
            if (SchedulingDocumentInfo == null)
                throw new Exception("El objeto DocumentSchedulingInfo es nulo");

            if (SchedulingDocumentInfo.Id == 0)
                return DocumentSchedulingDAL.Insert(SchedulingDocumentInfo);

            return DocumentSchedulingDAL.Update(SchedulingDocumentInfo);
        }

        /// <summary>
        /// The single record is wrapped in a one-item list so both overloads reach the data layer
        /// through the same list-based call.
        /// </summary>
        public void UpdateSentField(CLS_SchedulingDocument_Info SchedulingDocument, bool Sent)
        {
            UpdateSentField(new List<CLS_SchedulingDocument_Info>() { SchedulingDocument }, Sent);
        }

        public void UpdateSentField(List<CLS_SchedulingDocument_Info> ListSchedulingDocument, bool Sent)
        {
            DocumentSchedulingDAL.UpdateSentField(ListSchedulingDocument, Sent);
        }

        public bool IsSent(int SchedulingDocumentId)
        {
            return DocumentSchedulingDAL.IsSent(SchedulingDocumentId);
        }

        public int LogicallyDelete(int Id)
        {
            return DocumentSchedulingDAL.LogicallyDelete(Id);
        }

        public int Delete(int Id)
        {
            return DocumentSchedulingDAL.Delete(Id);
        }

        /// <summary>
        /// AssemblyName is passed through unchanged to the CLS_BookStructure. The detail table name
        /// is fixed here, while every other name comes from BookName. Any failure, including one
        /// from building the field collection, is rethrown with a GetBookStructure prefix.
        /// </summary>
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            try
            {
                CLS_BookInfo BookInfo = new CLS_BookInfo()
                {
                    Description = BookName,
                    IsForModule = true,
                    Name = BookName,
                    HeaderTableName = BookName,
                    DetailTableName = "SchedulingDocumentDET",
                };

                CLS_Template Template = new CLS_Template(BookName)
                {
                    Description = BookName,
                    Fields = GetTemplateFieldCollection(),
                    Version = TemplateVersion
                };
                return new CLS_BookStructure(AssemblyName, BookInfo, BookName, Template);
            }
            catch (Exception ex)
            {
                throw new Exception("GetBookStructure:  " + ex.Message, ex);
            }
        }

        public CLS_Template_Field_Collection GetTemplateFieldCollection()
        {
            // The specs below take names by index, starting at index 1. Index 0, Id, has no spec,
            // so no template field is generated for it.
            string[] FieldNames = { "Id", "DocumentKey", "ExecutionDate", "Status", "Automatic", "Manual", "ExecutionType", "Result", "Information", "RescheduledDocumentId",
                                         "SchedulingKey", "Sent", "ProcessAs",
            };
            CLS_Template_Field_Collection Collection = new CLS_Template_Field_Collection();
            // Each spec holds 16 comma-separated positions, read by index in the loop: X, Y, field
            // name, description, type, letter, width, length, mandatory, base field, hide,
            // multiline, read-only, email, default value and section. For example, the first spec
            // gives X 0, Y 20, DocumentKey, type Texto, width 110, length 50 and mandatory. A
            // comma inside a description would shift every later position.
            List<string> SectionFields = new List<string>
            {
            $"{0},{20},{FieldNames[1]},Clave docuemnto,Texto,,{110},{50},Si,0,No,No,No,No,,E",
            $"{0},{60},{FieldNames[2]},Fecha de ejecución,Fecha,,{110},{50},No,0,No,No,No,No,,E",
            $"{0},{100},{FieldNames[3]},Estatus,Numero,,{112},{50},No,0,No,No,No,No,,E",
            $"{0},{140},{FieldNames[4]},Automático,SINO,,{112},{50},No,0,No,No,No,No,,E",
            $"{0},{200},{FieldNames[5]},Manual,SINO,,{112},{50},No,0,No,No,No,No,,E",
            $"{0},{240},{FieldNames[6]},Tipo de ejecución,Numero,,{112},{50},No,0,No,No,No,No,,E",
            $"{0},{280},{FieldNames[7]},Resultado,Texto,,{110},{4000},No,0,No,No,No,No,,E",
            $"{0},{320},{FieldNames[8]},Información,Texto,,{110},{4000},No,0,No,No,No,No,,E",
            $"{0},{360},{FieldNames[9]},RescheduledDocumentId,Numero,,{112},{50},No,0,No,No,No,No,,E",
            $"{0},{400},{FieldNames[10]},SchedulinKey,Texto,,{110},{100},No,0,No,No,No,No,,E",
            $"{0},{440},{FieldNames[11]},Enviado,SINO,,{112},{50},No,0,No,No,No,No,,E",
            $"{0},{480},{FieldNames[12]},Procesar como,Numero,,{112},{50},No,0,No,No,No,No,,E",
            };

            // Tab indexes advance by 4 before each field, so the 12 specs get tab indexes 4, 8,
            // and so on up to 48.
            int init = 0;
            int tab = 4;

            foreach (string Field in SectionFields)
            {
                CLS_Template_Fields TemplateField = new CLS_Template_Fields();
                // The split relies on every spec having at least 16 positions. A shorter spec
                // would make the indexing below throw IndexOutOfRangeException.
                String[] arrField = Field.Split(new char[] { ',' });
                init += tab;
                TemplateField.Coord_X = Convert.ToInt32(arrField[0]);
                TemplateField.Coord_Y = Convert.ToInt32(arrField[1]);
                TemplateField.TabIndex = init;
                TemplateField.FieldName = arrField[2];
                TemplateField.Description = arrField[3];
                // Only the listed type words set FieldType, and any other word leaves it
                // unassigned. The specs here use only Texto, Fecha, Numero and SINO.
                switch (arrField[4])
                {
                    case "Texto": TemplateField.FieldType = "TEXTO"; break;
                    case "Clave": TemplateField.FieldType = "CLAVE"; break;
                    // Only numeric fields take a letter, read from position 5, which is empty in
                    // every spec here.
                    case "Numero": TemplateField.FieldType = "NUMERO"; TemplateField.Letter = arrField[5] ?? ""; break;
                    case "Fecha": TemplateField.FieldType = "FECHA"; break;
                    case "Archivo": TemplateField.FieldType = "ARCHIVO"; break;
                    case "SINO": TemplateField.FieldType = "SINO"; break;
                }
                // Width is always converted, so a non-numeric width makes Convert.ToInt32 throw a
                // FormatException.
                TemplateField.Width = Convert.ToInt32(arrField[6]);
                // A length of exactly "0" leaves Length at its default instead of setting it.
                if (arrField[7] != "0") TemplateField.Length = Convert.ToInt32(arrField[7]);
                // The yes/no flags are true only for the exact text "Si". Anything else, including
                // "No" or an empty position, gives false.
                TemplateField.isMandatory = arrField[8] == "Si";
                // A base field of "0" leaves BaseField at its default, which is the case in every
                // spec here.
                if (arrField[9] != "0") TemplateField.BaseField = Convert.ToInt32(arrField[9]);
                TemplateField.Hide = arrField[10] == "Si";
                TemplateField.MultiLine = arrField[11] == "Si";
                TemplateField.Read_Only = arrField[12] == "Si";
                TemplateField.IsEmail = arrField[13] == "Si";
                // The default value is copied as given, so the empty position in these specs gives
                // an empty string.
                TemplateField.DefaultValue = arrField[14];
                // Only "E" or "D" set the section type, and any other value leaves it at its
                // default. Every spec here uses E.
                if (arrField[15] == "E") TemplateField.SectionType = 'E';
                if (arrField[15] == "D") TemplateField.SectionType = 'D';
                TemplateField.ActualizaChecka = true;
                Collection.Add(TemplateField);
            }
            return Collection;
        }

    }
}
