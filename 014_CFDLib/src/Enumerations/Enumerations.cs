namespace CFDLib.Enumerations
{
    /// <summary>Tipo de comprobante (CFD/CFDI 3.2); the names are written into the XML.</summary>
    public enum enumTipoDeComprobante
    {
        ingreso,
        egreso,
        traslado,
        nomina
    }

    /// <summary>Impuesto trasladado; the names are written into the XML.</summary>
    public enum enumImpuestoTraslado
    {
        IVA,
        IEPS
    }

    /// <summary>Impuesto retenido; the names are written into the XML.</summary>
    public enum enumImpuestoRetencion
    {
        ISR,
        IVA
    }
}
