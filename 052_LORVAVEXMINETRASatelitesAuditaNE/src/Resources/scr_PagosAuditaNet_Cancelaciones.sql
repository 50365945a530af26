-- scr_PagosAuditaNet_Cancelaciones: the payments' step of the month's cancellations (after the vouchers' script, on
-- the same connection): keeps in #TEMP_PAGOSTODOS every payment (<PAGOS>) of the payment CFDI (<GMAESTRA>) with the
-- documents it settles (<DOCUMENTOSREL>), and in #TEMPUUIDSPAGOS and as its result those that settle a voucher of the
-- month (#TEMPUUIDS). CLS_gMaestraSAT_DAL writes the books' tables in place of these words.
SELECT P.Num_Doc AS IdPago, M.UUIDSAT AS UUIDPago, M.RFCEmisorSAT AS RFCEmisor, M.RFCReceptorSAT AS RFCReceptor, P.FechaPagoSAT AS FechaPago,
    P.MontoSAT AS Monto, D.IdDocumentoSAT AS UUIDFactura, D.NumParcialidadSAT AS Parcialidad, D.ImpPagadoSAT AS ImportePagado
INTO #TEMP_PAGOSTODOS
FROM <GMAESTRA> M
INNER JOIN <PAGOS> P ON P.OperacionIdSAT = M.Num_Doc AND P.Num_Doc > 0
INNER JOIN <DOCUMENTOSREL> D ON D.OperacionIdSAT = P.Num_Doc AND D.Num_Doc > 0
WHERE M.Num_Doc > 0;
SELECT T.*, U.EstatusCancelacion INTO #TEMPUUIDSPAGOS FROM #TEMP_PAGOSTODOS T INNER JOIN #TEMPUUIDS U ON U.UUID = T.UUIDFactura;
SELECT * FROM #TEMPUUIDSPAGOS;
