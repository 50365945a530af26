using System.Data;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>
    /// The SQL functions the library's procedures use and that older SQL Server versions lack, written from the installer's
    /// database fixes (CLS_Fixes_DAL.CreateSQLFunction*): each is created in the system database while it is missing;
    /// returns 1 when it was created, 0 when it stood there.
    /// </summary>
    public class CLS_FixesBAL
    {
        private static int CreateFunction(string Name, string Body)
        {
            string conn = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
            DataTable dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("SELECT name FROM sys.objects WHERE name = '{0}'", Name), conn);
            if (dt.Rows.Count > 0)
                return 0;
            PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("CREATE FUNCTION dbo.{0} {1}", Name, Body), conn);
            return 1;
        }

        /// <summary>The parts of a text between a separator, as a table of one column (value).</summary>
        public int CreateSQLFunctionStringSplit()
        {
            return CreateFunction("fn_StringSplit", @"(@Text NVARCHAR(MAX), @Separator NVARCHAR(10)) RETURNS @Parts TABLE (value NVARCHAR(MAX)) AS
BEGIN
    DECLARE @Pos INT = CHARINDEX(@Separator, @Text);
    WHILE @Pos > 0
    BEGIN
        INSERT INTO @Parts (value) VALUES (LEFT(@Text, @Pos - 1));
        SET @Text = SUBSTRING(@Text, @Pos + LEN(@Separator), LEN(@Text));
        SET @Pos = CHARINDEX(@Separator, @Text);
    END
    INSERT INTO @Parts (value) VALUES (@Text);
    RETURN;
END");
        }

        /// <summary>The last day of the month of a date.</summary>
        public int CreateSQLFunctionEOMonth()
        {
            return CreateFunction("fn_EOMonth", "(@Date DATETIME) RETURNS DATETIME AS BEGIN RETURN DATEADD(DAY, -1, DATEADD(MONTH, DATEDIFF(MONTH, 0, @Date) + 1, 0)); END");
        }

        /// <summary>The date of a year, month and day.</summary>
        public int CreateSQLFunctionDateFromParts()
        {
            return CreateFunction("fn_DateFromParts", "(@Year INT, @Month INT, @Day INT) RETURNS DATETIME AS BEGIN RETURN DATEADD(DAY, @Day - 1, DATEADD(MONTH, @Month - 1, DATEADD(YEAR, @Year - 1900, 0))); END");
        }

        /// <summary>A value cut to the number of decimals.</summary>
        public int CreateSQLFunctionLimitPrecision()
        {
            return CreateFunction("fn_LimitPrecision", "(@Value DECIMAL(38, 10), @Decimals INT) RETURNS DECIMAL(38, 10) AS BEGIN RETURN ROUND(@Value, @Decimals, 1); END");
        }

        /// <summary>A value rounded to the decimals as the SAT rounds (half away from zero).</summary>
        public int CreateSQLFunctionRoundSAT()
        {
            return CreateFunction("fn_RoundSAT", "(@Value DECIMAL(38, 10), @Decimals INT) RETURNS DECIMAL(38, 10) AS BEGIN RETURN ROUND(@Value, @Decimals); END");
        }
    }
}
