-- scr_PagosGuardata_Cancelaciones: as scr_PagosAuditaNet_Cancelaciones, over Guardata's books (the master <GMAESTRA>,
-- payments <PAGOS> and the documents they settle <DOCUMENTOSREL>, their fields without the SAT suffix).
SELECT P.Num_Doc AS IdPago, M.uuid AS UUIDPago, M.RFCEmisor AS RFCEmisor, M.RFCReceptor AS RFCReceptor, P.FechaPago AS FechaPago,
    P.Monto AS Monto, D.IdDocumento AS UUIDFactura, D.NumParcialidad AS Parcialidad, D.ImpPagado AS ImportePagado
INTO #TEMP_PAGOSTODOS
FROM <GMAESTRA> M
INNER JOIN <PAGOS> P ON P.OperacionId = M.Num_Doc AND P.Num_Doc > 0
INNER JOIN <DOCUMENTOSREL> D ON D.OperacionId = P.Num_Doc AND D.Num_Doc > 0
WHERE M.Num_Doc > 0;
SELECT T.*, U.EstatusCancelacion INTO #TEMPUUIDSPAGOS FROM #TEMP_PAGOSTODOS T INNER JOIN #TEMPUUIDS U ON U.UUID = T.UUIDFactura;
SELECT * FROM #TEMPUUIDSPAGOS;
