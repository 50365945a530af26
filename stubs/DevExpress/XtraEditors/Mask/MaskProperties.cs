// Stand-in for DevExpress DevExpress.XtraEditors.Mask.MaskProperties, written from this project's callers.
namespace DevExpress.XtraEditors.Mask
{
    /// <summary>An editor's input mask; the stand-in keeps it and formats numeric and date values with it when
    /// UseMaskAsDisplayFormat is set, but does not restrict typing.</summary>
    public class MaskProperties
    {
        public MaskType MaskType { get; set; }
        public string EditMask { get; set; } = "";
        public bool UseMaskAsDisplayFormat { get; set; }
        public bool ShowPlaceHolders { get; set; } = true;
        public char PlaceHolder { get; set; } = '_';
        public bool BeepOnError { get; set; }
        public AutoCompleteType AutoComplete { get; set; }
    }
}
