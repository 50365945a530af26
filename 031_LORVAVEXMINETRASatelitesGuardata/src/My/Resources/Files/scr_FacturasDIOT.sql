-- Facturas_DIOT: the suppliers' invoices of a month (by invoice date) with what the DIOT needs:
-- the third party (RFC, kind 04 national / 05 foreign, operation 85), the amounts by VAT rate
-- from the invoice lines, and whether the invoice is paid: PUE invoices are paid when issued,
-- PPD ones by the payments their complements relate (PAGADO, PARCIAL, NO PAGADO).
-- @ANIO and @MES are replaced by the year and month number; the <...> names by the books' tables.
SELECT 0 AS ID, 1 AS Aplica, G.UUID, G.Serie, G.Folio, COALESCE(G.FechaFacturacion, G.FechaTimbrado) AS Fecha,
       G.RFCEmisor AS RFC, G.RazonSocialEmisor AS RazonSocial,
       CASE WHEN G.RFCEmisor = 'XEXX010101000' THEN '05' ELSE '04' END AS TipoTercero, '85' AS TipoOperacion,
       G.MetodoDePago AS MetodoPago, G.FormaDePago, G.Moneda, G.TipoCambio,
       ISNULL(G.Subtotal, 0) AS Subtotal, ISNULL(G.Descuento, 0) AS Descuento, ISNULL(G.Iva, 0) AS Iva, ISNULL(G.Total, 0) AS Total,
       (SELECT SUM(ISNULL(D.Tras_Base, 0)) FROM <GCOMPROBANTEENC> C INNER JOIN <GCOMPROBANTEENCDET> D ON D.Num_Doc = C.Num_Doc
         WHERE C.IdgMaestra = G.Num_Doc AND D.Tras_Impuesto = '002' AND D.Tras_TasaoCuota = 0.16) AS Base16,
       (SELECT SUM(ISNULL(D.Tras_Importe, 0)) FROM <GCOMPROBANTEENC> C INNER JOIN <GCOMPROBANTEENCDET> D ON D.Num_Doc = C.Num_Doc
         WHERE C.IdgMaestra = G.Num_Doc AND D.Tras_Impuesto = '002' AND D.Tras_TasaoCuota = 0.16) AS Iva16,
       (SELECT SUM(ISNULL(D.Tras_Base, 0)) FROM <GCOMPROBANTEENC> C INNER JOIN <GCOMPROBANTEENCDET> D ON D.Num_Doc = C.Num_Doc
         WHERE C.IdgMaestra = G.Num_Doc AND D.Tras_Impuesto = '002' AND D.Tras_TasaoCuota = 0.08) AS Base8,
       (SELECT SUM(ISNULL(D.Tras_Importe, 0)) FROM <GCOMPROBANTEENC> C INNER JOIN <GCOMPROBANTEENCDET> D ON D.Num_Doc = C.Num_Doc
         WHERE C.IdgMaestra = G.Num_Doc AND D.Tras_Impuesto = '002' AND D.Tras_TasaoCuota = 0.08) AS Iva8,
       (SELECT SUM(ISNULL(D.Tras_Base, 0)) FROM <GCOMPROBANTEENC> C INNER JOIN <GCOMPROBANTEENCDET> D ON D.Num_Doc = C.Num_Doc
         WHERE C.IdgMaestra = G.Num_Doc AND D.Tras_Impuesto = '002' AND D.Tras_TasaoCuota = 0) AS Base0,
       (SELECT SUM(ISNULL(D.Tras_Base, 0)) FROM <GCOMPROBANTEENC> C INNER JOIN <GCOMPROBANTEENCDET> D ON D.Num_Doc = C.Num_Doc
         WHERE C.IdgMaestra = G.Num_Doc AND D.Tras_TipoFactor = 'Exento') AS BaseExento,
       CASE WHEN G.MetodoDePago = 'PUE' THEN ISNULL(G.Total, 0)
            ELSE (SELECT ISNULL(SUM(CAST(R.ImpPagado AS DECIMAL(18, 6))), 0) FROM <COMPLEMENTOSPAGOSDOCTORELACIONADO> R WHERE R.Num_Doc > 0 AND R.IdDocumento = G.UUID) END AS ImportePagado,
       CASE WHEN G.MetodoDePago = 'PUE' THEN 'PAGADO'
            WHEN (SELECT ISNULL(SUM(CAST(R.ImpPagado AS DECIMAL(18, 6))), 0) FROM <COMPLEMENTOSPAGOSDOCTORELACIONADO> R WHERE R.Num_Doc > 0 AND R.IdDocumento = G.UUID) >= ISNULL(G.Total, 0) THEN 'PAGADO'
            WHEN (SELECT ISNULL(SUM(CAST(R.ImpPagado AS DECIMAL(18, 6))), 0) FROM <COMPLEMENTOSPAGOSDOCTORELACIONADO> R WHERE R.Num_Doc > 0 AND R.IdDocumento = G.UUID) > 0 THEN 'PARCIAL'
            ELSE 'NO PAGADO' END AS Pagado
FROM <GMAESTRA> G
WHERE G.Num_Doc > 0 AND G.Origen = 'Proveedores' AND G.TipoComprobante IN ('Ingreso', 'I') AND ISNULL(G.Cancelado, 0) = 0
  AND YEAR(COALESCE(G.FechaFacturacion, G.FechaTimbrado)) = @ANIO AND MONTH(COALESCE(G.FechaFacturacion, G.FechaTimbrado)) = @MES
ORDER BY G.RFCEmisor, Fecha
