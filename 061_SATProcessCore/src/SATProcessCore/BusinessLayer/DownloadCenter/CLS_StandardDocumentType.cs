/*
 * Seeds and maintains the download center's document types together with their default download
 * schedules. SaveDocumentType writes a type through the injected IDocumentType store, then writes
 * each of its schedules through IDefaultDocumentTypeSchedules after stamping them with the type's
 * key. CreateDocumentsDefault loads the two built-in types by key with
 * GetDocumentsWithDefaultValues, builds any missing type or schedule in memory, and passes the
 * result to SaveDocumentType before storing a capture layout for it. Both injected stores are used
 * by every method without null checks.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using SATProcessCore.BusinessLayer.DownloadCenter.Interfaces;
using SATProcessCore.EntityObjects.DownloadCenter;
using ServerZeroCore.Global;
using System;
using System.Collections.Generic;
using System.Linq;

namespace SATProcessCore.BusinessLayer.DownloadCenter
{
    public class CLS_StandardDocumentType
    {
        /// <summary>
        /// Store for document type records, used to look a type up by key, to list all types, and
        /// to write a type in SaveDocumentType.
        /// </summary>
        public IDocumentType DocumentType;
        /// <summary>
        /// Store for schedule records, queried by document key or by schedule name and written once
        /// per schedule in SaveDocumentType.
        /// </summary>
        public IDefaultDocumentTypeSchedules DefaultDocumentTypeSchedules;

        public CLS_StandardDocumentType(IDocumentType DocumentType, IDefaultDocumentTypeSchedules DefaultDocumentTypeSchedules)
        {
            this.DocumentType = DocumentType;
            this.DefaultDocumentTypeSchedules = DefaultDocumentTypeSchedules;
        }

        /// <summary>
        /// Returns the id reported by DocumentType.Save. Schedules are written only when that id is
        /// positive and DefaultValues holds at least one entry, so an id of 0 or less returns
        /// without touching schedules.
        /// </summary>
        public Int32 SaveDocumentType(CLS_DocumentType_Info DocumentTypeInfo)
        {
            try
            {
                if (DocumentTypeInfo == null)
                {
                    // Even this error leaves through the catch below, so the caller sees the
                    // message "SaveDocumentType: Parametros incompletos.".
                    throw new Exception("Parametros incompletos.");
                }

                Int32 DocumentTypeId = DocumentType.Save(DocumentTypeInfo);

                if (DocumentTypeId > 0 && DocumentTypeInfo.DefaultValues != null && DocumentTypeInfo.DefaultValues.Count > 0)
                {
                    foreach (CLS_DefaultDocumentTypeSchedules_Info DefaultValues in DocumentTypeInfo.DefaultValues)
                    {
                        // Each schedule's key is overwritten with the parent's key before saving,
                        // so a schedule built with a different or empty key still ends up linked
                        // to this type.
                        DefaultValues.DocumentKey = DocumentTypeInfo.DocumentKey;
                        // Schedules are saved one at a time. If one throws, the loop stops there,
                        // the remaining schedules are not saved and no id is returned.
                        DefaultDocumentTypeSchedules.Save(DefaultValues);
                    }
                }

                return DocumentTypeId;
            }
            catch (Exception ex)
            {
                // Rewrapping keeps only the message text, so the original exception type and stack
                // trace do not reach the caller.
                throw new Exception("SaveDocumentType: " + ex.Message);
            }
        }

        /// <summary>
        /// Each type is reloaded by key, and a schedule is added to the in-memory list only when no
        /// schedule with that name is found. A type that already exists is still passed to
        /// SaveDocumentType, together with the schedules loaded for it.
        /// </summary>
        public void CreateDocumentsDefault()
        {
            try
            {
                CLS_DocumentType_Info DocumentType_Info = null;
                // Used only to obtain the view id when a type has to be built.
                CLS_DownloadCenterTemplateFields_BAL DownloadCenterTemplateFields_BAL = new("");

                DocumentType_Info = GetDocumentsWithDefaultValues("CD_METADATOS");

                if (DocumentType_Info == null)
                {
                    // A newly built type gets its ViewId from
                    // GetOrCreateViewDowloadCenterMetadatos, while a loaded type keeps its stored
                    // ViewId.
                    DocumentType_Info = new()
                    {
                        DocumentKey = "CD_METADATOS",
                        Name = "Metadatos",
                        Status = true,
                        ViewId = DownloadCenterTemplateFields_BAL.GetOrCreateViewDowloadCenterMetadatos()
                    };
                }

                // A freshly built type starts without a list, and a loaded one holds whatever the
                // schedule store returned, so the list is created here before any Add.
                if (DocumentType_Info.DefaultValues == null)
                {
                    DocumentType_Info.DefaultValues = new();
                }

                CLS_DefaultDocumentTypeSchedules_Info DefaultDocumentTypeSchedulesInfo = null;
                // The lookup is by schedule name alone, not by document key, so a schedule of that
                // name under any type counts as present and no new one is built.
                DefaultDocumentTypeSchedulesInfo = DefaultDocumentTypeSchedules.GetEntityObjectByName("Descarga diaria");

                if (DefaultDocumentTypeSchedulesInfo == null)
                {
                    // Daily entry: interval 4 with the Ultimos rule and the Dias unit, run at
                    // 00:30. All entries built here share one fixed date in DefaultExecutionTime
                    // and differ only in time of day. DefaultData joins the string values of the
                    // day, week, month and year units with "|" between them.
                    DocumentType_Info.DefaultValues.Add(DefaultDocumentTypeSchedulesInfo = new()
                    {
                        Name = "Descarga diaria",
                        DocumentKey = "CD_METADATOS",
                        Automatic = true,
                        Manual = true,
                        Status = true,
                        DefaultInterval = 4,
                        DefaultRule = Enumeradores.StringEnum.GetStringValue(Enumeradores.eReglasGenerales.Ultimos),
                        DefaultUnitOfTime = Enumeradores.StringEnum.GetStringValue(Enumeradores.eUnidadesTiempo.Dias),
                        DefaultPeriodicity = Enumeradores.ePeriodicidad.Diario,
                        DefaultExecutionTime = new DateTime(2000, 1, 1, 0, 30, 0),
                        DefaultData = Enumeradores.StringEnum.GetStringValue(Enumeradores.eUnidadesTiempo.Dias) + "|" + Enumeradores.StringEnum.GetStringValue(Enumeradores.eUnidadesTiempo.Semanas) + "|" + Enumeradores.StringEnum.GetStringValue(Enumeradores.eUnidadesTiempo.Meses) + "|" + Enumeradores.StringEnum.GetStringValue(Enumeradores.eUnidadesTiempo.Años)
                    });
                }



                DefaultDocumentTypeSchedulesInfo = DefaultDocumentTypeSchedules.GetEntityObjectByName("Repaso semanal");

                if (DefaultDocumentTypeSchedulesInfo == null)
                {
                    // Weekly entry: interval 1 in the Semanas unit, run only on Sunday at 14:00.
                    DocumentType_Info.DefaultValues.Add(DefaultDocumentTypeSchedulesInfo = new()
                    {
                        Name = "Repaso semanal",
                        DocumentKey = "CD_METADATOS",
                        Automatic = true,
                        Manual = true,
                        Status = true,
                        DefaultInterval = 1,
                        DefaultRule = Enumeradores.StringEnum.GetStringValue(Enumeradores.eReglasGenerales.Ultimos),
                        DefaultUnitOfTime = Enumeradores.StringEnum.GetStringValue(Enumeradores.eUnidadesTiempo.Semanas),
                        DefaultPeriodicity = Enumeradores.ePeriodicidad.Semanal,
                        DefaultDaysOfWeek = new DayOfWeek[1] { DayOfWeek.Sunday },
                        DefaultExecutionTime = new DateTime(2000, 1, 1, 14, 0, 0),
                        DefaultData = Enumeradores.StringEnum.GetStringValue(Enumeradores.eUnidadesTiempo.Dias) + "|" + Enumeradores.StringEnum.GetStringValue(Enumeradores.eUnidadesTiempo.Semanas) + "|" + Enumeradores.StringEnum.GetStringValue(Enumeradores.eUnidadesTiempo.Meses) + "|" + Enumeradores.StringEnum.GetStringValue(Enumeradores.eUnidadesTiempo.Años)
                    });
                }



                DefaultDocumentTypeSchedulesInfo = DefaultDocumentTypeSchedules.GetEntityObjectByName("Repaso quincenal");

                if (DefaultDocumentTypeSchedulesInfo == null)
                {
                    // This entry pairs a 15-day interval with monthly periodicity, the MismosDias
                    // rule and day of month 16, run at 15:00.
                    DocumentType_Info.DefaultValues.Add(DefaultDocumentTypeSchedulesInfo = new()
                    {
                        Name = "Repaso quincenal",
                        DocumentKey = "CD_METADATOS",
                        Automatic = true,
                        Manual = true,
                        Status = true,
                        DefaultInterval = 15,
                        DefaultRule = Enumeradores.StringEnum.GetStringValue(Enumeradores.eReglasGenerales.Ultimos),
                        DefaultUnitOfTime = Enumeradores.StringEnum.GetStringValue(Enumeradores.eUnidadesTiempo.Dias),
                        DefaultPeriodicity = Enumeradores.ePeriodicidad.Mensual,
                        DefaultMonthRule = Enumeradores.eReglasMensuales.MismosDias,
                        DefaultDaysOfMonth = new int[1] { 16 },
                        DefaultExecutionTime = new DateTime(2000, 1, 1, 15, 0, 0),
                        DefaultData = Enumeradores.StringEnum.GetStringValue(Enumeradores.eUnidadesTiempo.Dias) + "|" + Enumeradores.StringEnum.GetStringValue(Enumeradores.eUnidadesTiempo.Semanas) + "|" + Enumeradores.StringEnum.GetStringValue(Enumeradores.eUnidadesTiempo.Meses) + "|" + Enumeradores.StringEnum.GetStringValue(Enumeradores.eUnidadesTiempo.Años)
                    });
                }



                DefaultDocumentTypeSchedulesInfo = DefaultDocumentTypeSchedules.GetEntityObjectByName("Repaso mensual");

                if (DefaultDocumentTypeSchedulesInfo == null)
                {
                    // Interval 1 in the Meses unit, run monthly on day 7 at 15:00.
                    DocumentType_Info.DefaultValues.Add(DefaultDocumentTypeSchedulesInfo = new()
                    {
                        Name = "Repaso mensual",
                        DocumentKey = "CD_METADATOS",
                        Automatic = true,
                        Manual = true,
                        Status = true,
                        DefaultInterval = 1,
                        DefaultRule = Enumeradores.StringEnum.GetStringValue(Enumeradores.eReglasGenerales.Ultimos),
                        DefaultUnitOfTime = Enumeradores.StringEnum.GetStringValue(Enumeradores.eUnidadesTiempo.Meses),
                        DefaultPeriodicity = Enumeradores.ePeriodicidad.Mensual,
                        DefaultMonthRule = Enumeradores.eReglasMensuales.MismosDias,
                        DefaultDaysOfMonth = new int[1] { 7 },
                        DefaultExecutionTime = new DateTime(2000, 1, 1, 15, 0, 0),
                        DefaultData = Enumeradores.StringEnum.GetStringValue(Enumeradores.eUnidadesTiempo.Dias) + "|" + Enumeradores.StringEnum.GetStringValue(Enumeradores.eUnidadesTiempo.Semanas) + "|" + Enumeradores.StringEnum.GetStringValue(Enumeradores.eUnidadesTiempo.Meses) + "|" + Enumeradores.StringEnum.GetStringValue(Enumeradores.eUnidadesTiempo.Años)
                    });
                }

                // Saves the type and every schedule now in DefaultValues, both the loaded ones and
                // the ones just added, each stamped with CD_METADATOS.
                SaveDocumentType(DocumentType_Info);
                // The layout is keyed by the type's Name and DocumentKey as they stand after
                // loading or building, and its text comes from the Layout_Metadatos project
                // resource.
                CLS_ControlsLayouts.SaveLayout("xSPP120010", "CtrL_BookCapture_" + DocumentType_Info.Name, DocumentType_Info.DocumentKey, Properties.Resources.Layout_Metadatos.ToString());





                // Same steps for the second built-in type, which gets one default schedule plus
                // its own view and layout resource. This part runs only if the first type and its
                // layout were saved without an exception.
                DocumentType_Info = GetDocumentsWithDefaultValues("CD_CFDI");

                if (DocumentType_Info == null)
                {
                    DocumentType_Info = new()
                    {
                        DocumentKey = "CD_CFDI",
                        Name = "CFDI",
                        Status = true,
                        ViewId = DownloadCenterTemplateFields_BAL.GetOrCreateViewDowloadCenterCFDI()
                    };
                }

                if (DocumentType_Info.DefaultValues == null)
                {
                    DocumentType_Info.DefaultValues = new();
                }



                // Also found by name alone. It runs daily with interval 4 in days, at 03:30.
                DefaultDocumentTypeSchedulesInfo = DefaultDocumentTypeSchedules.GetEntityObjectByName("CFDI diario");

                if (DefaultDocumentTypeSchedulesInfo == null)
                {
                    DocumentType_Info.DefaultValues.Add(DefaultDocumentTypeSchedulesInfo = new()
                    {
                        Name = "CFDI diario",
                        DocumentKey = "CD_CFDI",
                        Automatic = true,
                        Manual = true,
                        Status = true,
                        DefaultInterval = 4,
                        DefaultRule = Enumeradores.StringEnum.GetStringValue(Enumeradores.eReglasGenerales.Ultimos),
                        DefaultUnitOfTime = Enumeradores.StringEnum.GetStringValue(Enumeradores.eUnidadesTiempo.Dias),
                        DefaultPeriodicity = Enumeradores.ePeriodicidad.Diario,
                        DefaultExecutionTime = new DateTime(2000, 1, 1, 3, 30, 0),
                        DefaultData = Enumeradores.StringEnum.GetStringValue(Enumeradores.eUnidadesTiempo.Dias) + "|" + Enumeradores.StringEnum.GetStringValue(Enumeradores.eUnidadesTiempo.Semanas) + "|" + Enumeradores.StringEnum.GetStringValue(Enumeradores.eUnidadesTiempo.Meses) + "|" + Enumeradores.StringEnum.GetStringValue(Enumeradores.eUnidadesTiempo.Años)
                    });
                }

                SaveDocumentType(DocumentType_Info);
                CLS_ControlsLayouts.SaveLayout("xSPP120010", "CtrL_BookCapture_" + DocumentType_Info.Name, DocumentType_Info.DocumentKey, Properties.Resources.Layout_Facturas.ToString());
            }
            catch (Exception ex)
            {
                // A failure inside SaveDocumentType reaches the caller with both prefixes, as
                // "CreateDocumentsDefault: SaveDocumentType: ...".
                throw new Exception("CreateDocumentsDefault: " + ex.Message);
            }
        }

        /// <summary>
        /// Returns every type with its schedules attached by key, using one schedule query per
        /// type. A null or empty list from the store is returned as it is.
        /// </summary>
        public List<CLS_DocumentType_Info> GetDocumentsWithDefaultValues()
        {
            List<CLS_DocumentType_Info> DocumentType_Info = DocumentType.GetDocumentsTypes();

            if (DocumentType_Info != null && DocumentType_Info.Any())
            {
                // Inside the loop the name DocumentType refers to the list item, which hides the
                // DocumentType field of this class.
                foreach (CLS_DocumentType_Info DocumentType in DocumentType_Info)
                {
                    DocumentType.DefaultValues = DefaultDocumentTypeSchedules.GetDocumentsByDocumentKey(DocumentType.DocumentKey);

                }
            }

            return DocumentType_Info;
        }

        /// <summary>
        /// Returns null when no type has this key, which CreateDocumentsDefault reads as "build a
        /// new type". Otherwise the schedules are fetched with the key passed in.
        /// </summary>
        public CLS_DocumentType_Info GetDocumentsWithDefaultValues(String DocumentKey)
        {
            CLS_DocumentType_Info DocumentType_Info = null;
            DocumentType_Info = DocumentType.GetEntityObjectByDocumentKey(DocumentKey);

            if (DocumentType_Info == null)
            {
                return DocumentType_Info;
            }

            DocumentType_Info.DefaultValues = DefaultDocumentTypeSchedules.GetDocumentsByDocumentKey(DocumentKey);

            return DocumentType_Info;
        }
    }
}
