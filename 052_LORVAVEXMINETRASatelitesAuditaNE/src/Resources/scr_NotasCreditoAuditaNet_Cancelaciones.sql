-- scr_NotasCreditoAuditaNet_Cancelaciones: the credit notes' step of the month's cancellations (after the vouchers'
-- script, on the same connection): keeps in #UUIDSTEMP the credit notes (type E) downloaded from the SAT (<GMAESTRA>)
-- stamped in month @MES of year @ANIO, in #RELACIONADOS each with the CFDI it relates (its voucher header
-- <GCOMPROBANTE>), and in #TEMP_NOTASTODOS and as its result those relating a voucher of the month (#TEMPUUIDS).
-- CLS_gMaestraSAT_DAL writes the books' tables, the year and the month in place of these words.
SELECT M.Num_Doc AS IdMaestra, M.UUIDSAT AS UUID, M.TotalSAT AS Total INTO #UUIDSTEMP FROM <GMAESTRA> M
WHERE M.Num_Doc > 0 AND M.TipoComprobanteSAT IN ('E', 'Egreso') AND YEAR(M.FechaTimbradoSAT) = @ANIO AND MONTH(M.FechaTimbradoSAT) = @MES;
SELECT N.*, C.CfdiRelacionadoUUIDSAT AS UUIDRelacionado INTO #RELACIONADOS FROM #UUIDSTEMP N
INNER JOIN <GCOMPROBANTE> C ON C.IdgMaestraSAT = N.IdMaestra AND C.Num_Doc > 0;
SELECT R.*, U.EstatusCancelacion INTO #TEMP_NOTASTODOS FROM #RELACIONADOS R INNER JOIN #TEMPUUIDS U ON U.UUID = R.UUIDRelacionado;
SELECT * FROM #TEMP_NOTASTODOS;
