// Stand-in for DevExpress DevExpress.Utils.ToolTipIconType, written from this project's callers.
namespace DevExpress.Utils
{
    public enum ToolTipIconType { None, Application, Asterisk, Error, Exclamation, Hand, Information, Question, Warning }
}
