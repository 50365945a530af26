/*
 * Holds one fiscal document record through plain get/set properties, most backed by private m_
 * fields: dates, issuer and receiver RFC and names, amounts, currency, SAT status values,
 * cancellation and policy flags, plus free-form Observaciones and ExtraNumerico slots.
 * DataBaseFieldName lists column names as constants, and FieldNames exposes those same names
 * through virtual instance properties, so a subclass can override one to point a property at
 * another column. OrigenDatos holds three Origen values and checks a string against them ignoring
 * case. Three enums of names close the class, and no property validates its value or depends on
 * another.
 */
using System;





namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
  public class CLS_gMaestraEspecialInfo
  {
    /// <summary>
    /// Backing fields start at their type defaults: 0 for numbers, false for Boolean, null for
    /// String and DateTime.MinValue for dates, so an unfilled record shows those values.
    /// </summary>
    private Int32 m_ID;
    private DateTime m_FechaPago;
    private DateTime m_FechaFacturacion;
    private String m_PeriodicidadPago;
    private String m_TipoNomina;
    private Boolean m_IsValid;
    private Boolean m_Cancelado;
    private String m_AcuseCancelado;
    private String m_Moneda;
    private String m_informacion;
    /// <summary>
    /// Exposed as the property Año, but the column constant for it is Anio, without the ñ.
    /// </summary>
    private Int32 m_Año;
    private String m_Mes;
    private Int32 m_AgrupacionId;
    private String m_TipoComprobante;
    private DateTime m_FechaTimbrado;
    private String m_Origen;
    private String m_uuid;
    private String m_Serie;
    private String m_Folio;
    private String m_RFCEmisor;
    private String m_RFCReceptor;
    private String m_RazonSocialEmisor;
    private String m_RazonSocialReceptor;
    private Double m_Subtotal;
    private Double m_Descuento;
    private Double m_Iva;
    private Double m_Total;
    private String m_XML;
    private Int32 m_IdPDF;
    private Double m_TipoDeCambio;
    private String m_ClaveNomina;
    private Boolean m_CanceladoContabilizado;
    private Double m_ISHPorcentaje;
    private Double m_ISHImporte;
    private String m_EstatusSAT;
    /// <summary>
    /// FechaIniSAT and FechaUltSAT are kept as String rather than DateTime, so no date parsing or
    /// format check happens in this class.
    /// </summary>
    private String m_FechaIniSAT;
    private String m_FechaUltSAT;
    private Boolean m_Addenda;
    /// <summary>
    /// Decimal, unlike every other amount here, which is Double; combining MontoPago with Subtotal
    /// or Total in arithmetic needs an explicit cast, or the expression does not compile.
    /// </summary>
    private Decimal m_MontoPago;
    private DateTime m_FechaCancelacion;
    private DateTime m_FechaCambioEstatus;

    public Int32 ID
    {
      get { return m_ID; }
      set { m_ID = value; }
    }

    public DateTime FechaPago
    {
      get { return m_FechaPago; }
      set { m_FechaPago = value; }
    }

    public DateTime FechaFacturacion
    {
      get { return m_FechaFacturacion; }
      set { m_FechaFacturacion = value; }
    }

    public String PeriodicidadPago
    {
      get { return m_PeriodicidadPago; }
      set { m_PeriodicidadPago = value; }
    }

    public String TipoNomina
    {
      get { return m_TipoNomina; }
      set { m_TipoNomina = value; }
    }

    public Boolean IsValid
    {
      get { return m_IsValid; }
      set { m_IsValid = value; }
    }

    public Boolean Cancelado
    {
      get { return m_Cancelado; }
      set { m_Cancelado = value; }
    }

    public String AcuseCancelado
    {
      get { return m_AcuseCancelado; }
      set { m_AcuseCancelado = value; }
    }

    public String Moneda
    {
      get { return m_Moneda; }
      set { m_Moneda = value; }
    }

    public String Informacion
    {
      get { return m_informacion; }
      set { m_informacion = value; }
    }

    public Int32 Año
    {
      get { return m_Año; }
      set { m_Año = value; }
    }

    public String Mes
    {
      get { return m_Mes; }
      set { m_Mes = value; }
    }

    public Int32 AgrupacionId
    {
      get { return m_AgrupacionId; }
      set { m_AgrupacionId = value; }
    }

    public String TipoComprobante
    {
      get { return m_TipoComprobante; }
      set { m_TipoComprobante = value; }
    }

    public DateTime FechaTimbrado
    {
      get { return m_FechaTimbrado; }
      set { m_FechaTimbrado = value; }
    }

    public String Origen
    {
      get { return m_Origen; }
      set { m_Origen = value; }
    }

    public String uuid
    {
      get { return m_uuid; }
      set { m_uuid = value; }
    }

    public String Serie
    {
      get { return m_Serie; }
      set { m_Serie = value; }
    }

    public String Folio
    {
      get { return m_Folio; }
      set { m_Folio = value; }
    }

    public String RFCEmisor
    {
      get { return m_RFCEmisor; }
      set { m_RFCEmisor = value; }
    }

    public String RFCReceptor
    {
      get { return m_RFCReceptor; }
      set { m_RFCReceptor = value; }
    }

    public String RazonSocialEmisor
    {
      get { return m_RazonSocialEmisor; }
      set { m_RazonSocialEmisor = value; }
    }

    public String RazonSocialReceptor
    {
      get { return m_RazonSocialReceptor; }
      set { m_RazonSocialReceptor = value; }
    }

    public Double Subtotal
    {
      get { return m_Subtotal; }
      set { m_Subtotal = value; }
    }

    public Double Descuento
    {
      get { return m_Descuento; }
      set { m_Descuento = value; }
    }

    public Double Iva
    {
      get { return m_Iva; }
      set { m_Iva = value; }
    }

    public Double Total
    {
      get { return m_Total; }
      set { m_Total = value; }
    }

    public String XML
    {
      get { return m_XML; }
      set { m_XML = value; }
    }

    public Int32 IdPDF
    {
      get { return m_IdPDF; }
      set { this.m_IdPDF = value; }
    }

    public Double TipoDeCambio
    {
      get { return m_TipoDeCambio; }
      set { m_TipoDeCambio = value; }
    }

    public String ClaveNomina
    {
      get { return m_ClaveNomina; }
      set { m_ClaveNomina = value; }
    }

    /// <summary>
    /// An auto-property with no m_ field, as are FechaGeneracionPoliza, Sucursal, LugarExpedicion
    /// and the fields from DeduccionImporteSAT on; its column constant is PolizaGenerada.
    /// </summary>
    public Boolean PolizaGenerada { get; set; }

    public DateTime FechaGeneracionPoliza { get; set; }
    public Boolean CanceladoContabilizado
    {
      get { return m_CanceladoContabilizado; }
      set { m_CanceladoContabilizado = value; }
    }

    public double ISHPorcentaje
    {
      get { return m_ISHPorcentaje; }
      set { m_ISHPorcentaje = value; }
    }

    public double ISHImporte
    {
      get { return m_ISHImporte; }
      set { m_ISHImporte = value; }
    }

    public int Sucursal { get; set; }

    /// <summary>
    /// Declared as a private auto-property rather than a field, so VersionCFDI reads and writes a
    /// second property; the stored value behaves as a plain field would.
    /// </summary>
    private String m_VersionCFDI { get; set; }
    public String VersionCFDI
    {
      get { return m_VersionCFDI; }
      set { m_VersionCFDI = value; }
    }

    private String m_Version { get; set; }
    public String Version
    {
      get { return m_Version; }
      set { m_Version = value; }
    }

    private String m_FormaDePago { get; set; }
    public String FormaDePago
    {
      get { return m_FormaDePago; }
      set { m_FormaDePago = value; }
    }

    private String m_MetodoDePago { get; set; }
    public String MetodoDePago
    {
      get { return m_MetodoDePago; }
      set { m_MetodoDePago = value; }
    }

    public String EstatusSAT
    {
      get { return m_EstatusSAT; }
      set { m_EstatusSAT = value; }
    }
    public String FechaIniSAT
    {
      get { return m_FechaIniSAT; }
      set { m_FechaIniSAT = value; }
    }

    public String FechaUltSAT
    {
      get { return m_FechaUltSAT; }
      set { m_FechaUltSAT = value; }
    }
    public Boolean Addenda
    {
      get { return m_Addenda; }
      set { m_Addenda = value; }
    }

    /// <summary>
    /// Stored exactly as given; no rounding or scale is applied to the Decimal.
    /// </summary>
    public Decimal MontoPago
    {
      get { return m_MontoPago; }
      set { m_MontoPago = value; }
    }

    public DateTime FechaCancelacion
    {
      get
      {
        return m_FechaCancelacion;
      }
      set
      {
        m_FechaCancelacion = value;
      }
    }
    
    public DateTime FechaCambioEstatus
    {
      get
      {
        return m_FechaCambioEstatus;
      }
      set
      {
        m_FechaCambioEstatus = value;
      }
    }
    public String LugarExpedicion { get; set; }

    /// <summary>
    /// No constant in DataBaseFieldName or FieldNames names a column for SeConvirtioMXN.
    /// </summary>
    private Boolean m_SeConvirtioMXN;
    public Boolean SeConvirtioMXN
    {
      get
      {
        return m_SeConvirtioMXN;
      }

      set
      {
        m_SeConvirtioMXN = value;
      }
    }

    /// <summary>
    /// Double, and the only member from here to the end with a column constant besides
    /// Observaciones1 to Observaciones5.
    /// </summary>
    public double DeduccionImporteSAT { get; set; }
    /// <summary>
    /// Ten free-text slots; only the first five have column constants below.
    /// </summary>
    public String Observaciones1 { get; set; }
    public String Observaciones2 { get; set; }
    public String Observaciones3 { get; set; }
    public String Observaciones4 { get; set; }
    public String Observaciones5 { get; set; }
    public String Observaciones6 { get; set; }
    public String Observaciones7 { get; set; }
    public String Observaciones8 { get; set; }
    public String Observaciones9 { get; set; }
    public String Observaciones10 { get; set; }
    /// <summary>
    /// Typed String despite the name, so values are kept as text with no numeric check.
    /// </summary>
    public String ExtraNumerico1 { get; set; }
    public String ExtraNumerico2 { get; set; }
    public String ExtraNumerico3 { get; set; }
    public String ExtraNumerico4 { get; set; }
    public String ExtraNumerico5 { get; set; }
    public String ExtraNumerico6 { get; set; }
    public String ExtraNumerico7 { get; set; }
    public String ExtraNumerico8 { get; set; }
    public String ExtraNumerico9 { get; set; }
    public String ExtraNumerico10 { get; set; }

    /// <summary>
    /// The constant names and their values differ: Facturak holds "Clientes", ValidaNET
    /// "Proveedores" and ReciboNET "Recibos de Nómina", and Exist compares against the values.
    /// </summary>
    public class OrigenDatos
    {
      public const String Facturak = "Clientes";
      public const String ValidaNET = "Proveedores";
      public const String ReciboNET = "Recibos de Nómina";

      /// <summary>
      /// Returns true when Origen equals one of the three values ignoring letter case, e.g.
      /// "clientes" uppercases to "CLIENTES", which equals "Clientes".ToUpper(), so the result is
      /// true, while "Proveedor" matches nothing and gives false.
      /// </summary>
      public static Boolean Exist(String Origen)
      {
        // ToUpper follows the current culture and fails with NullReferenceException when Origen is
        // null; nothing is trimmed, so " Clientes" with a leading space returns false.
        String origenMayusculas = Origen.ToUpper();
        // Both sides are uppercased on each call under the same culture, so accented letters
        // compare consistently: "recibos de nómina" becomes "RECIBOS DE NÓMINA" and matches
        // ReciboNET.
        if (origenMayusculas == OrigenDatos.Facturak.ToUpper())
          return true;
        if (origenMayusculas == OrigenDatos.ReciboNET.ToUpper())
          return true;
        if (origenMayusculas == OrigenDatos.ValidaNET.ToUpper())
          return true;
        // Reached only when none of the three values matched.
        return false;
      }
    }

    /// <summary>
    /// Column names as compile-time constants; most equal their property names, with the exceptions
    /// noted on the lines below.
    /// </summary>
    public class DataBaseFieldName
    {
      /// <summary>
      /// The key column is Num_Doc, not ID.
      /// </summary>
      public const String Id = "Num_Doc";
      public const String IdPDF = "IdPDF";
      public const String AgrupacionId = "AgrupacionId";
      /// <summary>
      /// Column Anio stands for the property Año.
      /// </summary>
      public const String Año = "Anio";
      public const String Mes = "Mes";
      public const String Cancelado = "Cancelado";
      public const String FechaTimbrado = "FechaTimbrado";
      public const String FechaFacturacion = "FechaFacturacion";
      public const String Origen = "Origen";
      /// <summary>
      /// Column UUID in capitals, for the lowercase property uuid.
      /// </summary>
      public const String uuid = "UUID";
      public const String Serie = "Serie";
      public const String Folio = "Folio";
      public const String RFCEmisor = "RFCEmisor";
      public const String RFCReceptor = "RFCReceptor";
      public const String RazonSocialEmisor = "RazonSocialEmisor";
      public const String RazonSocialReceptor = "RazonSocialReceptor";
      public const String Subtotal = "Subtotal";
      public const String Iva = "Iva";
      public const String Total = "Total";
      /// <summary>
      /// Column spelled Xml for the property XML.
      /// </summary>
      public const String XML = "Xml";
      public const String TipoComprobante = "TipoComprobante";
      public const String Moneda = "Moneda";
      /// <summary>
      /// Column TipoCambio for the property TipoDeCambio.
      /// </summary>
      public const String TipoDeCambio = "TipoCambio";
      public const String Informacion = "Informacion";
      public const String IsValid = "IsValid";
      public const String ClaveNomina = "ClaveNomina";
      public const String TipoNomina = "TipoNomina";
      public const String PeriodicidadPago = "PeriodicidadPago";
      public const String FechaPago = "FechaPago";

      public const String PolizaGenerada = "PolizaGenerada";
      public const String FechaGeneracionPoliza = "FechaGeneracionPoliza";

      public const String CanceladoContabilizado = "CanceladoContabilizado";
      public const String AcuseCancelado = "AcuseCancelado";
      public const String Descuento = "Descuento";
      public const String ISHPorcentaje = "ISHPorcentaje";
      public const String ISHImporte = "ISHImporte";
      public const String Sucursal = "Sucursal";
      /// <summary>
      /// Only one constant exists for the version column; both FieldNames.Version and
      /// FieldNames.VersionCFDI return it.
      /// </summary>
      public const String Version = "Version";
      public const String FormaDePago = "FormaDePago";
      public const String MetodoDePago = "MetodoDePago";

      public const String EstatusSAT = "EstatusSAT";
      public const String FechaIniSAT = "FechaIniSAT";
      /// <summary>
      /// Column FechaActualizacionSAT stands for the property FechaUltSAT.
      /// </summary>
      public const String FechaUltSAT = "FechaActualizacionSAT";
      public const String Addenda = "Addenda";
      public const String MontoPago = "MontoPago";
      public const String FechaCancelacion = "FechaCancelacion";
      public const String FechaCambioEstatus = "FechaCambioEstatus";
      public const String LugarExpedicion = "LugarExpedicion";
      public const String DeduccionImporteSAT = "DeduccionImporteSAT";
      /// <summary>
      /// Column constants stop at Observaciones5; Observaciones6 to Observaciones10, the
      /// ExtraNumerico properties and SeConvirtioMXN have none here.
      /// </summary>
      public const String Observaciones1 = "Observaciones1";
      public const string Observaciones2 = "Observaciones2";
      public const String Observaciones3 = "Observaciones3";
      public const String Observaciones4 = "Observaciones4";
      public const String Observaciones5 = "Observaciones5";
    }

    /// <summary>
    /// Each instance property returns a DataBaseFieldName constant and is virtual, so a derived
    /// class can remap any single property to another column while the rest keep these names;
    /// callers need an instance to read them.
    /// </summary>
    public class FieldNames
    {
      private String m_EstatusSAT, m_FechaIniSAT, m_FechaUltSAT;

      /// <summary>
      /// Named ID in capitals, while the constant is DataBaseFieldName.Id; it returns "Num_Doc".
      /// </summary>
      virtual public String ID
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.Id; }
      }

      private DateTime m_FechaPago;
      private String m_informacion;
      private String m_RazonSocialReceptor;
      private Double m_TipoDeCambio;
      private Boolean m_CanceladoContabilizado;
      private String m_LugarExpedicion;
      private String m_Observaciones1, m_Observaciones2, m_Observaciones3, m_Observaciones4, m_Observaciones5;

      /// <summary>
      /// EstatusSAT, FechaIniSAT and FechaUltSAT return "EstatusSAT", "FechaIniSAT" and
      /// "FechaActualizacionSAT" in turn.
      /// </summary>
      public virtual String EstatusSAT
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.EstatusSAT; }
      }
      public virtual String FechaIniSAT
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.FechaIniSAT; }
      }
      public virtual String FechaUltSAT
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.FechaUltSAT; }
      }

      virtual public String FechaPago
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.FechaPago; }
      }

      virtual public String FechaFacturacion
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.FechaFacturacion; }
      }

      virtual public String PeriodicidadPago
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.PeriodicidadPago; }
      }

      virtual public String TipoNomina
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.TipoNomina; }
      }

      virtual public String IsValid
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.IsValid; }
      }

      virtual public String Cancelado
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.Cancelado; }
      }

      virtual public String AcuseCancelado
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.AcuseCancelado; }
      }

      virtual public String Moneda
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.Moneda; }
      }

      virtual public String Informacion
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.Informacion; }
      }

      /// <summary>
      /// Returns "Anio", the column spelling, not the property name Año.
      /// </summary>
      virtual public String Año
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.Año; }
      }

      virtual public String Mes
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.Mes; }
      }

      virtual public String AgrupacionId
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.AgrupacionId; }
      }

      virtual public String TipoComprobante
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.TipoComprobante; }
      }

      virtual public String FechaTimbrado
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.FechaTimbrado; }
      }

      virtual public String Origen
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.Origen; }
      }

      virtual public String uuid
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.uuid; }
      }

      virtual public String Serie
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.Serie; }
      }

      virtual public String Folio
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.Folio; }
      }

      virtual public String RFCEmisor
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.RFCEmisor; }
      }

      virtual public String RFCReceptor
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.RFCReceptor; }
      }

      virtual public String RazonSocialEmisor
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.RazonSocialEmisor; }
      }

      virtual public String RazonSocialReceptor
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.RazonSocialReceptor; }
      }

      virtual public String Subtotal
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.Subtotal; }
      }

      virtual public String Descuento
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.Descuento; }
      }

      virtual public String Iva
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.Iva; }
      }

      virtual public String Total
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.Total; }
      }

      virtual public String XML
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.XML; }
      }
      virtual public String IdPDF
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.IdPDF; }
      }

      /// <summary>
      /// Returns "TipoCambio", not "TipoDeCambio".
      /// </summary>
      virtual public String TipoDeCambio
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.TipoDeCambio; }
      }

      virtual public String ClaveNomina
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.ClaveNomina; }
      }

      virtual public String PolizaGenerada
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.PolizaGenerada; }
      }

      virtual public String FechaGeneracionPoliza
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.FechaGeneracionPoliza; }
      }

      virtual public String CanceladoContabilizado
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.CanceladoContabilizado; }
      }

      virtual public String ISHPorcentaje
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.ISHPorcentaje; }
      }

      virtual public String ISHImporte
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.ISHImporte; }
      }

      virtual public String Sucursal
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.Sucursal; }
      }

      /// <summary>
      /// Returns the Version constant, so VersionCFDI and Version both yield "Version".
      /// </summary>
      virtual public String VersionCFDI
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.Version; }
      }



      virtual public String Version
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.Version; }
      }

      virtual public String FormaDePago
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.FormaDePago; }
      }

      virtual public String MetodoDePago
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.MetodoDePago; }
      }
      virtual public String MontoPago
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.MontoPago; }
      }

      virtual public String FechaCancelacion
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.FechaCancelacion; }
      }

      virtual public String FechaCambioEstatus
      {
        get { return CLS_gMaestraEspecialInfo.DataBaseFieldName.FechaCambioEstatus; }
      }

      /// <summary>
      /// The unqualified DataBaseFieldName resolves to the same nested class named in full above,
      /// because FieldNames is nested inside CLS_gMaestraEspecialInfo.
      /// </summary>
      virtual public String LugarExpedicion
      {
        get { return DataBaseFieldName.LugarExpedicion; }
      }

      virtual public String DeduccionImporteSAT
      {
        get { return DataBaseFieldName.DeduccionImporteSAT; }
      }

      /// <summary>
      /// Observaciones1 to Observaciones5 are the only observation columns reachable through
      /// FieldNames.
      /// </summary>
      virtual public String Observaciones1
      {
        get { return DataBaseFieldName.Observaciones1; }
      }
      virtual public String Observaciones2
      {
        get { return DataBaseFieldName.Observaciones2; }
      }
      virtual public String Observaciones3
      {
        get { return DataBaseFieldName.Observaciones3; }
      }
      virtual public String Observaciones4
      {
        get { return DataBaseFieldName.Observaciones4; }
      }
      virtual public String Observaciones5
      {
        get { return DataBaseFieldName.Observaciones5; }
      }


    }

    #region Enumeraciones
    /// <summary>
    /// No member has an explicit value, so each takes its position in declaration order starting at
    /// 0; reordering members changes their integer values, while ToString returns the member name
    /// as written.
    /// </summary>
    public enum PaquetesFenreVik
    {
      FACTELECI_AUDITANET_CFDI,
      PRVD_AUDITANET_CFDI
    }

    /// <summary>
    /// Same numbering rule: UFN_GENERAR_REPORTE_PROVEEDOR is 0, UFN_GENERAR_REPORTE_ACREEDOR 1 and
    /// UFN_GENERAR_REPORTE 2.
    /// </summary>
    public enum FuncionesFenreVik
    {
      UFN_GENERAR_REPORTE_PROVEEDOR,
      UFN_GENERAR_REPORTE_ACREEDOR,
      UFN_GENERAR_REPORTE
    }

    /// <summary>
    /// PROVEEDOR is 0, ACREEDOR 1 and CLIENTE 2, by declaration order.
    /// </summary>
    public enum TipoComprobanteFenreVik
    {
      PROVEEDOR,
      ACREEDOR,
      CLIENTE
    }
    #endregion
  }
}
