// Stand-in for DevExpress DevExpress.XtraEditors.Repository.RepositoryItemCollection, written from this project's callers.
using System.Collections.ObjectModel;

namespace DevExpress.XtraEditors.Repository
{
    public class RepositoryItemCollection : Collection<RepositoryItem>
    {
        public void AddRange(RepositoryItem[] items)
        {
            foreach (var i in items) Add(i);
        }

        /// <summary>Adds a new item of the editor the name gives ("CheckEdit" makes a RepositoryItemCheckEdit).</summary>
        public RepositoryItem Add(string editorName)
        {
            System.Type type = typeof(RepositoryItem).Assembly.GetType(typeof(RepositoryItem).Namespace + ".RepositoryItem" + editorName);
            if (type == null || !typeof(RepositoryItem).IsAssignableFrom(type))
                throw new System.ArgumentException("Unknown editor: " + editorName, nameof(editorName));
            RepositoryItem item = (RepositoryItem)System.Activator.CreateInstance(type);
            Add(item);
            return item;
        }
    }
}
