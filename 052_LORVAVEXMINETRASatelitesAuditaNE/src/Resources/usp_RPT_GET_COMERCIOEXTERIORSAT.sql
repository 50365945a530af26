-- usp_RPT_GET_COMERCIOEXTERIORSAT: the foreign-trade complement of one CFDI downloaded from the SAT (@OperacionId) with
-- its goods. CLS_Reports_BAL writes the tables of the complement's books in place of dbCOMEXT and dbMERC.
CREATE PROCEDURE usp_RPT_GET_COMERCIOEXTERIORSAT
    @OperacionId INT
AS
SELECT C.*, G.NoIdentificacion, G.FraccionArancelaria, G.CantidadAduana, G.UnidadAduana, G.ValorUnitarioAduana, G.ValorDolares
FROM dbCOMEXT C
LEFT JOIN dbMERC G ON G.OperacionId = C.Num_Doc AND G.Num_Doc > 0
WHERE C.Num_Doc > 0 AND C.OperacionId = @OperacionId
