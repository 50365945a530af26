-- Guardata_ResumenAnualPagos: a year's documents of the master book (gMaestra) by month of payment
-- (@FECHAPAGO = 'FechaPago': the payment date the payment complements set) or of stamping (any other
-- value), origin, kind, payment method and grouping, as the payments pivot reads them (Anio, Mes,
-- Origen, TipoComprobante, MetodoPago, Agrupacion, Comprobantes, SubTotal, Iva, Total, Fuente).
-- Questions: @ANIO, @ORIGEN (the origins as a quoted list), @INICIALES (the user), @FECHAPAGO.
-- gGeneralConfigTableName stands for the general configuration's table (replaced when saved).
DECLARE @Maestra NVARCHAR(128), @Agrupaciones NVARCHAR(128), @Fecha NVARCHAR(40), @Sql NVARCHAR(MAX)
SELECT @Maestra = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'gMaestra'
SELECT @Agrupaciones = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'gAgrupaciones'
SET @Fecha = CASE WHEN @FECHAPAGO = 'FechaPago' THEN N'G.FechaPago' ELSE N'G.FechaTimbrado' END
SET @Sql = N'SELECT YEAR(' + @Fecha + N') AS Anio, MONTH(' + @Fecha + N') AS Mes, G.Origen, G.TipoComprobante, G.MetodoDePago AS MetodoPago, '
    + CASE WHEN @Agrupaciones IS NULL THEN N'CAST(NULL AS NVARCHAR(250))' ELSE N'A.Nombre' END + N' AS Agrupacion, '
    + N'COUNT(*) AS Comprobantes, SUM(ISNULL(G.Subtotal, 0)) AS SubTotal, SUM(ISNULL(G.Iva, 0)) AS Iva, SUM(ISNULL(G.Total, 0)) AS Total, ''Guardata'' AS Fuente '
    + N'FROM [' + @Maestra + N'] G ' + CASE WHEN @Agrupaciones IS NULL THEN N'' ELSE N'LEFT JOIN [' + @Agrupaciones + N'] A ON A.Num_Doc = G.AgrupacionId ' END
    + N'WHERE G.Num_Doc > 0 AND ' + @Fecha + N' IS NOT NULL AND YEAR(' + @Fecha + N') = @Anio AND ISNULL(G.Cancelado, 0) = 0 AND CHARINDEX(G.Origen, @Origen) > 0 '
    + N'GROUP BY YEAR(' + @Fecha + N'), MONTH(' + @Fecha + N'), G.Origen, G.TipoComprobante, G.MetodoDePago' + CASE WHEN @Agrupaciones IS NULL THEN N'' ELSE N', A.Nombre' END
EXEC sp_executesql @Sql, N'@Anio INT, @Origen NVARCHAR(MAX)', @ANIO, @ORIGEN
