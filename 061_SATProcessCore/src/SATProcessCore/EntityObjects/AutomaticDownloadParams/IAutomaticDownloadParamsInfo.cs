/*
 * Adds a record Id to the automatic download parameters.
 */
namespace SATProcessCore.EntityObjects.AutomaticDownloadParams
{
    public interface IAutomaticDownloadParamsInfo :IAutomaticDownloadParams
    {
        int Id { get;  set; }
    }
}
