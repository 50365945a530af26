/*
 * Forwards supplier operations to a single CLS_PProveedores_DAL object held in a field, so
 * whatever connection string is set through ConnectionString applies to every data call made
 * afterwards. Every data call except Insertar catches any failure and throws a new Exception that
 * carries only the original message. The Book region touches no data layer. It builds the import
 * book definition in memory: GetBookStructure combines book metadata with a template named by
 * BookName and versioned by TemplateVersion. The template's thirteen-field layout comes from
 * GetFieldCollectionStructure.
 */
using System;
using System.Data;
using LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Paper.Catalogos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.Catalogos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper.Catalogos
{
    /// <summary>
    /// Each instance owns its own data-layer object, so two instances can point at different
    /// databases through their ConnectionString.
    /// </summary>
    public class CLS_PProveedores_BAL
    {
        #region Attributes
        /// <summary>
        /// Created with the instance and never replaced, so every method below talks to this same
        /// object and sees the same connection string.
        /// </summary>
        CLS_PProveedores_DAL m_PProveedoreDAL = new CLS_PProveedores_DAL();
        #endregion
        #region Constans
        /// <summary>
        /// Used three times in GetBookStructure: as the book Name, as its HeaderTableName, and as
        /// the template Description. Changing it renames all three at once.
        /// </summary>
        public const string BookName = "PProveedor";
        /// <summary>
        /// Stamped on the template built by GetBookStructure; nothing else here reads it.
        /// </summary>
        public const string TemplateVersion = "4.2.1.8";
        #endregion
        #region Properties
        /// <summary>
        /// Holds no value of its own: the getter and setter pass straight through to the data-layer
        /// object.
        /// </summary>
        public string ConnectionString
        {
            get
            {
                return m_PProveedoreDAL.ConnectionString;
            }
            set
            {
                m_PProveedoreDAL.ConnectionString = value;
            }
        }

        #endregion
        #region Methods
        /// <summary>
        /// Maps a row to an entity in the data layer. Any failure comes back as a plain Exception
        /// with only the message, so callers cannot catch the original exception type.
        /// </summary>
        public CLS_PProveedores_Info GetEntityObject(DataRow row)
        {
            try
            {
                return m_PProveedoreDAL.GetEntityObject(row);
            }
            catch (Exception ex)
            {
                // Only the message text survives; the inner exception is not attached.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// This call has no try/catch, so data-layer exceptions reach the caller unchanged. A null
        /// row returns 0 without calling the data layer at all.
        /// </summary>
        public int Insertar(DataRow Dr)
        {
            if (Dr != null)
            {
                return m_PProveedoreDAL.Insert(Dr);
            }
            return (0);
        }

        /// <summary>
        /// Picks update or insert from Id: an entity with Id 7 goes to Update, while one with Id 0
        /// or a negative Id goes to Insert. The returned int is whatever the chosen data-layer call
        /// returns.
        /// </summary>
        public int Save(CLS_PProveedores_Info PProveedoresInfo)
        {
            try
            {
                if (PProveedoresInfo != null)
                {
                    // Any positive Id is taken as an existing record; nothing here checks that the
                    // row exists before updating.
                    if (PProveedoresInfo.Id > 0)
                    {
                        return m_PProveedoreDAL.Update(PProveedoresInfo);
                    }
                    else
                    {
                        return m_PProveedoreDAL.Insert(PProveedoresInfo);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            // Reached only when the entity is null, because both branches above return.
            return (0);
        }
        /// <summary>
        /// Overload that loads a record by its numeric id instead of mapping a row already in hand.
        /// It wraps errors in the same way as the row overload.
        /// </summary>
        public CLS_PProveedores_Info GetEntityObject(int id)
        {
            try
            {
                return m_PProveedoreDAL.GetEntityObject(id);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Passes the tax id, name and number through unchanged; the meaning of the returned int is
        /// decided by the data layer.
        /// </summary>
        public int ValidarProveedor(string RFC, string NombreProveedor,string NumeroProveedor)
        {
            try
            {
                return(m_PProveedoreDAL.ValidarProveedor(RFC, NombreProveedor, NumeroProveedor));
            }
            catch(Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Delegates to the data layer's TruncateBook without arguments, so it acts on whatever
        /// connection string is set at the time of the call.
        /// </summary>
        public void TruncateBook()
        {
            try
            {
                m_PProveedoreDAL.TruncateBook();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// The filter value, including null or empty, is handed to the data layer as is.
        /// </summary>
        public DataTable ListaProveedores(string NumeroProveedor)
        {
            try
            {
                return (m_PProveedoreDAL.ListaProveedores(NumeroProveedor));
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        #endregion
        #region Ayudas
        /// <summary>
        /// The three parameterless queries below differ only in which data-layer query they run,
        /// and each wraps errors in the same way.
        /// </summary>
        public DataTable AyudaProveedores()
        {
            try
            {
                return (m_PProveedoreDAL.AyudaProveedores());
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        public DataTable GetProveedores()
        {
            try
            {
                return (m_PProveedoreDAL.GetProveedores());
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        public DataTable GetProveedoresE()
        {
            try
            {
                return (m_PProveedoreDAL.GetProveedoresE());
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        #endregion

        #region Book
        /// <summary>
        /// Builds a fresh collection on every call, so a caller can change the result without
        /// affecting later calls. The fields stack in one column at X 5, starting at Y 20 and
        /// stepping 20 per field: Vendor 20, Country 40, and so on to TipoRFC 260. TabIndex runs 0
        /// to 12 in the same order, and every field is TEXTO with width 112 and section 'E'.
        /// </summary>
        public CLS_Template_Field_Collection GetFieldCollectionStructure()
        {
            CLS_Template_Field_Collection PProveedoresFieldCollection = new CLS_Template_Field_Collection();
            // One variable is reused for every field, but a new CLS_Template_Fields is assigned
            // before each block of writes, so each Add stores a distinct object.
            CLS_Template_Fields PProveedores_Field;

            PProveedores_Field = new CLS_Template_Fields();
            PProveedores_Field.Coord_X = 5;
            PProveedores_Field.Coord_Y = 20;
            PProveedores_Field.Description = "Vendor";
            PProveedores_Field.Documentation = "";
            PProveedores_Field.FieldName = "Vendor";
            PProveedores_Field.FieldType = "TEXTO";
            // Length is the only size that varies between fields: 50 here, 15 for PostalCode, 20
            // for both tax numbers, 100 for Telephone1 and Email, and 1 for TipoRFC.
            PProveedores_Field.Length = 50;
            PProveedores_Field.Width = 112;
            PProveedores_Field.SectionType = 'E';
            // Adding a field means giving it the next TabIndex and a Y 20 beyond the last one, so
            // the column order and the tab order stay aligned.
            PProveedores_Field.TabIndex = 0;
            PProveedoresFieldCollection.Add(PProveedores_Field);

            PProveedores_Field = new CLS_Template_Fields();
            PProveedores_Field.Coord_X = 5;
            PProveedores_Field.Coord_Y = 40;
            PProveedores_Field.Description = "Country";
            PProveedores_Field.Documentation = "";
            PProveedores_Field.FieldName = "Country";
            PProveedores_Field.FieldType = "TEXTO";
            PProveedores_Field.Length = 50;
            PProveedores_Field.Width = 112;
            PProveedores_Field.SectionType = 'E';
            PProveedores_Field.TabIndex = 1;
            PProveedoresFieldCollection.Add(PProveedores_Field);

            PProveedores_Field = new CLS_Template_Fields();
            PProveedores_Field.Coord_X = 5;
            PProveedores_Field.Coord_Y = 60;
            PProveedores_Field.Description = "Name";
            PProveedores_Field.Documentation = "";
            PProveedores_Field.FieldName = "Name";
            PProveedores_Field.FieldType = "TEXTO";
            PProveedores_Field.Length = 50;
            PProveedores_Field.Width = 112;
            PProveedores_Field.SectionType = 'E';
            PProveedores_Field.TabIndex = 2;
            PProveedoresFieldCollection.Add(PProveedores_Field);

            PProveedores_Field = new CLS_Template_Fields();
            PProveedores_Field.Coord_X = 5;
            PProveedores_Field.Coord_Y = 80;
            PProveedores_Field.Description = "Name2";
            PProveedores_Field.Documentation = "";
            PProveedores_Field.FieldName = "Name2";
            PProveedores_Field.FieldType = "TEXTO";
            PProveedores_Field.Length = 50;
            PProveedores_Field.Width = 112;
            PProveedores_Field.SectionType = 'E';
            PProveedores_Field.TabIndex = 3;
            PProveedoresFieldCollection.Add(PProveedores_Field);

            PProveedores_Field = new CLS_Template_Fields();
            PProveedores_Field.Coord_X = 5;
            PProveedores_Field.Coord_Y = 100;
            PProveedores_Field.Description = "City";
            PProveedores_Field.Documentation = "";
            PProveedores_Field.FieldName = "City";
            PProveedores_Field.FieldType = "TEXTO";
            PProveedores_Field.Length = 50;
            PProveedores_Field.Width = 112;
            PProveedores_Field.SectionType = 'E';
            PProveedores_Field.TabIndex = 4;
            PProveedoresFieldCollection.Add(PProveedores_Field);

            PProveedores_Field = new CLS_Template_Fields();
            PProveedores_Field.Coord_X = 5;
            PProveedores_Field.Coord_Y = 120;
            PProveedores_Field.Description = "PostalCode";
            PProveedores_Field.Documentation = "";
            PProveedores_Field.FieldName = "PostalCode";
            PProveedores_Field.FieldType = "TEXTO";
            PProveedores_Field.Length = 15;
            PProveedores_Field.Width = 112;
            PProveedores_Field.SectionType = 'E';
            PProveedores_Field.TabIndex = 5;
            PProveedoresFieldCollection.Add(PProveedores_Field);

            PProveedores_Field = new CLS_Template_Fields();
            PProveedores_Field.Coord_X = 5;
            PProveedores_Field.Coord_Y = 140;
            PProveedores_Field.Description = "Street";
            PProveedores_Field.Documentation = "";
            PProveedores_Field.FieldName = "Street";
            PProveedores_Field.FieldType = "TEXTO";
            PProveedores_Field.Length = 50;
            PProveedores_Field.Width = 112;
            PProveedores_Field.SectionType = 'E';
            PProveedores_Field.TabIndex = 6;
            PProveedoresFieldCollection.Add(PProveedores_Field);

            PProveedores_Field = new CLS_Template_Fields();
            PProveedores_Field.Coord_X = 5;
            PProveedores_Field.Coord_Y = 160;
            PProveedores_Field.Description = "TaxNumber1";
            PProveedores_Field.Documentation = "";
            PProveedores_Field.FieldName = "TaxNumber1";
            PProveedores_Field.FieldType = "TEXTO";
            PProveedores_Field.Length = 20;
            PProveedores_Field.Width = 112;
            PProveedores_Field.SectionType = 'E';
            PProveedores_Field.TabIndex = 7;
            PProveedoresFieldCollection.Add(PProveedores_Field);

            PProveedores_Field = new CLS_Template_Fields();
            PProveedores_Field.Coord_X = 5;
            PProveedores_Field.Coord_Y = 180;
            PProveedores_Field.Description = "TaxNumber2";
            PProveedores_Field.Documentation = "";
            PProveedores_Field.FieldName = "TaxNumber2";
            PProveedores_Field.FieldType = "TEXTO";
            PProveedores_Field.Length = 20;
            PProveedores_Field.Width = 112;
            PProveedores_Field.SectionType = 'E';
            PProveedores_Field.TabIndex = 8;
            PProveedoresFieldCollection.Add(PProveedores_Field);

            PProveedores_Field = new CLS_Template_Fields();
            PProveedores_Field.Coord_X = 5;
            PProveedores_Field.Coord_Y = 200;
            PProveedores_Field.Description = "Telephone1";
            PProveedores_Field.Documentation = "";
            PProveedores_Field.FieldName = "Telephone1";
            PProveedores_Field.FieldType = "TEXTO";
            PProveedores_Field.Length = 100;
            PProveedores_Field.Width = 112;
            PProveedores_Field.SectionType = 'E';
            PProveedores_Field.TabIndex = 9;
            PProveedoresFieldCollection.Add(PProveedores_Field);

            PProveedores_Field = new CLS_Template_Fields();
            PProveedores_Field.Coord_X = 5;
            PProveedores_Field.Coord_Y = 220;
            PProveedores_Field.Description = "VATRegNo";
            PProveedores_Field.Documentation = "";
            PProveedores_Field.FieldName = "VATRegNo";
            PProveedores_Field.FieldType = "TEXTO";
            PProveedores_Field.Length = 50;
            PProveedores_Field.Width = 112;
            PProveedores_Field.SectionType = 'E';
            PProveedores_Field.TabIndex = 10;
            PProveedoresFieldCollection.Add(PProveedores_Field);

            PProveedores_Field = new CLS_Template_Fields();
            PProveedores_Field.Coord_X = 5;
            PProveedores_Field.Coord_Y = 240;
            PProveedores_Field.Description = "Email";
            PProveedores_Field.Documentation = "";
            PProveedores_Field.FieldName = "Email";
            PProveedores_Field.FieldType = "TEXTO";
            PProveedores_Field.Length = 100;
            PProveedores_Field.Width = 112;
            PProveedores_Field.SectionType = 'E';
            PProveedores_Field.TabIndex = 11;
            PProveedoresFieldCollection.Add(PProveedores_Field);

            PProveedores_Field = new CLS_Template_Fields();
            PProveedores_Field.Coord_X = 5;
            PProveedores_Field.Coord_Y = 260;
            PProveedores_Field.Description = "TipoRFC";
            PProveedores_Field.Documentation = "";
            PProveedores_Field.FieldName = "TipoRFC";
            PProveedores_Field.FieldType = "TEXTO";
            // A length of 1 limits this field to a single character.
            PProveedores_Field.Length = 1;
            PProveedores_Field.Width = 112;
            PProveedores_Field.SectionType = 'E';
            PProveedores_Field.TabIndex = 12;
            PProveedoresFieldCollection.Add(PProveedores_Field);

            return (PProveedoresFieldCollection);
        }

        /// <summary>
        /// AssemblyName is only passed through to CLS_BookStructure. Both folio counters start at 1
        /// and the book is created with status Opened.
        /// </summary>
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            CLS_Template PProveedoresTemplate;
            CLS_BookInfo PProveedoresBookDefinition;
            string PProveedoresDescription;

            // This description goes to CLS_BookStructure as its own argument and is separate from
            // the book definition's Description set below.
            PProveedoresDescription = "Book para Importacion de Proveedore Paper Auditanet.";
            PProveedoresBookDefinition = new CLS_BookInfo();
            PProveedoresBookDefinition.ActualFolio = 1;
            PProveedoresBookDefinition.InitialFolio = 1;
            // Read from gUsuario.Login when the method runs, so it records whoever is logged in at
            // that moment.
            PProveedoresBookDefinition.LastUser = gUsuario.Login;
            PProveedoresBookDefinition.Name = BookName;
            PProveedoresBookDefinition.Description = "Tabla para Importacion de Proveedores Paper.";
            PProveedoresBookDefinition.HeaderTableName = BookName;
            PProveedoresBookDefinition.Status = CLS_BookInfo.eStatus.Opened;
            PProveedoresTemplate = new CLS_Template();
            PProveedoresTemplate.Description = BookName;
            PProveedoresTemplate.Version = TemplateVersion;
            // The template's fields come from GetFieldCollectionStructure, so layout changes
            // belong there rather than here.
            PProveedoresTemplate.Fields = GetFieldCollectionStructure();
            return (new CLS_BookStructure(AssemblyName, PProveedoresBookDefinition, PProveedoresDescription, PProveedoresTemplate));
        }
        #endregion
    }
}
