-- RPT_USP_GetDeduccionesAuditaNET: the deductions (TipoMovimientoSAT 'D') of the payroll receipt of one CFDI
-- downloaded from the SAT (@ComprobanteId), from the SAT receipts book gRecibosSAT.
CREATE PROCEDURE RPT_USP_GetDeduccionesAuditaNET
    @ComprobanteId INT
AS
SELECT TipoPercepcion_DeduccionSAT, ClaveSAT, ConceptoSAT, DeduccionImporteSAT
FROM gRecibosSAT
WHERE Num_Doc > 0 AND ComprobanteIdSAT = @ComprobanteId AND TipoMovimientoSAT = 'D'
