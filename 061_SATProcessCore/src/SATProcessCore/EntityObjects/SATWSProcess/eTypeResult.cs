/*
 * Gives the result states explicit values 0, 1 and 2, so an unassigned field of this type reads as
 * Processing.
 */
namespace SATProcessCore.EntityObjects.SATWSProcess
{
    public enum eTypeResult
    {
        Processing = 0,
        Successful = 1,
        Failed = 2
    }
}
