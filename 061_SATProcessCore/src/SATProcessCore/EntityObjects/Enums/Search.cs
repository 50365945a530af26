/*
 * Chooses emitted, received or both for a search, numbered 0 to 2.
 */
namespace SATProcessCore.EntityObjects.Enums
{
    public class Search
    {
        public enum FindBy
        {
            Emited = 0,
            Received = 1,
            Both = 2
        };
    }
}
