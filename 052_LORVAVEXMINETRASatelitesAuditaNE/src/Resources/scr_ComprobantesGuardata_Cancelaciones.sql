-- scr_ComprobantesGuardata_Cancelaciones: as scr_ComprobantesAuditaNet_Cancelaciones, over Guardata's books (the
-- master <GMAESTRA> and voucher header <GCOMPROBANTE>, their fields without the SAT suffix): keeps in #TEMPUUIDS the
-- vouchers of origin @ORIGEN stamped in month @MES of year @ANIO with their cancellation request's status
-- (<CANCELACIONES>, by UUID). The script ends in the WHERE clause its caller may extend (Maestra is the master's alias).
SELECT Maestra.Num_Doc AS IdMaestra, Maestra.uuid AS UUID, Maestra.RFCEmisor AS RFCEmisor, Maestra.RFCReceptor AS RFCReceptor,
    Maestra.TipoComprobante AS TipoComprobante, Maestra.Total AS Total, Maestra.Cancelado AS Cancelado,
    Cancelaciones.ID_ESTATUS_CANCELACION AS EstatusCancelacion
INTO #TEMPUUIDS
FROM <GMAESTRA> Maestra
INNER JOIN <GCOMPROBANTE> Comprobante ON Comprobante.IdgMaestra = Maestra.Num_Doc AND Comprobante.Num_Doc > 0
LEFT JOIN <CANCELACIONES> Cancelaciones ON Cancelaciones.UUID = Maestra.uuid AND Cancelaciones.Num_Doc > 0
WHERE Maestra.Num_Doc > 0 AND YEAR(Maestra.FechaTimbrado) = @ANIO AND MONTH(Maestra.FechaTimbrado) = @MES
    AND Maestra.Origen = '@ORIGEN'
