// Stand-in for Microsoft.Office.Interop.Excel.Worksheet (Excel, COM), written from this project's callers.
namespace Microsoft.Office.Interop.Excel
{
    public class Worksheet
    {
        private readonly Application application;

        internal Worksheet(Application application)
        {
            this.application = application;
        }

        public Range Cells { get; } = new Range();

        public void Activate()
        {
            application.ActiveSheet = this;
        }
    }
}
