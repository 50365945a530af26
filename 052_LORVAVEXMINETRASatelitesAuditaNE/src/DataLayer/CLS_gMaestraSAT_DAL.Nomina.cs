using System;
using System.Globalization;
using System.Text;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>
    /// The payroll receipt of a CFDI downloaded from the SAT (complement Nómina 1.1 or 1.2), written from the Save
    /// methods that call it: the statements that store it in the SAT receipts' book (gRecibosSAT, table
    /// gReciboSATTablename) tied to the master record @IdMaestra, in the form of this class's other Build* methods.
    /// The calling batch declares @BookId_gRecibo and @IdgRecibo.
    /// </summary>
    public partial class CLS_gMaestraSAT_DAL
    {
        public string BuildNomina11String(CLS_gMaestraInfo MaestraInfo, string ComprobanteHeaderTableName, CFDLib.Entities.NominaEntity Nomina, string gReciboSATTablename, LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante ComprobanteNomina)
        {
            return BuildNominaString(MaestraInfo, gReciboSATTablename, ComprobanteNomina, Nomina.Version, "", Nomina.FechaPago, Nomina.FechaInicialPago, Nomina.FechaFinalPago,
                Nomina.NumDiasPagados, Nomina.NumEmpleado, Nomina.Curp, Nomina.NumSeguridadSocial, Nomina.Departamento, Nomina.Puesto, Nomina.PeriodicidadPago);
        }

        public string BuildNomina12String(CLS_gMaestraInfo MaestraInfo, string ComprobanteHeaderTableName, CFDLib.Entities.Complementos.Nomina12.NominaEntity Nomina, string gReciboSATTablename, LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante ComprobanteNomina)
        {
            var receptor = Nomina.Receptor ?? new CFDLib.Entities.Complementos.Nomina12.ReceptorEntity();
            return BuildNominaString(MaestraInfo, gReciboSATTablename, ComprobanteNomina, Nomina.Version, Nomina.TipoNomina, Nomina.FechaPago, Nomina.FechaInicialPago, Nomina.FechaFinalPago,
                Nomina.NumDiasPagados, receptor.NumEmpleado, receptor.Curp, receptor.NumSeguridadSocial, receptor.Departamento, receptor.Puesto, receptor.PeriodicidadPago);
        }

        private string BuildNominaString(CLS_gMaestraInfo MaestraInfo, string Table, LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante Comprobante, string Version, string TipoNomina,
            DateTime FechaPago, DateTime FechaInicialPago, DateTime FechaFinalPago, decimal NumDiasPagados, string NumEmpleado, string Curp, string NumSeguridadSocial, string Departamento, string Puesto, string PeriodicidadPago)
        {
            if (string.IsNullOrWhiteSpace(Table)) return "-- gRecibosSAT: no table";
            CLS_RecbioSATFieldNames f = new CLS_RecbioSATFieldNames();
            Func<DateTime, string> date = d => d.Year == 1 ? "NULL" : "'" + d.ToString("yyyy-MM-dd") + "'";
            StringBuilder lSb = new StringBuilder();
            lSb.AppendLine(string.Format("delete {0} where {1} = @IdMaestra and NUM_DOC > 0;", Table, f.ComprobanteId));
            lSb.AppendLine("Select @BookId_gRecibo = cve_bloq, @IdgRecibo = FOL_ACT from dbConf_Bloq where Des_Bloq = 'gRecibosSAT' and Estatus = 'A';");
            lSb.AppendLine(string.Format("Insert into {0}(CVE_BLOQ, NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC, {1}, {2}, {3}, {4}, {5}, {6}, {7}, {8}, {9}, {10}, {11}, {12}, {13}, {14}, {15}, {16}, {17}, {18}, {19})",
                Table, f.ComprobanteId, f.Version, f.TipoNomina, f.RFC, f.RazonSocial, f.Serie, f.Folio, f.FechaPago, f.FechaInicialPago, f.FechaFinalPago, f.NumDiasPagados,
                f.NumEmpleado, f.CURP, f.NumSeguridadSocial, f.Departamento, f.Puesto, f.PeriodicidadPago, f.Subtotal, f.Total));
            lSb.AppendLine(string.Format("Values(@BookId_gRecibo, @IdgRecibo, getdate(), '{0}', 1, @IdMaestra, '{1}', '{2}', '{3}', '{4}', '{5}', '{6}', {7}, {8}, {9}, {10}, '{11}', '{12}', '{13}', '{14}', '{15}', '{16}', {17}, {18});",
                EscapeSqlText(LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales), EscapeSqlText(Version), EscapeSqlText(TipoNomina), EscapeSqlText(MaestraInfo.RFCReceptor), EscapeSqlText(MaestraInfo.RazonSocialReceptor),
                EscapeSqlText(MaestraInfo.Serie), EscapeSqlText(MaestraInfo.Folio), date(FechaPago), date(FechaInicialPago), date(FechaFinalPago), NumDiasPagados.ToString(CultureInfo.InvariantCulture),
                EscapeSqlText(NumEmpleado), EscapeSqlText(Curp), EscapeSqlText(NumSeguridadSocial), EscapeSqlText(Departamento), EscapeSqlText(Puesto), EscapeSqlText(PeriodicidadPago),
                (Comprobante != null ? Comprobante.subTotal : 0m).ToString(CultureInfo.InvariantCulture), (Comprobante != null ? Comprobante.total : 0m).ToString(CultureInfo.InvariantCulture)));
            lSb.AppendLine("Update dbConf_Bloq set FOL_ACT = (FOL_ACT + 1) where cve_bloq = @BookId_gRecibo;");
            return lSb.ToString();
        }
    }
}
