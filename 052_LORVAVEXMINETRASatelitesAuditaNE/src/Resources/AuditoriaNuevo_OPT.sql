-- usp_RPT_AUDITANET_AUDITORIA_NEW_opt (AuditaNET's xANR110014New runs this script in one batch when the procedure is
-- missing, writing Guardata's master table in place of @gMaestra@): the company's CFDI of month @MES of year @ANIO
-- (dated by the stamp when @PORFECHATIMBRADO = 1, else by the CFDI date) of the origins listed in @Porigen (one Origen
-- a row: the user's origins), with the other party's RFC and name (the receiver's for the clients' CFDI, else the
-- issuer's). The origins' table type is created first; the procedure through EXEC, as it must open its own batch.
IF TYPE_ID(N'dbo.TT_AuditaNETOrigen') IS NULL
    CREATE TYPE dbo.TT_AuditaNETOrigen AS TABLE (Origen NVARCHAR(100));
EXEC(N'CREATE PROCEDURE usp_RPT_AUDITANET_AUDITORIA_NEW_opt @ANIO INT, @MES INT, @PORFECHATIMBRADO INT, @Porigen dbo.TT_AuditaNETOrigen READONLY
AS
SELECT G.Origen, CASE WHEN G.Origen = ''Clientes'' THEN G.RFCReceptor ELSE G.RFCEmisor END AS RFC,
       CASE WHEN G.Origen = ''Clientes'' THEN G.RazonSocialReceptor ELSE G.RazonSocialEmisor END AS RazonSocial,
       G.uuid AS UUID, G.Serie, G.Folio, G.TipoComprobante, G.FechaFacturacion, G.FechaTimbrado, G.Moneda, G.Subtotal,
       G.Descuento, G.Iva, G.Total, G.EstatusSAT, G.Cancelado
FROM [@gMaestra@] G
WHERE G.Num_Doc > 0 AND G.Origen IN (SELECT Origen FROM @Porigen)
  AND YEAR(CASE WHEN @PORFECHATIMBRADO = 1 THEN G.FechaTimbrado ELSE G.FechaFacturacion END) = @ANIO
  AND MONTH(CASE WHEN @PORFECHATIMBRADO = 1 THEN G.FechaTimbrado ELSE G.FechaFacturacion END) = @MES
ORDER BY G.FechaFacturacion');
