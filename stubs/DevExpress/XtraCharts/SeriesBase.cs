// Stand-in for DevExpress DevExpress.XtraCharts.SeriesBase, written from this project's callers.
namespace DevExpress.XtraCharts
{
    public class SeriesBase
    {
        public SeriesViewBase View { get; set; }
        public SeriesLabelBase Label { get; set; }
        public string ArgumentDataMember { get; set; }
        public string ValueDataMembersSerializable { get; set; }
        public bool SynchronizePointOptions { get; set; } = true;
        public PointOptions LegendPointOptions { get; set; } = new PointOptions();
        public DevExpress.Utils.DefaultBoolean LabelsVisibility { get; set; }
        public string CrosshairLabelPattern { get; set; }
        public ScaleType ArgumentScaleType { get; set; }
        public void ChangeView(ViewType viewType) { View = viewType == ViewType.Line ? new LineSeriesView() : new SeriesViewBase(); }
    }
}
