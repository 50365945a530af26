/*
 * Stores a temporary FIEL record (certificate and key file paths, RFC and a private key field
 * marked as a password) in its own book and defines that book's structure. Reads and writes go
 * through a CLS_FielTemporal_DAL created in the parameterless constructor. The connection-string
 * constructor chains to that constructor and then passes the string on to the DAL.
 * GetBookStructure combines the book settings with the four-field template from
 * GetFieldCollectionStructure, stamped with TemplateVersion.
 */
using System;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;

using LORVAVEX.MINETRA.CoreFoundation.eBook;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    public partial class CLS_FielTemporal_BAL
    {
        #region Members
        /// <summary>
        /// Created in the constructor and used by GetFIELInfo and Save; it holds its own connection
        /// string, separate from this class's property.
        /// </summary>
        private CLS_FielTemporal_DAL fielTemporalDAL;
        #endregion Members

        #region Properties
        /// <summary>
        /// Nombre del book.
        /// </summary>
        public string BookName { get; set; }

        /// <summary>
        /// Setting this property after construction does not reach the DAL; only the constructor
        /// that takes the string passes it on.
        /// </summary>
        public string ConnectionString { get; set; }

        /// <summary>
        /// Version stamped on the template that GetBookStructure builds.
        /// </summary>
        private string TemplateVersion = "4.4.0.5";
        #endregion

        #region Constructors
        public CLS_FielTemporal_BAL()
        {
            fielTemporalDAL = new CLS_FielTemporal_DAL();
            BookName = "Aud_FielTemporal";
        }

        /// <summary>
        /// Reads and saves the FIEL of the project whose book database is ConnectionString.
        /// </summary>
        public CLS_FielTemporal_BAL(string ConnectionString) : this()
        {
            this.ConnectionString = ConnectionString;
            fielTemporalDAL.ConnectionString = ConnectionString;
        }
        #endregion

        #region Methods

        /// <summary>
        /// Returns the DAL's FIEL record only when it has a positive Id; a missing record or one
        /// with Id 0 gives null. Errors are rethrown as a plain Exception carrying only the
        /// original message, without its type or stack trace.
        /// </summary>
        public CLS_FielTemporalInfo GetFIELInfo()
        {
            try
            {
                CLS_FielTemporalInfo mRetVal = fielTemporalDAL.GetFIEL();
                if (mRetVal != null && mRetVal.Id > 0)
                {
                    return mRetVal;
                }
                else
                {
                    return null;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// A positive Id updates the existing row and any other Id inserts one; the DAL's return
        /// value is passed back. A null FielInfo returns 0, and errors are rethrown with only their
        /// message.
        /// </summary>
        public Int32 Save(CLS_FielTemporalInfo FielInfo)
        {
            try
            {
                if (FielInfo != null)
                {
                    if (FielInfo.Id > 0)
                    {
                        return fielTemporalDAL.Update(FielInfo);
                    }
                    else
                    {
                        return fielTemporalDAL.Insert(FielInfo);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }

            return 0;
        }

        /// <summary>
        /// Builds the four mandatory entry fields in section 'E' at X 5, placed 20 units apart (Y
        /// 45, 65, 85 and 105). Tab indexes 12, 16, 20 and 24 follow the same top-to-bottom order.
        /// </summary>
        public CLS_Template_Field_Collection GetFieldCollectionStructure()
        {
            CLS_Template_Field_Collection mRetVal = new CLS_Template_Field_Collection();
            CLS_Template_Fields mField;

            #region Apartado Datos Generales

            mField = new CLS_Template_Fields();
            mField.Coord_X = 5;
            mField.Coord_Y = 45;
            mField.Description = "Archivo .cer";
            mField.Documentation = "";
            mField.FieldName = "RutaCertificado";
            mField.FieldType = "ARCHIVO";
            mField.isMandatory = true;
            mField.Length = 4000;
            mField.Width = 400;
            mField.SectionType = 'E';
            mField.TabIndex = 12;
            mRetVal.Add(mField);

            mField = new CLS_Template_Fields();
            mField.Coord_X = 5;
            mField.Coord_Y = 65;
            mField.Description = "Archivo .Key:";
            mField.Documentation = "";
            mField.FieldName = "RutaKey";
            mField.FieldType = "ARCHIVO";
            mField.isMandatory = true;
            mField.Length = 4000;
            mField.Width = 400;
            mField.SectionType = 'E';
            mField.TabIndex = 16;
            mRetVal.Add(mField);

            mField = new CLS_Template_Fields();
            mField.Coord_X = 5;
            mField.Coord_Y = 85;
            mField.Description = "RFC: ";
            mField.Documentation = "";
            mField.FieldName = "RFC";
            mField.FieldType = "TEXTO";
            mField.isMandatory = true;
            mField.Length = 250;
            mField.SectionType = 'E';
            mField.TabIndex = 20;
            mRetVal.Add(mField);

            mField = new CLS_Template_Fields();
            mField.Coord_X = 5;
            mField.Coord_Y = 105;
            mField.Description = "Clave Privada:";
            mField.Documentation = "";
            mField.FieldName = "ClavePrivada";
            mField.FieldType = "CLAVE";
            mField.isMandatory = true;
            mField.Length = 250;
            mField.SectionType = 'E';
            mField.TabIndex = 24;
            mField.isPassword = true;
            mRetVal.Add(mField);

            #endregion

            return mRetVal;
        }

        /// <summary>
        /// AssemblyName goes straight into the CLS_BookStructure. Folios start at 1, the header
        /// table takes the book name, and LastUser is the current global login.
        /// </summary>
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            string BookMemo = "Book para almacenar la información de la FIEL.";
            CLS_BookInfo mBookinfo = new CLS_BookInfo();

            mBookinfo.ActualFolio = 1;
            mBookinfo.InitialFolio = 1;
            mBookinfo.LastUser = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
            mBookinfo.Name = BookName;
            mBookinfo.Description = "FIEL Temporal.";
            mBookinfo.HeaderTableName = BookName;
            mBookinfo.Status = CLS_BookInfo.eStatus.Active;

            CLS_Template mTemplateInfo = new CLS_Template();
            mTemplateInfo.Description = BookName;
            mTemplateInfo.Version = TemplateVersion;
            mTemplateInfo.Fields = GetFieldCollectionStructure();

            return new CLS_BookStructure(AssemblyName, mBookinfo, BookMemo, mTemplateInfo);

        }


        #endregion
    }

}
