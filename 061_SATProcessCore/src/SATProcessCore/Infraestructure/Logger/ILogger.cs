/*
 * Declares four logging levels, Info, Error, Debug and Warn, each taking one message string.
 */
using System;

namespace SATProcessCore.Infraestructure.Logger
{
    public interface ILogger
    {
        void Info(String message);
        void Error(String message);
        void Debug(String message);
        void Warn(String message);
    }
}
