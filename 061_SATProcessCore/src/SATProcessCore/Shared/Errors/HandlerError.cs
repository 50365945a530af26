using System;
using SATProcessCore.Infraestructure.Logger;

namespace SATProcessCore.Shared.Errors
{
    /// <summary>
    /// Writes a caught error to the process log; the caller decides whether to throw again.
    /// </summary>
    public static class HandlerError
    {
        public static void Message(Exception exception, string message)
        {
            CustomLogger.Instance.Error(string.Format("{0}: {1}", message, exception?.Message));
        }
    }
}
