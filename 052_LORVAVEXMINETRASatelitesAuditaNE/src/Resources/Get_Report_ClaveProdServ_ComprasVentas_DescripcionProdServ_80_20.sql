-- The purchases or sales 80/20 by product or service description: runs the base report procedure (usp_RPT_RPT_CLAVEPRODSERV_VENTAS_COMPRAS_DEV,
-- renamed by CLS_Reports_BAL) for origin @ORIGEN from @FECHA_INICIAL to @FECHA_FINAL and adds up its amount per product or service description,
-- largest first, with each one's share of the whole.
CREATE TABLE #Lineas (ClaveProdServ NVARCHAR(50), Descripcion NVARCHAR(1000), RFC NVARCHAR(20), RazonSocial NVARCHAR(300),
    EntidadFederativa NVARCHAR(100), Importe DECIMAL(18, 2))
INSERT INTO #Lineas EXEC usp_RPT_RPT_CLAVEPRODSERV_VENTAS_COMPRAS_DEV @ORIGEN, @FECHA_INICIAL, @FECHA_FINAL, @USAR_DESC_SAT
SELECT Descripcion, SUM(Importe) AS Importe, SUM(Importe) * 100.0 / (SELECT SUM(Importe) FROM #Lineas) AS Porcentaje
FROM #Lineas
GROUP BY Descripcion
ORDER BY Importe DESC
DROP TABLE #Lineas
