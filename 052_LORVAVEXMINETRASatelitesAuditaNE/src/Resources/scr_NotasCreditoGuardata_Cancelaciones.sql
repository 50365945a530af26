-- scr_NotasCreditoGuardata_Cancelaciones: as scr_NotasCreditoAuditaNet_Cancelaciones, over Guardata's books (the
-- master <GMAESTRA> and voucher header <GCOMPROBANTE>, their fields without the SAT suffix), for the month that
-- begins on the day @DATEINITIAL (written quoted as yyyy-MM-dd).
SELECT M.Num_Doc AS IdMaestra, M.uuid AS UUID, M.Total AS Total INTO #UUIDSTEMP FROM <GMAESTRA> M
WHERE M.Num_Doc > 0 AND M.TipoComprobante IN ('E', 'Egreso') AND M.FechaTimbrado >= @DATEINITIAL AND M.FechaTimbrado < DATEADD(month, 1, @DATEINITIAL);
SELECT N.*, C.CfdiRelacionadoUUID AS UUIDRelacionado INTO #RELACIONADOS FROM #UUIDSTEMP N
INNER JOIN <GCOMPROBANTE> C ON C.IdgMaestra = N.IdMaestra AND C.Num_Doc > 0;
SELECT R.*, U.EstatusCancelacion INTO #TEMP_NOTASTODOS FROM #RELACIONADOS R INNER JOIN #TEMPUUIDS U ON U.UUID = R.UUIDRelacionado;
SELECT * FROM #TEMP_NOTASTODOS;
