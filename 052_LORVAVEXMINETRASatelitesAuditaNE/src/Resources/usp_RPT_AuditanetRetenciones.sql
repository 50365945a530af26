-- usp_RPT_AuditanetRetenciones: the withheld taxes of one CFDI downloaded from the SAT (@OperacionId), from the book of
-- withholdings (Aud_ImpuestosRetenciones); CLS_Reports_BAL writes its table in place of Aud_IR.
CREATE PROCEDURE usp_RPT_AuditanetRetenciones
    @OperacionId INT
AS
SELECT * FROM Aud_IR WHERE Num_Doc > 0 AND OperacionIdSAT = @OperacionId
