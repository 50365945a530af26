-- SP_AUD_GETIMPUESTOSXCOMPROBANTE: the taxes of one CFDI downloaded from the SAT (@ComprobanteId, the record of the
-- CFDI header book gComprobanteSATENC), one row per line of the CFDI: transferred and withheld tax, rate and amount.
CREATE PROCEDURE SP_AUD_GETIMPUESTOSXCOMPROBANTE
    @ComprobanteId INT
AS
SELECT D.ComprobanteIdSAT, D.ClaveProdServSAT, D.DescripcionSAT, D.ImporteSAT,
       D.Tras_ImpuestoSAT, D.Tras_TipoFactorSAT, D.Tras_TasaoCuotaSAT, D.Tras_BaseSAT, D.Tras_ImporteSAT,
       D.Ret_ImpuestoSAT, D.Ret_TipoFactorSAT, D.Ret_TasaoCuotaSAT, D.Ret_BaseSAT, D.Ret_ImporteSAT
FROM gComprobanteSATENC_DET D
WHERE D.Num_Doc > 0 AND D.ComprobanteIdSAT = @ComprobanteId
