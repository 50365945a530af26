-- Guardata_ResumenAnual: a year's documents of the master book (gMaestra) by month, origin, kind
-- and grouping, as the annual summary's pivot reads them (Anio, Mes, Origen, TipoComprobante,
-- Agrupacion, Comprobantes, SubTotal, Iva, Total, Fuente). Cancelled documents are left out.
-- Questions: @ANIO, @ORIGEN (the origins as a quoted list), @INICIALES (the user).
-- @GeneralConfig@ stands for the general configuration's table (replaced when the report is saved).
DECLARE @Maestra NVARCHAR(128), @Agrupaciones NVARCHAR(128), @Sql NVARCHAR(MAX)
SELECT @Maestra = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'gMaestra'
SELECT @Agrupaciones = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'gAgrupaciones'
SET @Sql = N'SELECT G.Anio, G.Mes, G.Origen, G.TipoComprobante, ' + CASE WHEN @Agrupaciones IS NULL THEN N'CAST(NULL AS NVARCHAR(250))' ELSE N'A.Nombre' END + N' AS Agrupacion, '
    + N'COUNT(*) AS Comprobantes, SUM(ISNULL(G.Subtotal, 0)) AS SubTotal, SUM(ISNULL(G.Iva, 0)) AS Iva, SUM(ISNULL(G.Total, 0)) AS Total, ''Guardata'' AS Fuente '
    + N'FROM [' + @Maestra + N'] G ' + CASE WHEN @Agrupaciones IS NULL THEN N'' ELSE N'LEFT JOIN [' + @Agrupaciones + N'] A ON A.Num_Doc = G.AgrupacionId ' END
    + N'WHERE G.Num_Doc > 0 AND G.Anio = @Anio AND ISNULL(G.Cancelado, 0) = 0 AND CHARINDEX(G.Origen, @Origen) > 0 '
    + N'GROUP BY G.Anio, G.Mes, G.Origen, G.TipoComprobante' + CASE WHEN @Agrupaciones IS NULL THEN N'' ELSE N', A.Nombre' END
EXEC sp_executesql @Sql, N'@Anio INT, @Origen NVARCHAR(MAX)', @ANIO, @ORIGEN
