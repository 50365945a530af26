-- Pagos_DIOT: the payments made in a month to suppliers, from the payment complements they sent
-- (ComplementosPagosPago by its date, each related document of ComplementosPagosDoctoRelacionado),
-- with the invoice paid and its VAT in proportion to the amount paid, as the DIOT counts them.
-- @ANIO and @MES are replaced by the year and month number; the <...> names by the books' tables.
SELECT 0 AS ID, 1 AS Aplica, GP.UUID AS UUIDPago, P.FechaPago, R.IdDocumento AS UUID, F.Serie, F.Folio,
       GP.RFCEmisor AS RFC, GP.RazonSocialEmisor AS RazonSocial,
       CASE WHEN GP.RFCEmisor = 'XEXX010101000' THEN '05' ELSE '04' END AS TipoTercero, '85' AS TipoOperacion,
       ISNULL(F.MetodoDePago, R.MetodoDePagoDR) AS MetodoPago, P.FormaDePagoP AS FormaDePago, R.MonedaDR AS Moneda,
       CAST(R.ImpPagado AS DECIMAL(18, 6)) AS ImportePagado, ISNULL(F.Total, 0) AS Total,
       CASE WHEN ISNULL(F.Total, 0) > 0 THEN ISNULL(F.Subtotal, 0) * CAST(R.ImpPagado AS DECIMAL(18, 6)) / F.Total ELSE 0 END AS Subtotal,
       CASE WHEN ISNULL(F.Total, 0) > 0 THEN ISNULL(F.Iva, 0) * CAST(R.ImpPagado AS DECIMAL(18, 6)) / F.Total ELSE 0 END AS Iva,
       CASE WHEN F.Num_Doc IS NULL THEN 'NO PAGADO' ELSE 'PAGADO' END AS Pagado
FROM <COMPLEMENTOSPAGOSPAGO> P
INNER JOIN <GMAESTRA> GP ON GP.Num_Doc = P.OperacionId
INNER JOIN <COMPLEMENTOSPAGOSDOCTORELACIONADO> R ON R.OperacionId = P.Num_Doc AND R.Num_Doc > 0
LEFT JOIN <GMAESTRA> F ON F.UUID = R.IdDocumento AND F.Num_Doc > 0
WHERE P.Num_Doc > 0 AND GP.Origen = 'Proveedores' AND ISNULL(GP.Cancelado, 0) = 0
  AND YEAR(P.FechaPago) = @ANIO AND MONTH(P.FechaPago) = @MES
ORDER BY GP.RFCEmisor, P.FechaPago
