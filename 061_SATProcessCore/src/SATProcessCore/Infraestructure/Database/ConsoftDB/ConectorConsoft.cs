/*
 * Binds one book name to its header table name and a connection string. The table is looked up
 * through CLS_MAESTRA as soon as the object is constructed. The constructor fixes the connection
 * string first and then calls init, which sets BookName, resolves TableName and checks that
 * neither is empty. A failed lookup or an empty value makes construction throw. Failures are
 * logged through HandlerError and then rethrown.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using SATProcessCore.Exceptions.Errors;
using SATProcessCore.Infraestructure.Database.ConsoftDB.Interfaces;
using SATProcessCore.Shared.Errors;
using System;
using System.ComponentModel.Design;

namespace SATProcessCore.Infraestructure.Database.ConsoftDB
{
    public class ConectorConsoft : IConectorConsoft
    {
        private string _connectionString;
        /// <summary>
        /// While no value has been stored, the getter falls back to the global system connection
        /// string. That fallback is read again on each call.
        /// </summary>
        public string ConnectionString
        {
            get
            {
                return _connectionString ?? LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
            }
            set
            {
                _connectionString = value;
            }
        }
        public string BookName { get; set; }
        public string TableName { get; set; }

        public ConectorConsoft(string bookName, string connectionString = "")
        {
            // An empty string stores the current getter value, which is the global string at this
            // moment, so later changes to the global value are not picked up. A null argument is
            // not equal to "", so null is stored and the getter keeps falling back to the global
            // value dynamically.
            ConnectionString = connectionString != "" ? connectionString : ConnectionString;
            init(bookName);
        }

        public string getTableName()
        {
            try
            {
                CLS_MAESTRA cls_maestra = new CLS_MAESTRA { ConnectionString = ConnectionString };
                if (cls_maestra is not null)
                {
                    return cls_maestra.GetHeaderTableName(BookName);
                }
                else
                {
                    throw new ConnectionError("No se pudo establecer conexión con la CLS_MAESTRA", 100);
                }
            }
            catch (Exception e)
            {
                HandlerError.Message(e, "Ocurrió un error durante la operación " + nameof(getTableName));
                throw;
            }
        }
        public void ensureInitParamsIsValid()
        {
            ensureBookIsValid();
            ensureTableNameIsValid();
        }
        public void ensureTableNameIsValid()
        {
            if (string.IsNullOrEmpty(TableName))
            {
                throw new ValidationError("La nombre de la tabla '" + TableName + "' es inválido o no está inicializado", 100);
            }
        }
        public void ensureBookIsValid()
        {
            if (String.IsNullOrEmpty(BookName))
            {
                throw new ValidationError("El nombre del book '" + BookName + "' es inválido o no está inicializado", 100);
            }
        }
        /// <summary>
        /// BookName must be assigned before getTableName runs, because the lookup reads it.
        /// Validation comes last, so a lookup that returns an empty name throws a ValidationError.
        /// An error inside getTableName is logged there and logged again here before it propagates.
        /// </summary>
        public void init(string bookName)
        {
            try
            {
                BookName = bookName;
                TableName = getTableName();
                ensureInitParamsIsValid();
            }
            catch (Exception e)
            {
                HandlerError.Message(e, "Ocurrió un error durante la operación " + nameof(init));
                throw;
            }
        }
    }
}
