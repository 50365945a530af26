using System.Linq;
using System.Text;
using System.Data;

namespace SATProcessCore.Infraestructure.Database.ConsoftDB
{
    //Represent IDefaultCrud interface
    public interface IDefaultCrud
    {
        /// <summary>
        /// Set TableName before calling any method that reads or writes rows.
        /// </summary>
        string TableName {get; set; }
        //
        // Summary:
        //     Retrieves all the records from database.
        DataRowCollection findAll();
        /// <summary>
        /// find narrows the results, while findAll returns every record.
        /// </summary>
        DataRowCollection find();
        //
        // Summary:
        //     Counts the total registers found in the database.
        int count();
        //
        // Summary:
        //     Retrieves a single row by the given identifier.
        //
        //
        // Returns:
        //     An object with the selected row information.
        DataRow findById(int id);
        //
        // Summary:
        //     Returns a single register.
        //
        //
        // Returns:
        //     An object with the query result.
        DataRow findOne();
        //
        // Summary:
        //     Inserts the table
        //
        //
        // Parameters:
        //   data:
        //     An object with the records to be inserted into table.
        void create<T>(T data);
        //
        // Summary:
        //     Update the table.
        //
        //
        // Parameters:
        //   data:
        //     An object with the data to updated.
        void update<T>(int id, T data);
        /// <summary>
        /// An empty theConnectionString is the default when no connection string is passed.
        /// </summary>
        DataRowCollection query(StringBuilder sqlBuilder, string theConnectionString = "");
        //
        // Summary:
        //     Delete the record specified.
        //
        //
        // Parameters:
        //   data:
        //     An object with the record to be deleted.
        void delete(int id);
    }
}
