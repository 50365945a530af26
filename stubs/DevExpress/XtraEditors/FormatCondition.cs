// Stand-in for DevExpress DevExpress.XtraEditors.FormatCondition, written from this project's callers.
namespace DevExpress.XtraEditors
{
    public enum FormatCondition { None, Equal, NotEqual, Between, NotBetween, Less, Greater, GreaterOrEqual, LessOrEqual, Expression }
}
