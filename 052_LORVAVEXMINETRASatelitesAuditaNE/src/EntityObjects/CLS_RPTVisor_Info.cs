/*
 * Declares plain data holders that each pair settable properties with a nested class of string
 * constants naming the column behind each property. CLS_RPTVisor_Info carries a wide row of SAT,
 * issuer, receiver, invoice and amount values, and its FieldNames lists one column name per
 * property. CLS_AddendaNumOrden_Info and CLS_EstadoDeCuentaCombustibleInfo repeat that
 * property-plus-constants layout on a smaller scale. CLS_ACuentaTercerosFieldNames instead
 * overrides name properties of a base class from the Guardata namespace, returning its own
 * constants, so code written against the base type gets these column names. No type here holds
 * logic beyond returning stored values or constants.
 */
using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    /// <summary>
    /// Declared without an access modifier, so the class is internal and visible only inside its
    /// own assembly, unlike the public classes below.
    /// </summary>
    class CLS_RPTVisor_Info
    {
        /// <summary>
        /// Mapped to the column Num_Doc, not Id, as FieldNames.Id shows.
        /// </summary>
        public Int32 Id { get; set; }

        public Boolean Timbrado { get; set; }

        /// <summary>
        /// DateTime is a value type, so an unset date here, in Fecha_CancelacionSAT or in
        /// Fecha_Factura reads as DateTime.MinValue rather than null.
        /// </summary>
        public DateTime Fecha_Timbrado { get; set; }
        
        public String UUIDSAT { get; set; }

        public String FolioSAT { get; set; }

        public String SerieSAT { get; set; }

        public Boolean CanceladoSAT { get; set; }

        public DateTime Fecha_CancelacionSAT { get; set; }

        public String MonedaSAT { get; set; }

        /// <summary>
        /// Double, whereas the invoice-side TC_Factura is a String.
        /// </summary>
        public Double TipocambioSAT { get; set; }

        public Double SubTotalSAT { get; set; }

        public Double SubTotalSAT_MXN { get; set; }

        public String RFCEmisor { get; set; }

        public String RazonSocialEmisor { get; set; }

        public String RFCReceptor { get; set; }

        public String RazonSocialReceptor { get; set; }

        public String Tipo_Comprobante { get; set; }

        public String Nombre_Entidad { get; set; }

        public String Cuenta { get; set; }

        public String RFC { get; set; }

        public String Deposito_Cliente { get; set; }

        public String Cliente { get; set; }

        public String Id_Cliente { get; set; }

        public String Orden_Venta { get; set; }

        public String Folio_Fiscal { get; set; }

        public String Uuid_Fiscal { get; set; }

        public String Factura { get; set; }

        public String Razon_NC { get; set; }

        public String Desc_Razon_NC { get; set; }

        public String Periodo { get; set; }

        public DateTime Fecha_Factura { get; set; }

        public String Cve_Planta { get; set; }

        public String Moneda { get; set; }

        /// <summary>
        /// Held as String, unlike the Double TipocambioSAT, so any arithmetic with it needs parsing
        /// first.
        /// </summary>
        public String TC_Factura { get; set; }

        public Double Imp_Fact_Imp { get; set; }

        public Double Imp_Venta_MXP_Tra { get; set; }

        public Double Imp_Venta_USD_Tra { get; set; }

        public String Folio { get; set; }

        public String Serie { get; set; }

        /// <summary>
        /// Typed Double even though its neighbours Folio, Serie and TipoDocumento are strings.
        /// </summary>
        public Double Reporte { get; set; }

        public String TipoDocumento { get; set; }

        public String Venta_Global { get; set; }

        public String Mes_Timbrado { get; set; }

        /// <summary>
        /// These are const fields, so their values are copied into the code that uses them at
        /// compile time; a changed value reaches other assemblies only after they are rebuilt.
        /// </summary>
        public class FieldNames
        {
            public const String Id = "Num_Doc";

            public const String Timbrado = "Timbrado";

            public const String Fecha_Timbrado = "Fecha_Timbrado";

            public const String UUIDSAT = "UUIDSAT";

            public const String FolioSAT = "FolioSAT";

            public const String SerieSAT = "SerieSAT";

            public const String CanceladoSAT = "CanceladoSAT";

            public const String Fecha_CancelacionSAT = "Fecha_CancelacionSAT";

            public const String MonedaSAT = "MonedaSAT";

            /// <summary>
            /// The column spelling differs from the property in casing: TipoCambioSAT with a
            /// capital C.
            /// </summary>
            public const String TipocambioSAT = "TipoCambioSAT";

            public const String SubTotalSAT = "SubTotalSAT";

            public const String SubTotalSAT_MXN = "SubTotalSAT_MXN";

            public const String RFCEmisor = "RFCEmisor";

            public const String RazonSocialEmisor = "RazonSocialEmisor";

            public const String RFCReceptor = "RFCReceptor";

            public const String RazonSocialReceptor = "RazonSocialReceptor";

            public const String Tipo_Comprobante = "Tipo_Comprobante";

            public const String Nombre_Entidad = "Nombre_Entidad";

            public const String Cuenta = "Cuenta";

            public const String RFC = "RFC";

            public const String Deposito_Cliente = "Deposito_Cliente";

            public const String Cliente = "Cliente";

            public const String Id_Cliente = "Id_Cliente";

            public const String Orden_Venta = "Orden_Venta";

            public const String Folio_Fiscal = "Folio_Fiscal";

            public const String Uuid_Fiscal = "Uuid_Fiscal";

            public const String Factura = "Factura";

            public const String Razon_NC = "Razon_NC";

            public const String Desc_Razon_NC = "Desc_Razon_NC";

            public const String Periodo = "Periodo";

            public const String Fecha_Factura = "Fecha_Factura";

            public const String Cve_Planta = "Cve_Planta";

            public const String Moneda = "Moneda";

            public const String TC_Factura = "TC_Factura";

            public const String Imp_Fact_Imp = "Imp_Fact_Imp";

            public const String Imp_Venta_MXP_Tra = "Imp_Venta_MXP_Tra";

            public const String Imp_Venta_USD_Tra = "Imp_Venta_USD_Tra";

            public const String Folio = "Folio";

            public const String Serie = "Serie";

            public const String Reporte = "Reporte";

            public const String TipoDocumento = "TipoDocumento";

            public const String Venta_Global = "Venta_Global";

            public const String Mes_Timbrado = "Mes_Timbrado";
        }
    }

    /// <summary>
    /// Supplies the column names for the base FieldNames type by overriding its properties, so any
    /// caller holding the base type gets the strings from DataBaseFieldNames below.
    /// </summary>
    public class CLS_ACuentaTercerosFieldNames : 
        LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_ACuentaTercerosInfo.FieldNames
    {
        /// <summary>
        /// Each override only forwards to the matching constant; the base implementation is never
        /// consulted.
        /// </summary>
        public override string Id => CLS_ACuentaTercerosFieldNames.DataBaseFieldNames.Id;

        public override string MaestraId => CLS_ACuentaTercerosFieldNames.DataBaseFieldNames.MaestraId;

        public override string RfcACuentaTerceros => CLS_ACuentaTercerosFieldNames.DataBaseFieldNames.RfcACuentaTerceros;

        public override string NombreACuentaTerceros => CLS_ACuentaTercerosFieldNames.DataBaseFieldNames.NombreACuentaTerceros;

        public override string RegimenFiscalACuentaTerceros => CLS_ACuentaTercerosFieldNames.DataBaseFieldNames.RegimenFiscalACuentaTerceros;

        public override string DomicilioFiscalACuentaTerceros => CLS_ACuentaTercerosFieldNames.DataBaseFieldNames.DomicilioFiscalACuentaTerceros;

        /// <summary>
        /// Nested constants that the overrides above return; editing a value here changes what
        /// every override yields.
        /// </summary>
        public class DataBaseFieldNames
        {
            /// <summary>
            /// Spelled NUM_DOC in capitals, while CLS_RPTVisor_Info uses Num_Doc; any lookup that
            /// compares names case-sensitively has to use the exact spelling.
            /// </summary>
            public const String Id = "NUM_DOC";

            /// <summary>
            /// MaestraId maps to the column gMaestraSATID, not to a column called MaestraId.
            /// </summary>
            public const String MaestraId = "gMaestraSATID";

            public const String RfcACuentaTerceros = "RfcACuentaTerceros";

            public const String NombreACuentaTerceros = "NombreACuentaTerceros";

            public const String RegimenFiscalACuentaTerceros = "RegimenFiscalACuentaTerceros";

            public const String DomicilioFiscalACuentaTerceros = "DomicilioFiscalACuentaTerceros";

        }
    }

    /// <summary>
    /// Small holder of an identifier, an order number and a UUID, with FieldNames giving their
    /// columns.
    /// </summary>
    public class CLS_AddendaNumOrden_Info
    {
        public int Id { get; set; }

        public String numOrden { get; set; }

        public String UUID { get; set; }


        public class FieldNames
        {
            public const String Id = "NUM_DOC";

            /// <summary>
            /// The property numOrden maps to the column numOrdenSAT.
            /// </summary>
            public const String numOrden = "numOrdenSAT";

            /// <summary>
            /// Same column name, UUIDSAT, as CLS_RPTVisor_Info.FieldNames.UUIDSAT.
            /// </summary>
            public const String UUID = "UUIDSAT";

        }
    }

    /// <summary>
    /// Holder of a UUID, an operation type, an account number and two Double amounts, with
    /// FieldNames giving their columns.
    /// </summary>
    public class CLS_EstadoDeCuentaCombustibleInfo
    {
        public Int32 Id { get; set; }

        public String UUID { get; set; }

        public String TipoOperacion { get; set; }

        public string NumeroDeCuenta { get; set; }

        public Double SubTotal { get; set; }

        public Double Total { get; set; }

        public class FieldNames
        {
            /// <summary>
            /// Here too the key maps to NUM_DOC, while every other constant matches its property
            /// name exactly.
            /// </summary>
            public const String Id = "NUM_DOC";
            public const String UUID = "UUID";
            public const String TipoOperacion = "TipoOperacion";
            public const String NumeroDeCuenta = "NumeroDeCuenta";
            public const String SubTotal = "SubTotal";
            public const String Total = "Total";
            
        }
    }
}
