/*
 * Declares a connector contract: three settable string properties, an init that takes a book name,
 * a table-name getter and three parameterless ensure members that return nothing.
 */
namespace SATProcessCore.Infraestructure.Database.ConsoftDB
{
    //Represents a connector Consoft connector object 
    public interface IConectorConsoft
    {
        string ConnectionString { get; set; }
        string BookName { get; set; }
        string TableName { get; set; }

        void init(string bookName);

        string getTableName();
        void ensureInitParamsIsValid();
        void ensureTableNameIsValid();
        void ensureBookIsValid();
    }
}
