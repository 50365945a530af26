// Stand-in for DevExpress DevExpress.XtraEditors.FormatCondition, written from this project's callers.
namespace DevExpress.XtraEditors
{
    public enum FormatCondition { None, Equal, Between, Less, Greater, Expression }
}
