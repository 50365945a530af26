-- RPT_USP_GetReciboAuditaNET: the payroll receipt of one CFDI downloaded from the SAT (@ComprobanteId), from the
-- SAT receipts book gRecibosSAT, for the printed receipt.
CREATE PROCEDURE RPT_USP_GetReciboAuditaNET
    @ComprobanteId INT
AS
SELECT * FROM gRecibosSAT WHERE Num_Doc > 0 AND ComprobanteIdSAT = @ComprobanteId
