-- SP_Aud_PaperComparativo02: Paper's comparison of the payment CFDI the SAT holds for the company Comp_RFC (SAT master
-- gMaestraSAT with its payments PagosPP and their documents DocRel) with the SAP records (MaestraSAP), by the payment's
-- UUID, dated by @CampoFecha (the payment date, FechaPago, or the CFDI date) from @FHAINI to @FHAFIN. @STATUS keeps the
-- CFDI of that SAT status (empty or TODOS: any), @TIPO the found (ENCONTRADOS) or missing (NOENCONTRADOS) ones in SAP
-- (other: all); @IncluirP / @ExcluirP are comma-separated lists of issuers' RFCs to keep only / to leave out, and
-- @IntervaloINI..@IntervaloFIN the days between the payment and its SAP registration. The suppliers recorded in
-- ExcProvError as excluded (@ValorExclusion) are left out. CLS_Reports_BAL writes the books' tables, the exclusion type
-- and the company's RFC in place of the names.
CREATE PROCEDURE SP_Aud_PaperComparativo02
    @FHAINI NVARCHAR(20), @FHAFIN NVARCHAR(20), @STATUS NVARCHAR(50), @TIPO NVARCHAR(50), @CampoFecha NVARCHAR(50),
    @IncluirP NVARCHAR(MAX), @ExcluirP NVARCHAR(MAX), @IntervaloINI NVARCHAR(10), @IntervaloFIN NVARCHAR(10)
AS
SELECT M.UUIDSAT AS UUIDPago, M.RFCEmisorSAT, M.RazonSocialEmisorSAT, P.FechaPagoSAT, P.MontoSAT, P.MonedaPSAT,
       D.IdDocumentoSAT AS UUIDFactura, D.ImpPagadoSAT, M.EstatusSAT, S.PaymentNumRegistroSAP, S.PaymentFechaRegistroSAP,
       S.PaymentMontoTotal, CASE WHEN S.Num_Doc IS NULL THEN 'NO' ELSE 'SI' END AS EnSAP
FROM gMaestraSAT M
INNER JOIN PagosPP P ON P.OperacionIdSAT = M.Num_Doc AND P.Num_Doc > 0
LEFT JOIN DocRel D ON D.OperacionIdSAT = P.Num_Doc AND D.Num_Doc > 0
LEFT JOIN MaestraSAP S ON S.PaymentUUID = M.UUIDSAT AND S.Num_Doc > 0
WHERE M.Num_Doc > 0 AND M.TipoComprobanteSAT = 'P' AND M.RFCReceptorSAT = 'Comp_RFC'
  AND CONVERT(DATE, CASE WHEN @CampoFecha = 'FechaPago' THEN P.FechaPagoSAT ELSE M.FechaFacturacionSAT END)
      BETWEEN CONVERT(DATE, @FHAINI) AND CONVERT(DATE, @FHAFIN)
  AND (ISNULL(@STATUS, '') IN ('', 'TODOS') OR M.EstatusSAT = @STATUS)
  AND (ISNULL(@TIPO, '') <> 'ENCONTRADOS' OR S.Num_Doc IS NOT NULL)
  AND (ISNULL(@TIPO, '') <> 'NOENCONTRADOS' OR S.Num_Doc IS NULL)
  AND (ISNULL(@IncluirP, '') = '' OR ',' + REPLACE(REPLACE(@IncluirP, '''', ''), ' ', '') + ',' LIKE '%,' + M.RFCEmisorSAT + ',%')
  AND (ISNULL(@ExcluirP, '') = '' OR ',' + REPLACE(REPLACE(@ExcluirP, '''', ''), ' ', '') + ',' NOT LIKE '%,' + M.RFCEmisorSAT + ',%')
  AND (ISNULL(@IntervaloINI, '') = '' OR S.Num_Doc IS NULL
       OR DATEDIFF(DAY, P.FechaPagoSAT, S.PaymentFechaRegistroSAP) BETWEEN CONVERT(INT, @IntervaloINI) AND CONVERT(INT, @IntervaloFIN))
  AND M.RFCEmisorSAT NOT IN (SELECT E.RFCProveedor FROM ExcProvError E WHERE E.Num_Doc > 0 AND E.TipoExclusion = '@ValorExclusion')
ORDER BY P.FechaPagoSAT
