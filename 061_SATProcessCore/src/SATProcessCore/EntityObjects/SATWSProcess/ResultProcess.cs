/*
 * Result of a processing step: a code, a result kind and a message. The IResult constructor copies
 * all three from another result, so any result can be re-wrapped as this type; the two-argument
 * constructor leaves Message null.
 */
using System;

namespace SATProcessCore.EntityObjects.SATWSProcess
{
    public class ResultProcess : IResult
    {
        public String Code { get; set; }
        public eTypeResult Result { get; set; }
        public String Message { get; set; }

        public ResultProcess() { }

        public ResultProcess(IResult result)
        {
            Code = result.Code;
            Result = result.Result;
            Message = result.Message;
        }

        public ResultProcess(String code, eTypeResult result)
        {
            Code = code;
            Result = result;
        }

        public ResultProcess(String code, eTypeResult result, String message)
        {
            Code = code;
            Result = result;
            Message = message;
        }
    }
}
