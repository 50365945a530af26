-- Guardata_ResumenMensualCancelados: the month's cancelled documents of the master book (gMaestra) by origin,
-- kind and grouping. Questions: @ANIO, @MES (month number),
-- @ORIGEN (the origins as a quoted list: 'Clientes','Proveedores'), @INICIALES (the user).
DECLARE @Maestra NVARCHAR(128), @Agrupaciones NVARCHAR(128), @NombreMes NVARCHAR(20), @Sql NVARCHAR(MAX)
SELECT @Maestra = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'gMaestra'
SELECT @Agrupaciones = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'gAgrupaciones'
SET @NombreMes = CASE CAST(@MES AS INT) WHEN 1 THEN 'Enero' WHEN 2 THEN 'Febrero' WHEN 3 THEN 'Marzo' WHEN 4 THEN 'Abril' WHEN 5 THEN 'Mayo' WHEN 6 THEN 'Junio'
    WHEN 7 THEN 'Julio' WHEN 8 THEN 'Agosto' WHEN 9 THEN 'Septiembre' WHEN 10 THEN 'Octubre' WHEN 11 THEN 'Noviembre' WHEN 12 THEN 'Diciembre' END
SET @Sql = N'SELECT G.Mes, G.Origen, G.TipoComprobante, ' + CASE WHEN @Agrupaciones IS NULL THEN N'CAST(NULL AS NVARCHAR(250))' ELSE N'A.Nombre' END + N' AS Agrupacion, G.AgrupacionId, '
    + N'COUNT(*) AS Registros, SUM(ISNULL(G.Subtotal, 0)) AS Subtotal, SUM(ISNULL(G.Iva, 0)) AS Iva, SUM(ISNULL(G.Total, 0)) AS Total '
    + N'FROM [' + @Maestra + N'] G ' + CASE WHEN @Agrupaciones IS NULL THEN N'' ELSE N'LEFT JOIN [' + @Agrupaciones + N'] A ON A.Num_Doc = G.AgrupacionId ' END
    + N'WHERE G.Num_Doc > 0 AND G.Anio = @Anio AND UPPER(G.Mes) = UPPER(@NombreMes) AND ISNULL(G.Cancelado, 0) <> 0 AND CHARINDEX(G.Origen, @Origen) > 0 '
    + N'GROUP BY G.Mes, G.Origen, G.TipoComprobante, ' + CASE WHEN @Agrupaciones IS NULL THEN N'' ELSE N'A.Nombre, ' END + N'G.AgrupacionId '
    + N'ORDER BY G.Origen, G.TipoComprobante'
EXEC sp_executesql @Sql, N'@Anio INT, @NombreMes NVARCHAR(20), @Origen NVARCHAR(MAX)', @ANIO, @NombreMes, @ORIGEN
