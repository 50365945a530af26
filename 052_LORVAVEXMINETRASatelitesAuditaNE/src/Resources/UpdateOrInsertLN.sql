-- UpdateOrInsertLN: the merged lists LN69 and LN69B rebuilt from the downloaded files' tables (script_CreateTablesLN);
-- the RFCs of the 69 list's eliminated file stay flagged Eliminado. CLS_Articulo69DAL.InsertOrUpdateLN reads ErrMessage
-- of the one row returned (empty when the lists were rebuilt).
DELETE FROM LN69
INSERT INTO LN69 (FHA_ALTA, USUARIO, RFC, Nombre, Tipo, Persona, FechaIni, Monto, FechaPub, Eliminado, Descargado, FHA_CAMBIO, FHA_CAMBIO_SAT, FHA_CAMBIO_DOC)
SELECT FHA_ALTA, USUARIO, RFC, Nombre, Tipo, Persona, FechaIni, Monto, FechaPub, Eliminado, Descargado, FHA_CAMBIO, FHA_CAMBIO_SAT, FHA_CAMBIO_DOC FROM fileCancelados
UNION ALL
SELECT FHA_ALTA, USUARIO, RFC, Nombre, Tipo, Persona, FechaIni, Monto, FechaPub, Eliminado, Descargado, FHA_CAMBIO, FHA_CAMBIO_SAT, FHA_CAMBIO_DOC FROM fileCondonadosMultas
UNION ALL
SELECT FHA_ALTA, USUARIO, RFC, Nombre, Tipo, Persona, FechaIni, Monto, FechaPub, Eliminado, Descargado, FHA_CAMBIO, FHA_CAMBIO_SAT, FHA_CAMBIO_DOC FROM fileCondonadosMercantil
UNION ALL
SELECT FHA_ALTA, USUARIO, RFC, Nombre, Tipo, Persona, FechaIni, Monto, FechaPub, Eliminado, Descargado, FHA_CAMBIO, FHA_CAMBIO_SAT, FHA_CAMBIO_DOC FROM fileCondonadosRecargos
UNION ALL
SELECT FHA_ALTA, USUARIO, RFC, Nombre, Tipo, Persona, FechaIni, Monto, FechaPub, Eliminado, Descargado, FHA_CAMBIO, FHA_CAMBIO_SAT, FHA_CAMBIO_DOC FROM fileCondonadosDecreto
UNION ALL
SELECT FHA_ALTA, USUARIO, RFC, Nombre, Tipo, Persona, FechaIni, Monto, FechaPub, Eliminado, Descargado, FHA_CAMBIO, FHA_CAMBIO_SAT, FHA_CAMBIO_DOC FROM fileRetornoInversiones
UNION ALL
SELECT FHA_ALTA, USUARIO, RFC, Nombre, Tipo, Persona, FechaIni, Monto, FechaPub, Eliminado, Descargado, FHA_CAMBIO, FHA_CAMBIO_SAT, FHA_CAMBIO_DOC FROM fileExigibles
UNION ALL
SELECT FHA_ALTA, USUARIO, RFC, Nombre, Tipo, Persona, FechaIni, Monto, FechaPub, Eliminado, Descargado, FHA_CAMBIO, FHA_CAMBIO_SAT, FHA_CAMBIO_DOC FROM fileFirmes
UNION ALL
SELECT FHA_ALTA, USUARIO, RFC, Nombre, Tipo, Persona, FechaIni, Monto, FechaPub, Eliminado, Descargado, FHA_CAMBIO, FHA_CAMBIO_SAT, FHA_CAMBIO_DOC FROM fileNoLocalizados
UNION ALL
SELECT FHA_ALTA, USUARIO, RFC, Nombre, Tipo, Persona, FechaIni, Monto, FechaPub, Eliminado, Descargado, FHA_CAMBIO, FHA_CAMBIO_SAT, FHA_CAMBIO_DOC FROM fileSentencias
UPDATE LN69 SET Eliminado = 1 WHERE RFC IN (SELECT RFC FROM fileEliminados)
INSERT INTO LN69 (FHA_ALTA, USUARIO, RFC, Nombre, Tipo, Persona, FechaIni, Monto, FechaPub, Eliminado, Descargado, FHA_CAMBIO, FHA_CAMBIO_SAT, FHA_CAMBIO_DOC) SELECT FHA_ALTA, USUARIO, RFC, Nombre, Tipo, Persona, FechaIni, Monto, FechaPub, 1, Descargado, FHA_CAMBIO, FHA_CAMBIO_SAT, FHA_CAMBIO_DOC FROM fileEliminados WHERE RFC NOT IN (SELECT RFC FROM LN69)
DELETE FROM LN69B
INSERT INTO LN69B (FHA_ALTA, USUARIO, RFC, Nombre, Tipo, Infosatpresunto, fhasatpresunto, Infodofpresunto, fhasatdesvirtuaron, Infodesvirtuaron, fhadofdesvirtuaron, Infodefinitivo, fhasatdefinitivos, fhadofdefinitivos, Infosentenciafavorable, fhasatsentenciafavorable, Infosentenciafavorable2, fhadofsentenciafavorable, Descargado, Eliminado, FHA_CAMBIO, FHA_CAMBIO_SAT, FHA_CAMBIO_DOC)
SELECT FHA_ALTA, USUARIO, RFC, Nombre, Tipo, Infosatpresunto, fhasatpresunto, Infodofpresunto, fhasatdesvirtuaron, Infodesvirtuaron, fhadofdesvirtuaron, Infodefinitivo, fhasatdefinitivos, fhadofdefinitivos, Infosentenciafavorable, fhasatsentenciafavorable, Infosentenciafavorable2, fhadofsentenciafavorable, Descargado, Eliminado, FHA_CAMBIO, FHA_CAMBIO_SAT, FHA_CAMBIO_DOC FROM fileDefinitivos
UNION ALL
SELECT FHA_ALTA, USUARIO, RFC, Nombre, Tipo, Infosatpresunto, fhasatpresunto, Infodofpresunto, fhasatdesvirtuaron, Infodesvirtuaron, fhadofdesvirtuaron, Infodefinitivo, fhasatdefinitivos, fhadofdefinitivos, Infosentenciafavorable, fhasatsentenciafavorable, Infosentenciafavorable2, fhadofsentenciafavorable, Descargado, Eliminado, FHA_CAMBIO, FHA_CAMBIO_SAT, FHA_CAMBIO_DOC FROM fileDesvirtuados
UNION ALL
SELECT FHA_ALTA, USUARIO, RFC, Nombre, Tipo, Infosatpresunto, fhasatpresunto, Infodofpresunto, fhasatdesvirtuaron, Infodesvirtuaron, fhadofdesvirtuaron, Infodefinitivo, fhasatdefinitivos, fhadofdefinitivos, Infosentenciafavorable, fhasatsentenciafavorable, Infosentenciafavorable2, fhadofsentenciafavorable, Descargado, Eliminado, FHA_CAMBIO, FHA_CAMBIO_SAT, FHA_CAMBIO_DOC FROM filePresuntos
UNION ALL
SELECT FHA_ALTA, USUARIO, RFC, Nombre, Tipo, Infosatpresunto, fhasatpresunto, Infodofpresunto, fhasatdesvirtuaron, Infodesvirtuaron, fhadofdesvirtuaron, Infodefinitivo, fhasatdefinitivos, fhadofdefinitivos, Infosentenciafavorable, fhasatsentenciafavorable, Infosentenciafavorable2, fhadofsentenciafavorable, Descargado, Eliminado, FHA_CAMBIO, FHA_CAMBIO_SAT, FHA_CAMBIO_DOC FROM fileSentenciasFavorables
SELECT '' AS ErrMessage
