using System;
using System.Collections.Generic;
using SATProcessCore.DataLayer.SATProcess;

namespace SATProcessCore.BusinessLayer.SATProcess
{
    /// <summary>
    /// Business wrapper over the data class for the reconciliation log book; every call goes
    /// through the one data-layer instance created here.
    /// </summary>
    public class CLS_BitacoraCuadre_AUD_BAL
    {
        /// <summary>
        /// The connection string lives on this data-layer instance, so it must be set through
        /// ConnectionString before any read or write.
        /// </summary>
        private CLS_BitacoraCuadre_AUD_DAL BitacoraCuadre_AUDDAL = new CLS_BitacoraCuadre_AUD_DAL();
        /// <summary>
        /// Stamped on the template in GetBookStructure; if the field list below changes, this value
        /// is the only version marker the template carries.
        /// </summary>
        private string TemplateVersion = "1.0.0.2";
        public const string BookName = "BitacoraCuadre_AUD";

        public string ConnectionString
        {
            get { return BitacoraCuadre_AUDDAL.ConnectionString; }
            set { BitacoraCuadre_AUDDAL.ConnectionString = value; }
        }

        /// <summary>
        /// Obtiene el registro de la bitácora de cuadre con el Id indicado
        /// </summary>
        /// <param name="Id">El Id del registro</param>
        /// <returns>El registro encontrado o null si no existe</returns>
        public SATProcessCore.EntityObjects.SATProcess.CLS_BitacoraCuadre_AUD_Info GetEntityObject(int Id)
        {
            try
            {
                SATProcessCore.EntityObjects.SATProcess.CLS_BitacoraCuadre_AUD_Info ObjInfo = BitacoraCuadre_AUDDAL.GetEntityObject(Id);

                // A record with an Id of 0 or less is treated like a missing one, so callers only
                // ever get null or a record with a positive Id.
                if (ObjInfo != null && ObjInfo.Id > 0)
                {
                    return ObjInfo;
                }

                return null;
            }
            catch (Exception ex)
            {
                // Only the message is kept when the exception is wrapped; the inner exception and
                // its stack trace are lost.
                throw new Exception("CLS_BitacoraCuadre_AUD_BAL.GetEntityObject: " + ex.Message);
            }
        }

        /// <summary>
        /// Obtiene el registro de la bitácora de cuadre para el año, mes y proyecto indicados
        /// </summary>
        /// <param name="Anio">El año a buscar</param>
        /// <param name="Mes">El Mes a buscar</param>
        /// <param name="ProjectId">El Id del proyecto</param>
        /// <returns>El registro encontrado o null si no existe</returns>
        public SATProcessCore.EntityObjects.SATProcess.CLS_BitacoraCuadre_AUD_Info GetEntityObjectbyAnioMesProjectId(int Anio, string Mes, int ProjectId)
        {
            try
            {
                SATProcessCore.EntityObjects.SATProcess.CLS_BitacoraCuadre_AUD_Info ObjInfo = BitacoraCuadre_AUDDAL.GetEntityObjectbyAnioMesProjectId(Anio, Mes, ProjectId);

                // As in GetEntityObject, a non-positive Id counts as not found and null is
                // returned.
                if (ObjInfo != null && ObjInfo.Id > 0)
                {
                    return ObjInfo;
                }

                return null;
            }
            catch (Exception ex)
            {
                // The prefix names GetEntityObjectbyAnioMes, not the full method name, so search
                // the log for that text.
                throw new Exception("CLS_BitacoraCuadre_AUD_BAL.GetEntityObjectbyAnioMes: " + ex.Message);
            }
        }

        /// <summary>
        /// Guarda el registro en la tabla BitacoraCuadre_AUD de acuerdo a la entidad especificada
        /// </summary>
        /// <param name="BitacoraCuadre_AUDInfo">La entidad a guardar</param>
        /// <returns>El Id del registro guardado, o 0 si no se guardó</returns>
        public int Save(SATProcessCore.EntityObjects.SATProcess.CLS_BitacoraCuadre_AUD_Info BitacoraCuadre_AUDInfo)
        {
            try
            {
                // A null entity skips both branches and ends at the final return of 0, so 0 means
                // both "nothing saved" and "null input".
                if (BitacoraCuadre_AUDInfo != null)
                {
                    // An Id of 0 means a new row and the Insert result is returned; any other Id
                    // is updated, and the same Id comes back only if at least one row was
                    // affected.
                    if (BitacoraCuadre_AUDInfo.Id == 0)
                        return BitacoraCuadre_AUDDAL.Insert(BitacoraCuadre_AUDInfo);
                    else
                        return (BitacoraCuadre_AUDDAL.Update(BitacoraCuadre_AUDInfo) > 0 ? BitacoraCuadre_AUDInfo.Id : 0);
                }
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_BitacoraCuadre_AUD_BAL.Save: " + ex.Message);
            }
            return 0;
        }

