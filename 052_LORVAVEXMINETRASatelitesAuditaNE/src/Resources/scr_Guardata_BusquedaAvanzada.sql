-- BusquedaAvanzadaComprobantesImportados: the CFDI imported into Guardata (gMaestra) of origin @Origen (empty: any) whose field @BusquedaPor (UUID, RFC or Folio) holds one of the comma-separated @Valores, dated
-- from @FINI to @FFINAL when @ChkRangoFecha = 1, by the CFDI date (@CampoFecha 'FechaFacturacion') or the stamp. @USR is
-- the user who searches.
SELECT Num_Doc, UUID, Serie, Folio, TipoComprobante, RFCEmisor, RazonSocialEmisor, RFCReceptor, RazonSocialReceptor, FechaFacturacion,
       FechaTimbrado, Total, EstatusSAT, Origen
FROM gMaestra
WHERE Num_Doc > 0 AND (ISNULL(@Origen, '') = '' OR Origen = @Origen)
  AND (@ChkRangoFecha <> 1 OR CONVERT(DATE, CASE WHEN @CampoFecha = 'FechaFacturacion' THEN FechaFacturacion ELSE FechaTimbrado END) BETWEEN @FINI AND @FFINAL)
  AND ',' + REPLACE(@Valores, ' ', '') + ',' LIKE '%,' + CASE @BusquedaPor WHEN 'RFC' THEN (CASE WHEN Origen = 'Clientes' THEN RFCReceptor ELSE RFCEmisor END) WHEN 'Folio' THEN Folio ELSE UUID END + ',%'
ORDER BY FechaFacturacion
