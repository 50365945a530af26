-- fn_Articulo69_EstatusRFC: the SAT list status of an RFC, written from CLS_Articulo69DAL, which creates it beside the
-- merged lists (script_CreateTablesLN): the article 69-B situation (Tipo) when the RFC is on LN69B, else the article
-- 69 supposition (Tipo) when it is on LN69 and not eliminated, else an empty text.
CREATE FUNCTION fn_Articulo69_EstatusRFC (@RFC NVARCHAR(20))
RETURNS NVARCHAR(100)
AS
BEGIN
    DECLARE @Estatus NVARCHAR(100)
    SET @Estatus = (SELECT TOP 1 Tipo FROM LN69B WHERE RFC = @RFC AND ISNULL(Eliminado, 0) = 0)
    IF @Estatus IS NULL
        SET @Estatus = (SELECT TOP 1 Tipo FROM LN69 WHERE RFC = @RFC AND ISNULL(Eliminado, 0) = 0)
    RETURN ISNULL(@Estatus, '')
END
