/*
 * Contract for download center template field records. It provides lookups by id or by
 * scheduled-document id, DataRow mapping, save, and both a logical and a plain delete. It also has
 * sixteen GetOrCreateView methods, each returning an Int32.
 */
using System;
using System.Collections.Generic;
using System.Data;
using SATProcessCore.EntityObjects.DownloadCenter;

namespace SATProcessCore.BusinessLayer.DownloadCenter.Interfaces
{
    public interface IDownloadCenterTemplateFields
    {
        List<CLS_DownloadCenterTemplateFields_Info> GetEntityObjects();
        CLS_DownloadCenterTemplateFields_Info GetEntityObject(Int32 Id);
        /// <summary>
        /// Looks up the single template field record tied to one scheduled document id.
        /// </summary>
        CLS_DownloadCenterTemplateFields_Info GetEntityObjectByIdDocumentoProgramado(Int32 IdDocumentoProgramado);
        CLS_DownloadCenterTemplateFields_Info GetEntityObject(DataRow row);
        Int32 Save(CLS_DownloadCenterTemplateFields_Info DocumentTypeInfo);
        /// <summary>
        /// Logical and plain delete both take only the record Id and return Int32.
        /// </summary>
        Int32 LogicallyDelete(Int32 Id);
        Int32 Delete(Int32 Id);
        /// <summary>
        /// The sixteen GetOrCreateView methods follow the same order as the sixteen DownloadCenter
        /// eDocumentType members, from CFDI (FACTURAS) through AcuseDeCancelacion.
        /// </summary>
        Int32 GetOrCreateViewDowloadCenterCFDI();
        Int32 GetOrCreateViewDowloadCenterMetadatos();
        Int32 GetOrCreateViewDowloadCenterREPS();
        Int32 GetOrCreateViewDowloadCenterRetenciones();
        Int32 GetOrCreateViewDowloadCenterDeclaracionAnual();
        Int32 GetOrCreateViewDowloadCenterDeclaracionProvisional();
        Int32 GetOrCreateViewDowloadCenterDeclaracionMensual();
        Int32 GetOrCreateViewDowloadCenterDeclaracionRIF();
        Int32 GetOrCreateViewDowloadCenterDevoluciones();
        Int32 GetOrCreateViewDowloadCenterContabilidadElectronica();
        Int32 GetOrCreateViewDowloadCenterIngresos();
        Int32 GetOrCreateViewDowloadCenterEgresos();
        Int32 GetOrCreateViewDowloadCenterPagos();
        Int32 GetOrCreateViewDowloadCenterSituacionFiscal();
        Int32 GetOrCreateViewDowloadCenterOpinionDeCumplimiento();
        Int32 GetOrCreateViewDowloadCenterAcuseDeCancelacion();
    }
}
