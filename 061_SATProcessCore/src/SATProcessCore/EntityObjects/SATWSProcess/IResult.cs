/*
 * Declares a result made of a code string, an eTypeResult status and a message string, all
 * settable.
 */
using System;

namespace SATProcessCore.EntityObjects.SATWSProcess
{
    public interface IResult
    {
        String Code { get; set; }
        eTypeResult Result { get; set; }
        String Message { get; set; }
    }
}
