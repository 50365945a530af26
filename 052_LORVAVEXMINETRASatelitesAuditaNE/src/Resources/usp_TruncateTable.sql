-- usp_TruncateTable: empties the table @TableName (the import books the jobs reload).
CREATE PROCEDURE usp_TruncateTable
    @TableName NVARCHAR(128)
AS
BEGIN
    DECLARE @Sql NVARCHAR(MAX)
    SET @Sql = N'DELETE FROM [' + REPLACE(@TableName, N']', N']]') + N']'
    EXEC sp_executesql @Sql
END
