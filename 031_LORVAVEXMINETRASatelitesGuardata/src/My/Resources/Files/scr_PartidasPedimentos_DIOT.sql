-- Reporte_PedimentosYPartidas_DIOT: the customs declarations (pedimentos) paid in a month, from the
-- books the SAT's customs files are imported into (gAduana_DatosGenerales and
-- gAduana_ContribucionesPedimento). @TIPO = 'PEDIMENTOS': one row per declaration with its duties
-- (contribution 1 DTA, 3 IVA, 6 IGI); @TIPO = 'IVA': the VAT paid on each declaration.
-- @ANIO, @MES and @TIPO are replaced by the year, the month number and the quoted kind.
DECLARE @Generales NVARCHAR(128), @Contribuciones NVARCHAR(128), @Sql NVARCHAR(MAX)
SELECT @Generales = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'gAduana_DatosGenerales'
SELECT @Contribuciones = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'gAduana_ContribucionesPedimento'
IF @TIPO = 'IVA'
    SET @Sql = N'SELECT C.Clave, C.Patente, C.Pedimento, C.SeccionAduanera, C.ClaveContribucion, C.FormaPago, C.ImportePago, C.FechaPagoReal '
        + N'FROM [' + @Contribuciones + N'] C WHERE C.Num_Doc > 0 AND C.ClaveContribucion = 3 '
        + N'AND YEAR(C.FechaPagoReal) = @Anio AND MONTH(C.FechaPagoReal) = @Mes ORDER BY C.Clave'
ELSE
    SET @Sql = N'SELECT G.Clave, G.PatenteAduanal AS Patente, G.NumeroPedimento AS Pedimento, G.SeccionAduanera, G.RFC, G.NombreContribuyente, '
        + N'G.ClaveDocumento, G.TipoCambio, G.FechaPagoReal, '
        + N'(SELECT SUM(C.ImportePago) FROM [' + @Contribuciones + N'] C WHERE C.Num_Doc > 0 AND C.Clave = G.Clave AND C.ClaveContribucion = 1) AS DTA, '
        + N'(SELECT SUM(C.ImportePago) FROM [' + @Contribuciones + N'] C WHERE C.Num_Doc > 0 AND C.Clave = G.Clave AND C.ClaveContribucion = 3) AS IVA, '
        + N'(SELECT SUM(C.ImportePago) FROM [' + @Contribuciones + N'] C WHERE C.Num_Doc > 0 AND C.Clave = G.Clave AND C.ClaveContribucion = 6) AS IGI '
        + N'FROM [' + @Generales + N'] G WHERE G.Num_Doc > 0 AND YEAR(G.FechaPagoReal) = @Anio AND MONTH(G.FechaPagoReal) = @Mes ORDER BY G.Clave'
EXEC sp_executesql @Sql, N'@Anio INT, @Mes INT', @ANIO, @MES
