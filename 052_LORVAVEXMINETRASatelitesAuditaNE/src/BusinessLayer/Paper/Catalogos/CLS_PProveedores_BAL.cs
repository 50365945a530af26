/*
 * Acts as the business layer for the supplier import book, forwarding almost every call to one
 * shared data-access object and defining the book's template. ConnectionString passes straight
 * through to that object, so it must be set before any data call. Most wrappers catch any
 * exception and rethrow a plain Exception that carries only the original message. Save chooses
 * between update and insert by the entity's Id. GetBookStructure builds the book metadata and a
 * template whose field list comes from GetFieldCollectionStructure, so both methods must change
 * together when a column is added.
 */
using System;
using System.Data;
using LORVAVEX.EVRERA.EO;
using LORVAVEX.EVRERA.EO.General;
using LORVAVEX.SATELITES.EntityObject.Auditanet;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using CLS_Template_Field_Collection = LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;

using LORVAVEX.MINETRA.Satelites.AuditaNET.Core;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Paper.Catalogos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.Catalogos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper.Catalogos
{
    public class CLS_PProveedores_BAL
    {
        /// <summary>
        /// Used three times in GetBookStructure: as the book name, as the header table name and as
        /// the template description.
        /// </summary>
        public const String BookName = "PProveedor";
        /// <summary>
        /// Stamped on the template built in GetBookStructure.
        /// </summary>
        public const String TemplateVersion = "4.2.1.8";

        /// <summary>
        /// The single data-access instance behind every method here, so the ConnectionString set
        /// through this class applies to all of them.
        /// </summary>
        CLS_PProveedores_DAL m_PProveedoreDAL = new CLS_PProveedores_DAL();
        /// <summary>
        /// Stores nothing itself; reads and writes go straight to the data-access object.
        /// </summary>
        public String ConnectionString { get { return m_PProveedoreDAL.ConnectionString; } set { m_PProveedoreDAL.ConnectionString = value; } }

        public CLS_PProveedores_Info GetEntityObject(DataRow row)
        {
            try
            {
                return m_PProveedoreDAL.GetEntityObject(row);
            }
            catch (Exception ex)
            {
                // Callers receive a plain Exception with only the message text, so they cannot
                // catch by the original exception type.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// A null row returns 0 without touching the data layer. There is no try/catch here, so
        /// data-layer exceptions reach the caller unchanged.
        /// </summary>
        public int Insertar(DataRow Dr)
        {
            if (Dr != null)
            {
                return m_PProveedoreDAL.Insert(Dr);
            }
            return 0;
        }

        /// <summary>
        /// An Id above zero means an existing record and calls Update; zero or negative calls
        /// Insert. For example, Id 7 updates and Id 0 inserts. The returned int is whatever the
        /// chosen data-layer call returns.
        /// </summary>
        public int Save(CLS_PProveedores_Info PProveedoresInfo)
        {
            try
            {
                if (PProveedoresInfo != null)
                {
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
            // Reached only when the entity passed in is null.
            return 0;
        }

        /// <summary>
        /// Overload that looks the entity up by numeric id rather than mapping an existing DataRow.
        /// </summary>
        public CLS_PProveedores_Info GetEntityObject(Int32 id)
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
        /// Passes all three values unchanged; the meaning of the returned int is decided by the
        /// data layer.
        /// </summary>
        public int ValidarProveedor(string RFC, String NombreProveedor, String NumeroProveedor)
        {
            try
            {
                return m_PProveedoreDAL.ValidarProveedor(RFC, NombreProveedor, NumeroProveedor);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Delegates clearing the book's table to the data layer, with the same message-only
        /// rethrow as the other wrappers.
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
        /// Filters by supplier number in the data layer and returns its DataTable as is.
        /// </summary>
        public System.Data.DataTable ListaProveedores(String NumeroProveedor)
        {
            try
            {
                return m_PProveedoreDAL.ListaProveedores(NumeroProveedor);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        public System.Data.DataTable AyudaProveedores()
        {
            try
            {
                return m_PProveedoreDAL.AyudaProveedores();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        public System.Data.DataTable GetProveedores()
        {
            try
            {
                return m_PProveedoreDAL.GetProveedores();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        public System.Data.DataTable GetProveedoresE()
        {
            try
            {
                return m_PProveedoreDAL.GetProveedoresE();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Builds 13 text fields, all of type TEXTO, in section 'E', at X 5 and width 112. Y grows
        /// by 20 per field from 20, so TabIndex n sits at Y = 20 + 20n; TipoRFC at TabIndex 12
        /// lands at Y 260. Length is 50 unless set otherwise: PostalCode 15, TaxNumber1 and
        /// TaxNumber2 20, Telephone1 and Email 100, TipoRFC 1.
        /// </summary>
        public CLS_Template_Field_Collection GetFieldCollectionStructure()
        {

            CLS_Template_Field_Collection FieldCollection = new CLS_Template_Field_Collection();
            // tf is reassigned to a fresh instance before each field, so every entry added to the
            // collection is a separate object.
            CLS_Template_Fields tf;
            tf = new CLS_Template_Fields();
            tf.Coord_X = 5; tf.Coord_Y = 20; tf.Description = "Vendor"; tf.Documentation = ""; tf.FieldName = "Vendor"; tf.FieldType = "TEXTO"; tf.Length = 50; tf.Width = 112; tf.SectionType = 'E'; tf.TabIndex = 0; FieldCollection.Add(tf);
            tf = new CLS_Template_Fields();
            tf.Coord_X = 5; tf.Coord_Y = 40; tf.Description = "Country"; tf.Documentation = ""; tf.FieldName = "Country"; tf.FieldType = "TEXTO"; tf.Length = 50; tf.Width = 112; tf.SectionType = 'E'; tf.TabIndex = 1; FieldCollection.Add(tf);
            tf = new CLS_Template_Fields();
            tf.Coord_X = 5; tf.Coord_Y = 60; tf.Description = "Name"; tf.Documentation = ""; tf.FieldName = "Name"; tf.FieldType = "TEXTO"; tf.Length = 50; tf.Width = 112; tf.SectionType = 'E'; tf.TabIndex = 2; FieldCollection.Add(tf);
            tf = new CLS_Template_Fields();
            tf.Coord_X = 5; tf.Coord_Y = 80; tf.Description = "Name2"; tf.Documentation = ""; tf.FieldName = "Name2"; tf.FieldType = "TEXTO"; tf.Length = 50; tf.Width = 112; tf.SectionType = 'E'; tf.TabIndex = 3; FieldCollection.Add(tf);
            tf = new CLS_Template_Fields();
            tf.Coord_X = 5; tf.Coord_Y = 100; tf.Description = "City"; tf.Documentation = ""; tf.FieldName = "City"; tf.FieldType = "TEXTO"; tf.Length = 50; tf.Width = 112; tf.SectionType = 'E'; tf.TabIndex = 4; FieldCollection.Add(tf);
            tf = new CLS_Template_Fields();
            tf.Coord_X = 5; tf.Coord_Y = 120; tf.Description = "PostalCode"; tf.Documentation = ""; tf.FieldName = "PostalCode"; tf.FieldType = "TEXTO"; tf.Length = 15; tf.Width = 112; tf.SectionType = 'E'; tf.TabIndex = 5; FieldCollection.Add(tf);
            tf = new CLS_Template_Fields();
            tf.Coord_X = 5; tf.Coord_Y = 140; tf.Description = "Street"; tf.Documentation = ""; tf.FieldName = "Street"; tf.FieldType = "TEXTO"; tf.Length = 50; tf.Width = 112; tf.SectionType = 'E'; tf.TabIndex = 6; FieldCollection.Add(tf);
            tf = new CLS_Template_Fields();
            tf.Coord_X = 5; tf.Coord_Y = 160; tf.Description = "TaxNumber1"; tf.Documentation = ""; tf.FieldName = "TaxNumber1"; tf.FieldType = "TEXTO"; tf.Length = 20; tf.Width = 112; tf.SectionType = 'E'; tf.TabIndex = 7; FieldCollection.Add(tf);
            tf = new CLS_Template_Fields();
            tf.Coord_X = 5; tf.Coord_Y = 180; tf.Description = "TaxNumber2"; tf.Documentation = ""; tf.FieldName = "TaxNumber2"; tf.FieldType = "TEXTO"; tf.Length = 20; tf.Width = 112; tf.SectionType = 'E'; tf.TabIndex = 8; FieldCollection.Add(tf);
            tf = new CLS_Template_Fields();
            tf.Coord_X = 5; tf.Coord_Y = 200; tf.Description = "Telephone1"; tf.Documentation = ""; tf.FieldName = "Telephone1"; tf.FieldType = "TEXTO"; tf.Length = 100; tf.Width = 112; tf.SectionType = 'E'; tf.TabIndex = 9; FieldCollection.Add(tf);
            tf = new CLS_Template_Fields();
            tf.Coord_X = 5; tf.Coord_Y = 220; tf.Description = "VATRegNo"; tf.Documentation = ""; tf.FieldName = "VATRegNo"; tf.FieldType = "TEXTO"; tf.Length = 50; tf.Width = 112; tf.SectionType = 'E'; tf.TabIndex = 10; FieldCollection.Add(tf);
            tf = new CLS_Template_Fields();
            tf.Coord_X = 5; tf.Coord_Y = 240; tf.Description = "Email"; tf.Documentation = ""; tf.FieldName = "Email"; tf.FieldType = "TEXTO"; tf.Length = 100; tf.Width = 112; tf.SectionType = 'E'; tf.TabIndex = 11; FieldCollection.Add(tf);
            tf = new CLS_Template_Fields();
            tf.Coord_X = 5; tf.Coord_Y = 260; tf.Description = "TipoRFC"; tf.Documentation = ""; tf.FieldName = "TipoRFC"; tf.FieldType = "TEXTO"; tf.Length = 1; tf.Width = 112; tf.SectionType = 'E'; tf.TabIndex = 12; FieldCollection.Add(tf);
            return FieldCollection;
        }


        /// <summary>
        /// Combines book metadata with the template from GetFieldCollectionStructure. AssemblyName
        /// is passed through unchanged to the CLS_BookStructure constructor.
        /// </summary>
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            string BookDescription = "Book para Importacion de Proveedore Paper Auditanet.";
            CLS_BookInfo BookInfo = new CLS_BookInfo();
            // Both folio counters start at 1 for a newly defined book.
            BookInfo.ActualFolio = 1;
            BookInfo.InitialFolio = 1;
            // Taken from the globally logged-in user at call time, so the result depends on who is
            // logged in when this runs.
            BookInfo.LastUser = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
            BookInfo.Name = BookName;
            BookInfo.Description = "Tabla para Importacion de Proveedores Paper.";
            BookInfo.HeaderTableName = BookName;
            // The book is defined with status Cerrado.
            BookInfo.Status = CLS_BookInfo.eStatus.Cerrado;

            CLS_Template template = new CLS_Template();
            template.Description = BookName;
            template.Version = TemplateVersion;
            template.Fields = GetFieldCollectionStructure();

            return new CLS_BookStructure(AssemblyName, BookInfo, BookDescription, template);
        }
    }
}
