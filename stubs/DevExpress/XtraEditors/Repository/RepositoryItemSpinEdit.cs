// Stand-in for DevExpress DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit, written from this project's callers.
namespace DevExpress.XtraEditors.Repository
{
    /// <summary>Limits of a SpinEdit; MinValue and MaxValue both 0 mean no limit.</summary>
    public class RepositoryItemSpinEdit : RepositoryItemButtonEdit
    {
        decimal minValue, maxValue, increment = 1;
        bool isFloatValue = true;

        public decimal MinValue { get { return minValue; } set { minValue = value; Refresh(); } }
        public decimal MaxValue { get { return maxValue; } set { maxValue = value; Refresh(); } }
        public decimal Increment { get { return increment; } set { increment = value; Refresh(); } }
        public bool IsFloatValue { get { return isFloatValue; } set { isFloatValue = value; Refresh(); } }
    }
}