        /// <summary>
        /// Unlike the other methods, this one passes data-layer exceptions up without wrapping
        /// them.
        /// </summary>
        public int Delete(int Id)
        {
            return BitacoraCuadre_AUDDAL.Delete(Id);
        }

        /// <summary>
        /// Obtiene la última verificación registrada
        /// </summary>
        /// <param name="anio">Numero del año</param>
        /// <returns>regresa el campo requerido del último cuadre </returns>
        internal string GetLastVerification(int anio)
        {
            return BitacoraCuadre_AUDDAL.GetLastVerification(anio);
        }

        /// <summary>
        /// Obtiene un objeto de tipo LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure con la estructura del eBook
        /// </summary>
        /// <param name="AssemblyName">Nombre del emsamblado</param>
        /// <returns>Regresa el objeto LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure</returns>
        public LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            try
            {
                //Se crea un objeto de tipo CLS_BookInfo
                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo BookInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo();
                //Se asigna a la propiedad Name el nombre del eBook
                BookInfo.Name = BookName;
                //Se asigna a la propiedad Description la descripción del eBook
                BookInfo.Description = BookName;
                //Se asigna a la propiedad HeaderTableName el nombre de la tabla maestra del eBook
                BookInfo.HeaderTableName = BookName;
                //Se asigna a la propiedad DetailTableName el nombre de la tabla detallada del eBook
                BookInfo.DetailTableName = "BitacoraCuadre_AUDDET";
                // The header and detail table names come from BookName plus the "DET" suffix, so
                // renaming BookName also changes the header table the book points to.
                BookInfo.IsForModule = true;
                //Se crea un objeto de tipo CLS_Template
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template Template = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template(BookName);
                //Se asigna a la propiedad Description la deskripción de la plantilla
                Template.Description = BookName;
                //Se asigna a Field el objeto de la función GetFieldCollection correspondiente a la colección de campos del eBook
                Template.Fields = GetTemplateFieldCollection();
                Template.Version = TemplateVersion;

                //Retorna un objeto de tipo CLS_BookStructure con la estructura del eBook y la plantilla correspondiente
                return new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, BookInfo, BookName, Template);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetBookStructure:  {0}", ex.Message));
            }
        }

        /// <summary>
        /// Colección de campos para la plantilla del eBook BitacoraCuadre_AUD
        /// </summary>
        /// <returns>Retorna un objeto de tipo LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection</returns>
        public LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection GetTemplateFieldCollection()
        {
            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection TempCollection = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection();

            //Field = Coord_X, Coord_Y, FieldName, Description, FieldType, Letter, Width, Length, isMandatory, BaseField, Hide, MultiLine, Read_Only, IsEmail, DefaultValue, SectionType
            List<string> liFields = new List<string>();
            // Each entry is a 16-value comma-separated record in the order given above. No value
            // may contain a comma, or the Split below shifts every later index.
            liFields.Add(string.Format("{0},{1},{2},ProjectId,Numero,A,{3},{4},Si,0,No,No,No,No,,E", 0, 0, "ProjectId", 112, 50));
            liFields.Add(string.Format("{0},{1},{2},Anio,Numero,B,{3},{4},Si,0,No,No,No,No,,E", 0, 25, "Anio", 112, 50));
            // The Letter slot is left empty because only "Numero" fields read it, so this Texto
            // field gets no letter.
            liFields.Add(string.Format("{0},{1},{2},Mes,Texto,,{3},{4},Si,0,No,No,No,No,,E", 0, 50, "Mes", 112, 50));
            liFields.Add(string.Format("{0},{1},{2},Metadatos,Numero,C,{3},{4},Si,0,No,No,No,No,,E", 0, 75, "Metadatos", 112, 50));
            liFields.Add(string.Format("{0},{1},{2},CFDI,Numero,D,{3},{4},Si,0,No,No,No,No,,E", 0, 100, "CFDI", 112, 50));
            // Field rows are spaced 25 apart in Coord_Y, from 0 up to 325 for Mensaje; a new field
            // should continue that step.
            liFields.Add(string.Format("{0},{1},{2},Cuadrado,SINO,,{3},{4},Si,0,No,No,No,No,,E", 0, 125, "Cuadrado", 112, 50));
            liFields.Add(string.Format("{0},{1},{2},FechaVerificacion,Fecha,,{3},{4},Si,0,No,No,No,No,,E", 0, 150, "FechaVerificacion", 112, 50));
            // Here the description ("Fecha Nuevos CFDIs") and the stored field name
            // (Fha_Nuevos_CFDI) differ; the third format argument is what becomes FieldName.
            liFields.Add(string.Format("{0},{1},{2},Fecha Nuevos CFDIs,Fecha,,{3},{4},Si,0,No,No,No,No,,E", 0, 175, "Fha_Nuevos_CFDI", 112, 50));
            liFields.Add(string.Format("{0},{1},{2},Proyecto,Texto,,{3},{4},Si,0,No,No,No,No,,E", 0, 200, "Proyecto", 112, 256));
            liFields.Add(string.Format("{0},{1},{2},Empresa,Texto,,{3},{4},Si,0,No,No,No,No,,E", 0, 225, "Empresa", 112, 256));
            liFields.Add(string.Format("{0},{1},{2},Fecha Inicio,Fecha,,{3},{4},Si,0,No,No,No,No,,E", 0, 250, "FechaInicio", 112, 50));
            liFields.Add(string.Format("{0},{1},{2},Fecha Fin,Fecha,,{3},{4},Si,0,No,No,No,No,,E", 0, 275, "FechaFin", 112, 50));
            liFields.Add(string.Format("{0},{1},{2},Resultado,Texto,,{3},{4},Si,0,No,No,No,No,,E", 0, 300, "Resultado", 112, 256));
            // The last two numbers are Width and Length; Mensaje allows 4000 characters, compared
            // with 50 or 256 for the others.
            liFields.Add(string.Format("{0},{1},{2},Mensaje,Texto,,{3},{4},Si,0,No,No,No,No,,E", 0, 325, "Mensaje", 112, 4000));

            int TabIndex = 0;
            int increaseTabIndex = 5;
            foreach (string Field in liFields)
            {
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields TemplateField = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
                string[] Values = Field.Split(',');
                // The tab index goes up before it is assigned, so the fields get 5, 10, 15 and so
                // on, and there is room to insert fields between them.
                TabIndex += increaseTabIndex;
                TemplateField.Coord_X = Convert.ToInt32(Values[0]);
                TemplateField.Coord_Y = Convert.ToInt32(Values[1]);
                TemplateField.TabIndex = TabIndex;
                TemplateField.FieldName = Values[2];
                TemplateField.Description = Values[3];

                // A type not listed here leaves FieldType unset, and no error is raised.
                switch (Values[4])
                {
                    case "Texto":
                        TemplateField.FieldType = "TEXTO";
                        break;
                    case "Clave":
                        TemplateField.FieldType = "CLAVE";
                        break;
                    case "Numero":
                        TemplateField.FieldType = "NUMERO";
                        TemplateField.Letter = Values[5];
                        break;
                    case "Fecha":
                        TemplateField.FieldType = "FECHA";
                        break;
                    case "Archivo":
                        TemplateField.FieldType = "ARCHIVO";
                        break;
                    case "SINO":
                        TemplateField.FieldType = "SINO";
                        break;
                }

                TemplateField.Width = Convert.ToInt32(Values[6]);

                // A length of "0" means the Length property is left at its default instead of
                // being set to 0.
                if (Values[7] != "0")
                    TemplateField.Length = Convert.ToInt32(Values[7]);

                TemplateField.isMandatory = (Values[8] == "Si" ? true : false);

                if (Values[9] != "0")
                    TemplateField.BaseField = Convert.ToInt32(Values[9]);

                TemplateField.Hide = (Values[10] == "Si" ? true : false);
                TemplateField.MultiLine = (Values[11] == "Si" ? true : false);
                TemplateField.Read_Only = (Values[12] == "Si" ? true : false);
                TemplateField.IsEmail = (Values[13] == "Si" ? true : false);
                TemplateField.DefaultValue = Values[14];

                // Only "E" or "D" set SectionType and ActualizaChecka; every field here uses "E".
                if (Values[15] == "E")
                {
                    TemplateField.SectionType = 'E';
                    TemplateField.ActualizaChecka = true;
                }
                else if (Values[15] == "D")
                {
                    TemplateField.SectionType = 'D';
                    TemplateField.ActualizaChecka = true;
                }

                TempCollection.Add(TemplateField);
            }
            return TempCollection;
        }
    }
}
