-- SP_BulkInsertToTables: moves the rows a caller loaded into a work table (@Tabla) into a book
-- (@Libro): the columns named in @Campos (comma-separated), matched on the key column @Llave.
-- Rows whose key the book already holds are updated when @Actualizar is 1 and left alone
-- otherwise; the others are added with the book's next document numbers (past its last document
-- and its folio, which then moves past them). Returns one row, ERRORMESSAGE: empty when it worked.
CREATE PROCEDURE SP_BulkInsertToTables @Usuario NVARCHAR(50), @Tabla NVARCHAR(128), @Libro NVARCHAR(128), @Campos NVARCHAR(MAX), @Llave NVARCHAR(128), @Actualizar BIT = 0
AS
BEGIN
    DECLARE @Destino NVARCHAR(128), @Bloque INT, @Siguiente INT, @Folio INT, @Sql NVARCHAR(MAX)
    DECLARE @Lista NVARCHAR(MAX), @Campo NVARCHAR(128), @Pos INT, @Columnas NVARCHAR(MAX), @Asignaciones NVARCHAR(MAX)
    SELECT @Destino = M.TAB_ENC, @Bloque = B.CVE_BLOQ FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = @Libro
    IF @Destino IS NULL
    BEGIN
        SELECT 'No existe el libro ' + @Libro AS ERRORMESSAGE
        RETURN
    END
    BEGIN TRY
        SET @Columnas = ''
        SET @Asignaciones = ''
        SET @Lista = @Campos + ','
        WHILE LEN(@Lista) > 0
        BEGIN
            SET @Pos = CHARINDEX(',', @Lista)
            SET @Campo = LTRIM(RTRIM(SUBSTRING(@Lista, 1, @Pos - 1)))
            SET @Lista = SUBSTRING(@Lista, @Pos + 1, LEN(@Lista))
            IF LEN(@Campo) > 0
            BEGIN
                SET @Columnas = @Columnas + ', [' + @Campo + ']'
                IF @Campo <> @Llave
                    SET @Asignaciones = @Asignaciones + ', [' + @Campo + '] = (SELECT T.[' + @Campo + '] FROM [' + @Tabla + '] T WHERE T.[' + @Llave + '] = [' + @Destino + '].[' + @Llave + '])'
            END
        END
        IF @Actualizar = 1 AND LEN(@Asignaciones) > 0
        BEGIN
            SET @Sql = 'UPDATE [' + @Destino + '] SET ' + SUBSTRING(@Asignaciones, 3, LEN(@Asignaciones)) + ', [USUARIO] = @Usuario, [FHA_CAMBIO] = GETDATE() '
                + 'WHERE [Num_Doc] > 0 AND [' + @Llave + '] IN (SELECT [' + @Llave + '] FROM [' + @Tabla + '])'
            EXEC sp_executesql @Sql, N'@Usuario NVARCHAR(50)', @Usuario
        END
        SET @Sql = 'SELECT @Siguiente = ISNULL(MAX([Num_Doc]), 0) + 1 FROM [' + @Destino + ']'
        EXEC sp_executesql @Sql, N'@Siguiente INT OUTPUT', @Siguiente OUTPUT
        SELECT @Folio = ISNULL(FOL_ACT, 0) FROM dbCONF_BLOQ WHERE CVE_BLOQ = @Bloque
        IF @Folio > @Siguiente SET @Siguiente = @Folio
        SET @Sql = 'INSERT INTO [' + @Destino + '] ([Num_Doc], [CVE_ENC], [Dato_Id], [CVE_BLOQ], [USUARIO], [FHA_ALTA]' + @Columnas + ') '
            + 'SELECT @Siguiente - 1 + ROW_NUMBER() OVER (ORDER BY T.[' + @Llave + ']), @Siguiente - 1 + ROW_NUMBER() OVER (ORDER BY T.[' + @Llave + ']), '
            + '@Siguiente - 1 + ROW_NUMBER() OVER (ORDER BY T.[' + @Llave + ']), @Bloque, @Usuario, GETDATE()' + REPLACE(@Columnas, ', [', ', T.[') + ' '
            + 'FROM [' + @Tabla + '] T WHERE NOT EXISTS (SELECT 1 FROM [' + @Destino + '] D WHERE D.[' + @Llave + '] = T.[' + @Llave + '])'
        EXEC sp_executesql @Sql, N'@Siguiente INT, @Bloque INT, @Usuario NVARCHAR(50)', @Siguiente, @Bloque, @Usuario
        SET @Sql = 'SELECT @Siguiente = ISNULL(MAX([Num_Doc]), 0) + 1 FROM [' + @Destino + ']'
        EXEC sp_executesql @Sql, N'@Siguiente INT OUTPUT', @Siguiente OUTPUT
        UPDATE dbCONF_BLOQ SET FOL_ACT = @Siguiente WHERE CVE_BLOQ = @Bloque AND ISNULL(FOL_ACT, 0) < @Siguiente
        SELECT '' AS ERRORMESSAGE
    END TRY
    BEGIN CATCH
        SELECT ERROR_MESSAGE() AS ERRORMESSAGE
    END CATCH
END
