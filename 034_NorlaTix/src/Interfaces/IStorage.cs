using NorlaTix.Entities;

namespace NorlaTix.Interfaces
{
    /// <summary>
    /// Each implementation binds to one storage backend; the same Filter type identifies a document
    /// for both retrieval and removal.
    /// </summary>
    public interface IStorage
    {
        /// <summary>
        /// Saves a document in the associated storage.
        /// </summary>
        /// <param name="document">defines the document to save</param>
        void SaveDocument(Document document);

        /// <summary>
        /// Gets a document from the associated storage.
        /// </summary>
        /// <param name="filter">It identifies the document to be retrieved</param>
        /// <returns>a Document</returns>
        Document GetDocument(Filter filter);

        /// <summary>
        /// Deletes a document from the associated storage.
        /// </summary>
        /// <param name="filter">It identifies the document to be removed.</param>
        void DeleteDocument(Filter filter);
    }
}
