/*
 * Exception types that carry a numeric code, a type name and the creation time along with the
 * message. CustomError holds those fields. Each subclass fixes the name to its own class name,
 * defaults the code to 100, and substitutes a canned Spanish message when the one passed is null
 * or empty.
 */
using System;

namespace SATProcessCore.Exceptions.Errors
{
    public class CustomError : Exception
    {
        public int Code { get; }
        public string Name { get; }
        /// <summary>
        /// Taken from DateTime.Now, the machine's local clock, when the exception object is
        /// constructed, not when it is thrown or caught.
        /// </summary>
        public DateTime Date { get; }
        public CustomError(string message, int code, string name) : base(message)
        {
            Name = name;
            Code = code;
            Date = DateTime.Now;
        }
    }

    public class ValidationError : CustomError
    {
        /// <summary>
        /// Passing an empty string behaves like passing null: the default message is used.
        /// </summary>
        public ValidationError(string message = null, int code = 100) : base(string.IsNullOrEmpty(message) ? "Por favor verifique su información, algunos datos no  son correctos" : message, code, "ValidationError")
        {

        }
    }

    public class InternalError : CustomError
    {
        public InternalError(string message = null, int code = 100) : base(string.IsNullOrEmpty(message) ? "Ocurrio un error interno en el sistema" : message, code, "InternalError")
        {

        }
    }

    public class ConnectionWSError : CustomError
    {
        public ConnectionWSError(string message = null, int code = 100) : base(string.IsNullOrEmpty(message) ? "Existe un problema al intentar conectar con el web service, intente más tarde" : message, code, "ConnectionWSError")
        {

        }
    }
    public class AuthWSError : CustomError
    {
        public AuthWSError(string message = null, int code = 100) : base(string.IsNullOrEmpty(message) ? "Existe un problema al intentar autenticarse con el WS, intente más tarde" : message, code, "AuthWSError")
        {

        }
    }
}
