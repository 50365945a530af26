/*
 * Wraps a supplier data-access object with pass-through calls and builds the description of a
 * supplier import book. Each instance creates its own data-access object, and ConnectionString
 * reads and writes that object's setting, so it should be set before other calls. Most methods
 * forward their arguments unchanged and re-raise failures as a plain Exception. Save picks update
 * or insert from the entity's Id. The import section assembles a thirteen-field text template and
 * wraps it, with book metadata, into a CLS_BookStructure.
 */
using System;
using System.Data;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Paper.Catalogos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.Catalogos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper.Catalogos
{
    public class CLS_PProveedores_BAL
    {
        #region [ Properties ]

        /// <summary>
        /// Created once per instance and used by every data method here, so connection settings
        /// applied through ConnectionString hold for all later calls on the same object.
        /// </summary>
        private CLS_PProveedores_DAL m_PProveedoreDAL = new CLS_PProveedores_DAL();
        /// <summary>
        /// Keeps no value of its own: both accessors go straight to the data-access object, so
        /// reading it returns whatever that object currently holds.
        /// </summary>
        public string ConnectionString
        {
            get { return this.m_PProveedoreDAL.ConnectionString; }
            set { this.m_PProveedoreDAL.ConnectionString = value; }
        }
        #endregion

        #region [ Constructors ]
        public CLS_PProveedores_BAL()
        { }
        #endregion

        #region [ Methods ]

        /// <summary>
        /// Maps a DataRow to an entity through the data-access object. The catch keeps only the
        /// message text, so callers receive a plain Exception with no original type, stack trace or
        /// inner exception; the other wrapped methods below behave the same way.
        /// </summary>
        public CLS_PProveedores_Info GetEntityObject(DataRow row)
        {
            try
            {
                return this.m_PProveedoreDAL.GetEntityObject(row);

            }
            catch (Exception Ex)
            {
                throw new Exception(Ex.Message);
            }
        }
        /// <summary>
        /// Has no try/catch, so exceptions from the data-access Insert reach the caller with their
        /// original type. A null row returns 0 without calling the data-access object.
        /// </summary>
        public int Insertar(DataRow Dr)
        {
            if (Dr != null)
            {
                return this.m_PProveedoreDAL.Insert(Dr);
            }

            return 0;
        }
        /// <summary>
        /// Returns whatever count or value the chosen data-access call returns. A null entity skips
        /// both calls and falls through to return 0.
        /// </summary>
        public int Save(CLS_PProveedores_Info PProveedoresInfo)
        {
            try
            {
                if (PProveedoresInfo != null)
                {
                    // Any positive Id counts as an existing record: Id 15 goes to Update, while Id
                    // 0 or -3 goes to Insert.
                    if (PProveedoresInfo.Id > 0)
                    {
                        return this.m_PProveedoreDAL.Update(PProveedoresInfo);
                    }
                    else
                    {
                        return this.m_PProveedoreDAL.Insert(PProveedoresInfo);
                    }
                }
            }
            catch (Exception Ex)
            {
                throw new Exception(Ex.Message);
            }
            // Reached only when PProveedoresInfo is null, because both branches above return.
            return 0;
        }
        /// <summary>
        /// Loads by numeric id, the same lookup as the DataRow overload but starting from a key.
        /// </summary>
        public CLS_PProveedores_Info GetEntityObject(int id)
        {
            try
            {
                return this.m_PProveedoreDAL.GetEntityObject(id);
            }
            catch (Exception Ex)
            {
                throw new Exception(Ex.Message);
            }
        }
        /// <summary>
        /// Passes the three strings unchanged; the returned integer is whatever the data-access
        /// check produces, and no checks happen here.
        /// </summary>
        public int ValidarProveedor(string RFC, string NombreProveedor, string NumeroProveedor)
        {
            try
            {
                return this.m_PProveedoreDAL.ValidarProveedor(RFC, NombreProveedor, NumeroProveedor);
            }
            catch (Exception Ex)
            {
                throw new Exception(Ex.Message);
            }
        }
        /// <summary>
        /// Forwards with no guard or confirmation, so the data-access action runs on every call.
        /// </summary>
        public void TruncateBook()
        {
            try
            {
                this.m_PProveedoreDAL.TruncateBook();
            }
            catch (Exception Ex)
            {
                throw new Exception(Ex.Message);
            }
        }
        /// <summary>
        /// NumeroProveedor reaches the data-access query as given, with no trimming or null check
        /// here.
        /// </summary>
        public DataTable ListaProveedores(string NumeroProveedor)
        {
            try
            {
                return this.m_PProveedoreDAL.ListaProveedores(NumeroProveedor);
            }
            catch (Exception Ex)
            {
                throw new Exception(Ex.Message);
            }
        }
        public DataTable AyudaProveedores()
        {
            try
            {
                return this.m_PProveedoreDAL.AyudaProveedores();
            }
            catch (Exception Ex)
            {
                throw new Exception(Ex.Message);
            }
        }
        public DataTable GetProveedores()
        {
            try
            {
                return this.m_PProveedoreDAL.GetProveedores();
            }
            catch (Exception Ex)
            {
                throw new Exception(Ex.Message);
            }
        }
        public DataTable GetProveedoresE()
        {
            try
            {
                return this.m_PProveedoreDAL.GetProveedoresE();
            }
            catch (Exception Ex)
            {
                throw new Exception(Ex.Message);
            }
        }
        #endregion

        #region [ ImportadorExportador ]

        /// <summary>
        /// Used in GetBookStructure as the book Name, its HeaderTableName and the template
        /// Description, so changing it renames all three together.
        /// </summary>
        public const string BookName = "PProveedor";
        /// <summary>
        /// Copied onto Template.Version each time a book structure is built.
        /// </summary>
        public const string TemplateVersion = "4.2.1.8";


        /// <summary>
        /// Builds a new collection on each call with thirteen text fields, all in section 'E' at X
        /// 5 and width 112. Only Y, TabIndex, name and Length change from field to field.
        /// </summary>
        public CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection GetFieldCollectionStructure()
        {

            CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection FieldCollection = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection();
            CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();


            // Layout rule kept by every field below: Y = 20 + 20 × TabIndex. For example, Country
            // has TabIndex 1, so Y is 40, and TipoRFC has TabIndex 12, so Y is 260. A field
            // inserted mid-list needs both values shifted on every field after it.
            Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            Field.Coord_X = 5;
            Field.Coord_Y = 20;
            Field.Description = "Vendor";
            Field.Documentation = "";
            Field.FieldName = "Vendor";
            Field.FieldType = "TEXTO";
            // Length is the field's character limit, and Width stays 112 for all fields. Most
            // fields allow 50 characters; the exceptions are set individually below.
            Field.Length = 50;
            Field.Width = 112;
            Field.SectionType = 'E';
            Field.TabIndex = 0;
            FieldCollection.Add(Field);

            Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            Field.Coord_X = 5;
            Field.Coord_Y = 40;
            Field.Description = "Country";
            Field.Documentation = "";
            Field.FieldName = "Country";
            Field.FieldType = "TEXTO";
            Field.Length = 50;
            Field.Width = 112;
            Field.SectionType = 'E';
            Field.TabIndex = 1;
            FieldCollection.Add(Field);


            Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            Field.Coord_X = 5;
            Field.Coord_Y = 60;
            Field.Description = "Name";
            Field.Documentation = "";
            Field.FieldName = "Name";
            Field.FieldType = "TEXTO";
            Field.Length = 50;
            Field.Width = 112;
            Field.SectionType = 'E';
            Field.TabIndex = 2;
            FieldCollection.Add(Field);



            Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            Field.Coord_X = 5;
            Field.Coord_Y = 80;
            Field.Description = "Name2";
            Field.Documentation = "";
            Field.FieldName = "Name2";
            Field.FieldType = "TEXTO";
            Field.Length = 50;
            Field.Width = 112;
            Field.SectionType = 'E';
            Field.TabIndex = 3;
            FieldCollection.Add(Field);

            Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            Field.Coord_X = 5;
            Field.Coord_Y = 100;
            Field.Description = "City";
            Field.Documentation = "";
            Field.FieldName = "City";
            Field.FieldType = "TEXTO";
            Field.Length = 50;
            Field.Width = 112;
            Field.SectionType = 'E';
            Field.TabIndex = 4;
            FieldCollection.Add(Field);

            Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            Field.Coord_X = 5;
            Field.Coord_Y = 120;
            Field.Description = "PostalCode";
            Field.Documentation = "";
            Field.FieldName = "PostalCode";
            Field.FieldType = "TEXTO";
            // PostalCode allows 15 characters, unlike the 50 used by most fields.
            Field.Length = 15;
            Field.Width = 112;
            Field.SectionType = 'E';
            Field.TabIndex = 5;
            FieldCollection.Add(Field);

            Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            Field.Coord_X = 5;
            Field.Coord_Y = 140;
            Field.Description = "Street";
            Field.Documentation = "";
            Field.FieldName = "Street";
            Field.FieldType = "TEXTO";
            Field.Length = 50;
            Field.Width = 112;
            Field.SectionType = 'E';
            Field.TabIndex = 6;
            FieldCollection.Add(Field);

            Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            Field.Coord_X = 5;
            Field.Coord_Y = 160;
            Field.Description = "TaxNumber1";
            Field.Documentation = "";
            Field.FieldName = "TaxNumber1";
            Field.FieldType = "TEXTO";
            // TaxNumber1 and TaxNumber2 each allow 20 characters.
            Field.Length = 20;
            Field.Width = 112;
            Field.SectionType = 'E';
            Field.TabIndex = 7;
            FieldCollection.Add(Field);

            Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            Field.Coord_X = 5;
            Field.Coord_Y = 180;
            Field.Description = "TaxNumber2";
            Field.Documentation = "";
            Field.FieldName = "TaxNumber2";
            Field.FieldType = "TEXTO";
            Field.Length = 20;
            Field.Width = 112;
            Field.SectionType = 'E';
            Field.TabIndex = 8;
            FieldCollection.Add(Field);

            Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            Field.Coord_X = 5;
            Field.Coord_Y = 200;
            Field.Description = "Telephone1";
            Field.Documentation = "";
            Field.FieldName = "Telephone1";
            Field.FieldType = "TEXTO";
            // Telephone1 and Email allow 100 characters, the largest limit in the template.
            Field.Length = 100;
            Field.Width = 112;
            Field.SectionType = 'E';
            Field.TabIndex = 9;
            FieldCollection.Add(Field);

            Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            Field.Coord_X = 5;
            Field.Coord_Y = 220;
            Field.Description = "VATRegNo";
            Field.Documentation = "";
            Field.FieldName = "VATRegNo";
            Field.FieldType = "TEXTO";
            Field.Length = 50;
            Field.Width = 112;
            Field.SectionType = 'E';
            Field.TabIndex = 10;
            FieldCollection.Add(Field);

            Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            Field.Coord_X = 5;
            Field.Coord_Y = 240;
            Field.Description = "Email";
            Field.Documentation = "";
            Field.FieldName = "Email";
            Field.FieldType = "TEXTO";
            Field.Length = 100;
            Field.Width = 112;
            Field.SectionType = 'E';
            Field.TabIndex = 11;
            FieldCollection.Add(Field);

            Field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            Field.Coord_X = 5;
            Field.Coord_Y = 260;
            Field.Description = "TipoRFC";
            Field.Documentation = "";
            Field.FieldName = "TipoRFC";
            Field.FieldType = "TEXTO";
            // TipoRFC holds a single character.
            Field.Length = 1;
            Field.Width = 112;
            Field.SectionType = 'E';
            Field.TabIndex = 12;
            FieldCollection.Add(Field);

            // Fields were added in TabIndex order 0 to 12, so collection order matches tab order.
            return FieldCollection;
        }
        /// <summary>
        /// Combines book metadata, a fixed procedure text and the field template into one
        /// structure. AssemblyName is passed through unchanged.
        /// </summary>
        public CoreFoundation.eBook.BusinessLayer.CLS_BookStructure GetBookStructure(string AssemblyName)
        {

            string Procedimiento = "Book para Importacion de Proveedore Paper Auditanet.";


            CoreFoundation.eBook.EntityObjects.CLS_BookInfo Book = new CoreFoundation.eBook.EntityObjects.CLS_BookInfo();
            // A new book starts with both its initial and current folio at 1.
            Book.ActualFolio = 1;
            Book.InitialFolio = 1;
            // Reads the login from the global user object at call time, so that global user must
            // be set before this method runs.
            Book.LastUser = PROCNASA.GLOBAL.gUsuario.Login;
            Book.Name = BookName;
            Book.Description = "Tabla para Importacion de Proveedores Paper.";
            Book.HeaderTableName = BookName;
            // Marked Empty, because the structure only describes the book and loads no rows.
            Book.Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Empty;

            CoreFoundation.eBook.BusinessLayer.CLS_Template Template = new CoreFoundation.eBook.BusinessLayer.CLS_Template();
            Template.Description = BookName;
            Template.Version = TemplateVersion;
            // Gets a new field collection from GetFieldCollectionStructure, so each book structure
            // has its own field objects.
            Template.Fields = GetFieldCollectionStructure();
            return new CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, Book, Procedimiento, Template);
        }

        #endregion [ ImportadorExportador ]

    }
}
