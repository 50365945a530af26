using System;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.ERP;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP
{
    /// <summary>
    /// The payments reconciled or un-reconciled by hand (book of CLS_ConciliacionManualREP_DAL, the columns of CLS_ConciliacionManualREP_Info), written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_ConciliacionManualREP_BAL
    {
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, CLS_ConciliacionManualREP_DAL.BookName, "Conciliación manual de complementos de pago", "NoDocumentoPago", "UUID", "Descripcion", "MensajeAnterior", "ErrorAnterior", "Accion", "Fecha:FECHA", "Usuario");
        }

        private const string MensajeForzado = "OK - Conciliado Manualmente por diferencias";

        /// <summary>
        /// Forces the payments (those the SAT holds with differing data): each payment and its invoices with differences are
        /// marked reconciled by hand in the reconciliation book, the action is logged with the payment's former messages, and a
        /// FORCE step hands the window its row (Id), the new messages and the invoices.
        /// </summary>
        public void AplicarConciliacionManual(CLS_BackgroundCallBack CallBack, List<CLS_ConciliacionManualREP_Info> Pagos)
        {
            Procesar(CallBack, Pagos, true);
        }

        /// <summary>Undoes the forcing of the payments: their former messages come back from the log, which records the undoing.</summary>
        public void EliminarConciliacionManual(CLS_BackgroundCallBack CallBack, List<CLS_ConciliacionManualREP_Info> Pagos)
        {
            Procesar(CallBack, Pagos, false);
        }

        private void Procesar(CLS_BackgroundCallBack CallBack, List<CLS_ConciliacionManualREP_Info> Pagos, bool Forzar)
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "BEGIN" });
                DataLayer.ERP.CLS_PagoConciliado_DAL PagoDAL = new DataLayer.ERP.CLS_PagoConciliado_DAL();
                CLS_ConciliacionManualREP_DAL ManualDAL = new CLS_ConciliacionManualREP_DAL();
                foreach (CLS_ConciliacionManualREP_Info Pago in Pagos)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = string.Format("Pago {0}", Pago.NoDocumentoPago) });
                    string Mensajes = MensajeForzado, Errores = "OK";
                    if (Forzar)
                    {
                        foreach (DataRow Factura in PagoDAL.getFacturasPago(Pago.NoDocumentoPago, Pago.UUID)?.Rows ?? new DataTable().Rows)
                        {
                            string UUIDFactura = Convert.ToString(Factura["UUIDFactura"]);
                            PagoDAL.ActualizarMensajesFacturaREPConciliado(Pago.NoDocumentoPago, Pago.UUID, UUIDFactura, Mensajes, Errores, "1", "1");
                            Pago.Detalles.Add(new CLS_ConciliacionManualFacturasREP_Info { FacturaUUID = UUIDFactura, Mensajes = Mensajes, Errores = Errores });
                        }
                    }
                    else
                    {
                        CLS_ConciliacionManualREP_Info Forzado = ManualDAL.GetEntityObjectByNoDocumentoPago(Pago.NoDocumentoPago, Pago.UUID, "FORZADO");
                        if (Forzado != null)
                        {
                            Mensajes = Forzado.MensajeAnterior;
                            Errores = Forzado.ErrorAnterior;
                            ManualDAL.Delete(Forzado.Id);
                        }
                        else
                        {
                            Mensajes = Pago.MensajeAnterior;
                            Errores = Pago.ErrorAnterior;
                        }
                    }
                    PagoDAL.ActualizarMensajesREPConciliado(Pago.NoDocumentoPago, Pago.UUID, Mensajes, Errores, "1", Forzar ? "1" : "0", Forzar);
                    ManualDAL.Insert(Pago);
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FORCE", IntValue = Pago.Id, MssgGral = Mensajes, MssgDet = Errores, StrValue = Forzar ? "SI" : "NO", Obj = Pago });
                }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED", MssgGral = "Proceso finalizado" });
            }
            catch (Exception ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = string.Format("ConciliacionManual: {0}", ex.Message) });
            }
        }

        /// <summary>The log of the actions taken by hand on the payment (document number and UUID).</summary>
        public DataSet getHistorialConciliacion(string NoDocumentoPago, string UUID)
        {
            DataSet ds = new DataSet();
            ds.Tables.Add(new CLS_ConciliacionManualREP_DAL().GetHistorial(NoDocumentoPago, UUID));
            return ds;
        }
    }
}
