// Stand-in for DevExpress DevExpress.XtraEditors.Repository.RepositoryItemTextEdit, written from this project's callers.
using System.Windows.Forms;

namespace DevExpress.XtraEditors.Repository
{
    public class RepositoryItemTextEdit : RepositoryItem
    {
        int maxLength;
        char passwordChar;
        bool useSystemPasswordChar;
        CharacterCasing characterCasing;

        public DevExpress.XtraEditors.Mask.MaskProperties Mask { get; } = new DevExpress.XtraEditors.Mask.MaskProperties();
        public string NullValuePrompt { get; set; }
        public bool NullValuePromptShowForEmptyValue { get; set; }
        public int MaxLength { get { return maxLength; } set { maxLength = value; Refresh(); } }
        public char PasswordChar { get { return passwordChar; } set { passwordChar = value; Refresh(); } }
        public bool UseSystemPasswordChar { get { return useSystemPasswordChar; } set { useSystemPasswordChar = value; Refresh(); } }
        public CharacterCasing CharacterCasing { get { return characterCasing; } set { characterCasing = value; Refresh(); } }
    }
}
