-- SP_ComprobantesConPagosSAT: the SAT receipts that can be paid (GMAESTRASAT; no payment, credit
-- note or payroll receipts) issued between @FechaIni and @FechaFin
-- whose origin is named in @Origen, one page of @Filas at a time, with the payments and the credit
-- notes that relate them. Cancelled receipts count only when @Cancelados is 1. Four result sets:
-- the number of receipts; the payments (UUIDDoctoRel, the receipt paid); the credit notes
-- (UUIDDoctoRelNC, the receipt they relate); the page of receipts (UUID).
-- The payments', the related documents' and the credit notes' tables stand under placeholder names
-- that the code replaces by the books' tables before it creates the procedure.
CREATE PROCEDURE SP_ComprobantesConPagosSAT @FechaIni DATETIME, @FechaFin DATETIME, @Mes INT, @Anio INT, @Origen NVARCHAR(MAX), @Usuario NVARCHAR(50),
    @Filas INT, @Pagina INT, @Cancelados INT
AS
BEGIN
    SELECT COUNT(*) AS CantReg FROM GMAESTRASAT GM
    WHERE GM.NUM_DOC > 0 AND GM.FECHAFACTURACIONSAT >= @FechaIni AND GM.FECHAFACTURACIONSAT < DATEADD(DAY, 1, @FechaFin)
      AND CHARINDEX(GM.ORIGENSAT, @Origen) > 0 AND ISNULL(GM.TIPOCOMPROBANTESAT, '') NOT IN ('PAGO', 'EGRESO', 'NOMINA') AND (@Cancelados = 1 OR ISNULL(GM.CANCELADOSAT, 0) <> 1)

    SELECT PGM.UUIDSAT AS UUIDPago, PGM.SERIESAT AS SeriePago, PGM.FOLIOSAT AS FolioPago, PAG.FECHAPAGOSAT AS FechaPago,
           PAG.MONEDAPSAT AS MonedaPago, PAG.MONTOSAT AS MontoPago, DOCREL.NUMPARCIALIDADSAT AS NumParcialidad,
           DOCREL.IMPSALDOANTSAT AS ImpSaldoAnt, DOCREL.IMPPAGADOSAT AS ImpPagado, DOCREL.IMPSALDOINSOLUTOSAT AS ImpSaldoInsoluto,
           DOCREL.IDDOCUMENTOSAT AS UUIDDoctoRel
    FROM COMLEMENTOSPAGOSDOCTORELACIONADOSSAT DOCREL
    INNER JOIN COMPLEMENTOSPAGOSPAGOSAT PAG ON DOCREL.OPERACIONIDSAT = PAG.NUM_DOC
    INNER JOIN GMAESTRASAT PGM ON PAG.OPERACIONIDSAT = PGM.NUM_DOC
    WHERE DOCREL.NUM_DOC > 0 AND ISNULL(PGM.CANCELADOSAT, 0) <> 1
      AND DOCREL.IDDOCUMENTOSAT IN (SELECT GM.UUIDSAT FROM GMAESTRASAT GM
          WHERE GM.NUM_DOC > 0 AND GM.FECHAFACTURACIONSAT >= @FechaIni AND GM.FECHAFACTURACIONSAT < DATEADD(DAY, 1, @FechaFin)
            AND CHARINDEX(GM.ORIGENSAT, @Origen) > 0 AND ISNULL(GM.TIPOCOMPROBANTESAT, '') NOT IN ('PAGO', 'EGRESO', 'NOMINA'))
    ORDER BY DOCREL.IDDOCUMENTOSAT, PAG.FECHAPAGOSAT

    SELECT NGM.UUIDSAT AS UUIDNotaCredito, NGM.SERIESAT AS Serie, NGM.FOLIOSAT AS Folio, NGM.FECHAFACTURACIONSAT AS Fecha,
           NC.TipoRelacionSAT AS TipoRelacion, NC.CfdiRelacionadoUUIDSAT AS UUIDDoctoRelNC
    FROM gComprobanteSATENC NC
    INNER JOIN GMAESTRASAT NGM ON NC.IDGMAESTRASAT = NGM.NUM_DOC
    WHERE NC.NUM_DOC > 0 AND ISNULL(NGM.CANCELADOSAT, 0) <> 1 AND ISNULL(NC.CfdiRelacionadoUUIDSAT, '') <> ''
      AND NC.CfdiRelacionadoUUIDSAT IN (SELECT GM.UUIDSAT FROM GMAESTRASAT GM
          WHERE GM.NUM_DOC > 0 AND GM.FECHAFACTURACIONSAT >= @FechaIni AND GM.FECHAFACTURACIONSAT < DATEADD(DAY, 1, @FechaFin)
            AND CHARINDEX(GM.ORIGENSAT, @Origen) > 0 AND ISNULL(GM.TIPOCOMPROBANTESAT, '') NOT IN ('PAGO', 'EGRESO', 'NOMINA'))
    ORDER BY NC.CfdiRelacionadoUUIDSAT, NGM.FECHAFACTURACIONSAT

    SELECT P.* FROM (
        SELECT GM.UUIDSAT AS UUID, GM.*, ROW_NUMBER() OVER (ORDER BY GM.FECHAFACTURACIONSAT, GM.NUM_DOC) AS Fila
        FROM GMAESTRASAT GM
        WHERE GM.NUM_DOC > 0 AND GM.FECHAFACTURACIONSAT >= @FechaIni AND GM.FECHAFACTURACIONSAT < DATEADD(DAY, 1, @FechaFin)
          AND CHARINDEX(GM.ORIGENSAT, @Origen) > 0 AND ISNULL(GM.TIPOCOMPROBANTESAT, '') NOT IN ('PAGO', 'EGRESO', 'NOMINA') AND (@Cancelados = 1 OR ISNULL(GM.CANCELADOSAT, 0) <> 1)) P
    WHERE P.Fila > (@Pagina - 1) * @Filas AND P.Fila <= @Pagina * @Filas
    ORDER BY P.Fila
END
