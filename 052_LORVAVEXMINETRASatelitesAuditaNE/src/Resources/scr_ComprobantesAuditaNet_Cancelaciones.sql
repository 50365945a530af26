-- scr_ComprobantesAuditaNet_Cancelaciones: the first step of the month's cancellations on one connection: keeps in
-- #TEMPUUIDS the CFDI downloaded from the SAT (<GMAESTRA>, with its voucher header <GCOMPROBANTE>) of origin @ORIGEN
-- stamped in month @MES of year @ANIO, each with its cancellation request's status (<CANCELACIONES>, by UUID; none
-- when it has no request). CLS_gMaestraSAT_DAL writes the books' tables, the year, the month and the origin in place
-- of these words, and may extend the WHERE clause that ends the script (Maestra is the master's alias). The payments'
-- and credit notes' scripts read #TEMPUUIDS.
SELECT Maestra.Num_Doc AS IdMaestra, Maestra.UUIDSAT AS UUID, Maestra.RFCEmisorSAT AS RFCEmisor, Maestra.RFCReceptorSAT AS RFCReceptor,
    Maestra.TipoComprobanteSAT AS TipoComprobante, Maestra.TotalSAT AS Total, Maestra.CanceladoSAT AS Cancelado,
    Cancelaciones.ID_ESTATUS_CANCELACION AS EstatusCancelacion
INTO #TEMPUUIDS
FROM <GMAESTRA> Maestra
INNER JOIN <GCOMPROBANTE> Comprobante ON Comprobante.IdgMaestraSAT = Maestra.Num_Doc AND Comprobante.Num_Doc > 0
LEFT JOIN <CANCELACIONES> Cancelaciones ON Cancelaciones.UUID = Maestra.UUIDSAT AND Cancelaciones.Num_Doc > 0
WHERE Maestra.Num_Doc > 0 AND YEAR(Maestra.FechaTimbradoSAT) = @ANIO AND MONTH(Maestra.FechaTimbradoSAT) = @MES
    AND Maestra.OrigenSAT = '@ORIGEN'
