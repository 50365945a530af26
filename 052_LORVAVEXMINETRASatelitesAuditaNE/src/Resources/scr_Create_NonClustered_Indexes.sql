-- A non-clustered index IX_{0}_{1} on the book's table {0} over the columns {2}, created once, with the columns {3}
-- carried (INCLUDE) where the caller names any.
IF NOT EXISTS (SELECT 1 FROM sys.indexes WHERE name = 'IX_{0}_{1}')
    EXEC ('CREATE NONCLUSTERED INDEX [IX_{0}_{1}] ON [{0}] ({2})' + CASE WHEN LEN('{3}') > 0 THEN ' INCLUDE ({3})' ELSE '' END)
