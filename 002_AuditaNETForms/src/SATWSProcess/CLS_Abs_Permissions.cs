// Written from its caller (SATWSProcess/xANC800010): the numbers of the program's rights by name.
// StartUpANT is the right that lets the user start the monitor process, the number 6 that the
// other request windows read for the same start.
namespace AuditaNET.Forms.SATWSProcess
{
    public abstract class CLS_Abs_Permissions
    {
        public enum Actions
        {
            StartUpANT = 6
        }
    }
}
