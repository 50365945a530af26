// Stand-in for DevExpress DevExpress.XtraEditors.SimpleButton, written from this project's callers.
using System;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;

namespace DevExpress.XtraEditors
{
    /// <summary>A WinForms Button. Its image comes from an ImageCollection by ImageIndex, or from Image.</summary>
    public class SimpleButton : Button
    {
        readonly AppearanceObject appearance = new AppearanceObject();
        object imageList;
        int imageIndex = -1;
        public bool AutoWidthInLayoutControl { get; set; }

        public SimpleButton()
        {
            appearance.Changed += (s, e) => appearance.ApplyTo(this);
            TextImageRelation = TextImageRelation.ImageBeforeText;
        }

        public AppearanceObject Appearance { get { return appearance; } }

        public new object ImageList
        {
            get { return imageList; }
            set { imageList = value; ShowImage(); }
        }

        public new int ImageIndex
        {
            get { return imageIndex; }
            set { imageIndex = value; ShowImage(); }
        }

        void ShowImage()
        {
            Image img = ImageCollection.GetImage(imageList, imageIndex);
            if (img != null) base.Image = img;
        }

        public IStyleController StyleController { get; set; }

        SimpleButtonImageOptions imageOptions;

        public SimpleButtonImageOptions ImageOptions
        {
            get
            {
                if (imageOptions == null)
                {
                    imageOptions = new SimpleButtonImageOptions();
                    imageOptions.Changed = () =>
                    {
                        Image img = imageOptions.Image ?? ImageCollection.GetImage(imageOptions.ImageList ?? imageList, imageOptions.ImageIndex);
                        if (img != null) base.Image = img;
                    };
                }
                return imageOptions;
            }
        }

        public SuperToolTip SuperTip { get; set; }


        public DevExpress.LookAndFeel.UserLookAndFeel LookAndFeel { get; } = new DevExpress.LookAndFeel.UserLookAndFeel();
        public ImageLocation ImageLocation { get; set; }

        static readonly ToolTip toolTips = new ToolTip();
        string toolTip;

        public string ToolTip { get { return toolTip; } set { toolTip = value; toolTips.SetToolTip(this, value); } }

    }
}
