/*
 * Internal exception, visible only within this assembly, offering the three standard Exception
 * constructors and carrying no data of its own.
 */
using System;

namespace SATProcessCore.Exceptions.Historics
{
    class NotFoundAnalysisType : Exception
    {
        public NotFoundAnalysisType() : base()
        {

        }
        public NotFoundAnalysisType(string message) : base(message)
        {

        }
        public NotFoundAnalysisType(string message, Exception innerException) : base(message, innerException)
        {

        }
    }
}
