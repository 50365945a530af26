-- RPT_USP_GetPercepcionesAuditaNET: the perceptions (TipoMovimientoSAT 'P') of the payroll receipt of one CFDI
-- downloaded from the SAT (@ComprobanteId), from the SAT receipts book gRecibosSAT.
CREATE PROCEDURE RPT_USP_GetPercepcionesAuditaNET
    @ComprobanteId INT
AS
SELECT TipoPercepcion_DeduccionSAT, ClaveSAT, ConceptoSAT, ImporteGravadoSAT, ImporteExentoSAT
FROM gRecibosSAT
WHERE Num_Doc > 0 AND ComprobanteIdSAT = @ComprobanteId AND TipoMovimientoSAT = 'P'
