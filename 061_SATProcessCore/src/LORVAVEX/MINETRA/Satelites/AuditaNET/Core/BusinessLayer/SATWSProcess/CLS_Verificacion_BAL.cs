/*
 * Defines the business layer for SAT request verification records kept in the eBook named
 * SATProcessVerification. It describes the book's layout and forwards saves and lookups to an
 * internal data-access object. GetBookStructure builds the book metadata and a template, taking
 * its fields from GetTemplateFields, which marks header fields with E and detail fields with D.
 * Save and SaveVerificacionInfo both look up an existing header by IdSolicitud before choosing
 * between insert and update. The data object is created once in the constructor and shared by
 * every later call, and most methods rewrap failures with their own name prefixed to the message.
 */
using System;
using System.Data;
using ConnectorSATCore.EntityObjects.Interfaces;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using CLS_Template = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
    public class CLS_Verificacion_BAL
    {
        /// <summary>
        /// Version string given to the template that GetBookStructure builds.
        /// </summary>
        public const string TemplateVersion = "1.0.0.6";
        /// <summary>
        /// Used as the book name, description and header table name, and with DET appended as the
        /// detail table name. It equals the data layer's BookName, so both layers address the same
        /// book.
        /// </summary>
        public const string BookName = "SATProcessVerification";
        /// <summary>
        /// Created once in the constructor; every data method below goes through this instance.
        /// </summary>
        CLS_Verificacion_DAL VerificacionDAL;
        public string ConnectionString { get; set; }
        /// <summary>
        /// A blank or whitespace-only argument leaves the data object on its parameterless
        /// constructor, which falls back to the system connection string. Any other value is passed
        /// on unchanged.
        /// </summary>
        public CLS_Verificacion_BAL(string ConnectionString = "")
        {
            if (!string.IsNullOrWhiteSpace(ConnectionString))
                this.VerificacionDAL = new CLS_Verificacion_DAL(ConnectionString);
            else
                this.VerificacionDAL = new CLS_Verificacion_DAL();
        }

        /// <summary>
        /// Combines a book info and a template into a CLS_BookStructure, passing AssemblyName
        /// through untouched. For example, the detail table name comes out as
        /// SATProcessVerificationDET.
        /// </summary>
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            try
            {
                //Información del Libro 
                CLS_BookInfo Book = new CLS_BookInfo();
                Book.Name = BookName;
                Book.Description = BookName;
                Book.HeaderTableName = BookName;
                Book.DetailTableName = BookName + "DET";
                Book.Status = CLS_BookInfo.eStatus.Active;
                //Plantilla
                CLS_Template Template = new CLS_Template();
                Template.Version = TemplateVersion;
                Template.Description = BookName;
                Template.Fields = GetTemplateFields();
                return new CLS_BookStructure(AssemblyName, Book, BookName, Template);
            }
            catch (Exception e)
            {
                // Rewraps as a plain Exception whose message is the inner message prefixed with
                // the method name.
                throw new Exception(string.Format("GetBookStructure: {0}", e.Message));
            }
        }

        /// <summary>
        /// Returns a new collection of twelve field definitions on each call: nine header fields
        /// (section E) followed by three detail fields (section D). All fields sit at X 5 and stack
        /// vertically, with Y rising by 21 per field from 5 to 236 and TabIndex rising by 4 from 0
        /// to 44.
        /// </summary>
        public CLS_Template_Field_Collection GetTemplateFields()
        {
            CLS_Template_Field_Collection FieldsCollection = new CLS_Template_Field_Collection();
            CLS_Template_Fields Field = new CLS_Template_Fields();
            // Cabecera 
            Field = new CLS_Template_Fields();
            // char.Parse on a one-character string yields that character, here E, which marks a
            // header field.
            Field.SectionType = char.Parse("E"); //Cabecera
            Field.FieldType = "TEXTO";
            Field.FieldName = "IdSolicitud";
            Field.Description = "Id Solicitud";
            Field.Coord_X = 5;
            Field.Coord_Y = 5;
            Field.Width = 112;
            Field.TabIndex = 0;
            FieldsCollection.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = char.Parse("E"); //Cabecera
            Field.FieldType = "TEXTO";
            Field.FieldName = "RFCSolicitante";
            Field.Description = "RFC Solicitante";
            Field.Coord_X = 5;
            Field.Coord_Y = 26;
            Field.Width = 112;
            Field.TabIndex = 4;
            FieldsCollection.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = char.Parse("E"); //Cabecera
            Field.FieldType = "TEXTO";
            Field.FieldName = "IdsPaquete";
            Field.Description = "Id Paquete";
            // 4000 matches the NVARCHAR(4000) size that AlterFieldsBySQL widens this column to.
            Field.Length = 4000;
            Field.Width = 250;
            Field.Coord_X = 5;
            Field.Coord_Y = 47;
            Field.Width = 112;
            Field.TabIndex = 8;
            FieldsCollection.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = char.Parse("E"); //Cabecera
            Field.FieldType = "NUMERO";
            // NUMERO fields correspond to the Numero field type the data layer uses when writing
            // NumeroCFDIs.
            Field.FieldName = "NumeroCFDIs";
            Field.Description = "Numero CFDI";
            Field.Coord_X = 5;
            Field.Coord_Y = 68;
            Field.Width = 112;
            Field.TabIndex = 12;
            FieldsCollection.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = char.Parse("E"); //Cabecera
            Field.FieldType = "TEXTO";
            Field.FieldName = "EstadoSolicitud";
            Field.Description = "Estado Solicitud";
            Field.Coord_X = 5;
            Field.Coord_Y = 89;
            Field.Width = 250;
            Field.TabIndex = 16;
            FieldsCollection.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = char.Parse("E"); //Cabecera
            Field.FieldType = "TEXTO";
            Field.FieldName = "CodigoEstadoSolicitud";
            Field.Description = "Codigo Estado Solicitud";
            Field.Coord_X = 5;
            Field.Coord_Y = 110;
            Field.Width = 112;
            Field.TabIndex = 20;
            FieldsCollection.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = char.Parse("E"); //Cabecera
            Field.FieldType = "TEXTO";
            Field.FieldName = "CodEstatus";
            Field.Description = "Codigo Estatus";
            Field.Coord_X = 5;
            Field.Coord_Y = 131;
            Field.Width = 112;
            Field.TabIndex = 24;
            FieldsCollection.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = char.Parse("E"); //Cabecera
            Field.FieldType = "TEXTO";
            Field.FieldName = "Mensaje";
            Field.Description = "Mensaje";
            // 1000 lines up with the StringLimit call of 1000 that the data layer applies to
            // Mensaje before writing.
            Field.Length = 1000;
            Field.Coord_X = 5;
            Field.Coord_Y = 152;
            Field.Width = 250;
            Field.TabIndex = 28;
            FieldsCollection.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = char.Parse("E"); //Cabecera
            Field.FieldType = "NUMERO";
            // This column is filled from the entity's Status property, not from a property of the
            // same name.
            Field.FieldName = "EstatusAuditaNET";
            Field.Description = "Estatus AuditaNET";
            Field.Coord_X = 5;
            Field.Coord_Y = 173;
            Field.Width = 112;
            Field.TabIndex = 32;
            FieldsCollection.Add(Field);
            //Detalle
            Field = new CLS_Template_Fields();
            // Detail fields; the data layer writes one detail row for each item in Paquetes.
            Field.SectionType = char.Parse("D"); //Detalle
            Field.FieldType = "TEXTO";
            Field.FieldName = "IdPaquete";
            Field.Description = "ID Paquete";
            Field.Coord_X = 5;
            Field.Coord_Y = 194;
            Field.Width = 112;
            Field.TabIndex = 36;
            Field.Length = 400;
            FieldsCollection.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = char.Parse("D"); //Detalle
            // SINO field; the data layer stores Downloaded as the string 1 or 0.
            Field.FieldType = "SINO";
            Field.FieldName = "Downloaded";
            Field.Description = "Download Status";
            Field.Coord_X = 5;
            Field.Coord_Y = 215;
            Field.Width = 112;
            Field.TabIndex = 40;
            FieldsCollection.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = char.Parse("D"); //Detalle
            Field.FieldType = "TEXTO";
            Field.FieldName = "Message";
            Field.Description = "Download Message";
            Field.Coord_X = 5;
            Field.Coord_Y = 236;
            Field.Width = 112;
            Field.TabIndex = 44;
            // The data layer trims this per-package message before writing it.
            Field.Length = 1000;
            FieldsCollection.Add(Field);

            return FieldsCollection;
        }

        /// <summary>
        /// Returns a header Id. If a header with the same IdSolicitud already exists with Id above
        /// zero, that Id is returned and nothing is written. Otherwise Id 0 leads to Insert and any
        /// other Id to Update. Example: IdSolicitud abc with no stored match and Id 0 goes to
        /// Insert.
        /// </summary>
        public int Save(CLS_VerificacionInfo VerificacionInfo)
        {
            try
            {
                if (VerificacionInfo != null)
                {
                    //Buscar si no existe en caso de existir regresar el ID de este
                    CLS_VerificacionInfo VerificacionResult = VerificacionDAL.GetEntityObjectByFilter(string.Format("{0}='{1}'", "IdSolicitud", VerificacionInfo.IdSolicitud?.Replace("'", "''")));
                    if (VerificacionResult != null && VerificacionResult.Id > 0)
                    {
                        return VerificacionResult.Id;
                    }
                    if (VerificacionInfo.Id == 0)
                    {
                        return VerificacionDAL.Insert(VerificacionInfo);
                    }
                    else
                    {
                        return VerificacionDAL.Update(VerificacionInfo);
                    }
                }
                else
                {
                    // A null argument throws here, and the catch below rewraps it with the Save
                    // prefix.
                    throw new Exception("No recibí el parámetro correcto para guardar los datos.");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Save: {0}", ex.Message));
            }
        }

        /// <summary>
        /// With no match on IdSolicitud, the incoming object is inserted. With a match, the stored
        /// record is updated instead, after IdsPaquete and Paquetes are copied over only where the
        /// stored ones are blank or null. The other incoming header values are not applied on that
        /// path. The method returns whatever Insert or Update returns.
        /// </summary>
        public int SaveVerificacionInfo(CLS_VerificacionInfo VerificacionInfo)
        {
            try
            {
                //Buscar Existencia
                CLS_VerificacionInfo VerificacionResult = VerificacionDAL.GetEntityObjectByFilter("IdSolicitud = '" + VerificacionInfo.IdSolicitud?.Replace("'", "''") + "'");

                // Fills gaps only: a stored non-blank IdsPaquete is kept even if a different value
                // arrives.
                if (VerificacionResult != null && string.IsNullOrWhiteSpace(VerificacionResult.IdsPaquete) && !string.IsNullOrWhiteSpace(VerificacionInfo.IdsPaquete))
                {
                    VerificacionResult.IdsPaquete = VerificacionInfo.IdsPaquete;
                }
                // The stored Paquetes is null when the data layer found no detail rows, so
                // incoming packages are taken only in that case.
                if (VerificacionResult != null && VerificacionResult.Paquetes == null && VerificacionInfo.Paquetes != null)
                {
                    VerificacionResult.Paquetes = VerificacionInfo.Paquetes;
                }

                if (VerificacionResult == null)
                {
                    return VerificacionDAL.Insert(VerificacionInfo);
                }
                else
                {
                    // The stored object carries the existing Id, which Update passes on to
                    // identify the book entry.
                    return VerificacionDAL.Update(VerificacionResult);
                }
            }
            catch (Exception ex)
            {
                throw new Exception("SaveVerificacionInfo: " + ex.Message);
            }
        }

        /// <summary>
        /// Loads a record by its NUM_DOC value; the data layer returns null when no header row
        /// matches.
        /// </summary>
        public CLS_VerificacionInfo GetEntityObject(long Id)
        {
            try
            {
                return VerificacionDAL.GetEntityObject(Id);

            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObject: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Builds an entity from an already fetched header row, which also triggers loading its
        /// package rows.
        /// </summary>
        public CLS_VerificacionInfo GetEntityObject(DataRow Row)
        {
            try
            {
                return VerificacionDAL.GetEntityObject(Row);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObject: {0}", ex.Message));
            }
        }

        /// <summary>
        /// filter is a raw SQL condition appended after WHERE NUM_DOC&gt;0 AND. An empty filter
        /// returns null without querying.
        /// </summary>
        public CLS_VerificacionInfo GetEntityObjectByFilter(string filter)
        {
            try
            {
                return VerificacionDAL.GetEntityObjectByFilter(filter);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByFilter: {0}", ex.Message));
            }
        }

        /// <summary>
        /// No wrapping here; the data layer already prefixes its own errors and keeps the inner
        /// exception.
        /// </summary>
        public CLS_VerificacionInfo GetVerificacionbyIdSolicitudSAT(string IdSolicitud)
        {
            return VerificacionDAL.GetVerificacionbyIdSolicitudSAT(IdSolicitud);
        }

        /// <summary>
        /// Widens the IdsPaquete header column to NVARCHAR(4000) when it is shorter; the data layer
        /// discards any error from this step.
        /// </summary>
        public void AlterFieldsBySQL()
        {
            VerificacionDAL.AlterFieldsBySQL();
        }
    }
}
