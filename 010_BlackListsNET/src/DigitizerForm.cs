/*
 * Shows a list of digitized documents in a DevExpress grid and drives a background digitizer
 * object that reports its progress through callbacks. The caller sets the RFC, origin and article
 * type before the form loads, because Load passes them to a new CLS_DigitalizadorBL and then calls
 * Start. Each callback is matched on its step code: it shows or hides the loading splash, binds
 * the returned table to the grid, shows messages, or stores the book and document ids. The ribbon
 * buttons act on the grid's checked rows or open the upload dialog with the stored ids, and the
 * upload button calls Start again after that dialog closes.
 */
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Process;
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Digitalizador;
using static LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.CLS_Enums_Info;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Process;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Funciones;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;

public sealed class DigitizerForm : eBookGeneralRibbonForm
{
	public DigitizerForm()
	{
		InitializeComponent();
	}

	/// <summary>
	/// The values from these setters are read in Load and in the upload handler, so set them before
	/// the form is shown.
	/// </summary>
	public string GetRfc() {
		return rfc;
	}

	public void SetRfc(string value) {
		this.rfc = value;
	}

	public OriginType GetOrigin() {
		return origin;
	}

	public void SetOrigin(OriginType value) {
		this.origin = value;
	}

	public ArticleType GetArticleType() {
		return articleType;
	}

	public void SetArticleType(ArticleType value) {
		articleType = value;
	}

    /// <summary>
    /// The splash and row selector are created before Start because the callback and button
    /// handlers use them. The callback is subscribed before Start so that callbacks raised during
    /// Start reach the handler.
    /// </summary>
    private void DigitizerForm_Load(object sender, EventArgs e) {
        FormNameBarStaticItem.Caption = Name;
        rowSelector = new GridCheckBoxRowSelector(gridView);
        loadingSplash = new CTRL_LoadingSplash(this);
        CLS_LorvavexProcess_Info processInfo = CreateProcessInfo();
        digitizer = new CLS_DigitalizadorBL(processInfo);
        digitizer.OnCallback += Digitizer_OnCallback;
        digitizer.SetIsAuto(false);
        digitizer.SetWithForm(true);
        digitizer.SetWithServer0(false);
        digitizer.RFC = GetRfc();
        digitizer.Origen = GetOrigin();
        digitizer.Articulo = GetArticleType();
        digitizer.Start();
    }

    /// <summary>
    /// Each step code is compared in turn with a localized text, and a step that matches none of
    /// them is ignored. Any exception is shown in a message box and not thrown back to the
    /// digitizer.
    /// </summary>
    private void Digitizer_OnCallback(object sender, CLS_BackgroundResponseInfo response) {
        try {
            string step = response.StepCustom;
            if (step == LocalizedText.a(966360007)) {
                bEnableEvents = false;
                loadingSplash.Show(response.MssgGral, response.MssgDet);
            } else if (step == LocalizedText.a(966360021)) {
                // Clearing the source first makes the grid rebind even when the new table is the
                // same instance as the old one.
                gridControl.DataSource = null;
                gridControl.DataSource = response.TableValue;
                gridControl.RefreshDataSource();
                gridView.BestFitColumns();
            } else if (step == LocalizedText.a(966359972)) {
                // The splash is set to 100 and repainted so the finished state is visible during
                // the one-second pause before the message.
                loadingSplash.SetProgressValue(100);
                loadingSplash.Refresh();
                Thread.Sleep(1000);
                MessageBox.Show(LocalizedText.a(966359879), LocalizedText.a(966357290), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            } else if (step == LocalizedText.a(966359989)) {
                bEnableEvents = true;
                loadingSplash.Hide();
            } else if (step == LocalizedText.a(966359947)) {
                MessageBox.Show(response.MssgGral, LocalizedText.a(966357290), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            } else if (step == LocalizedText.a(966359956)) {
                MessageBox.Show(response.MssgGral, LocalizedText.a(966357290), MessageBoxButtons.OK, MessageBoxIcon.Hand);
            } else if (step == LocalizedText.a(966359908)) {
                MessageBox.Show(response.StrValue);
            } else if (step == LocalizedText.a(966359920)) {
                // ObjList must be a List<object> with at least two items: the book id, then the
                // document id. Until this step arrives both fields stay 0, and the upload form
                // receives those zeros.
                bookId = Convert.ToInt32(((List<object>)response.ObjList)[0]);
                docId = Convert.ToInt32(((List<object>)response.ObjList)[1]);
            }
        }
        catch (Exception ex) {
            MessageBox.Show(ex.Message);
        }
    }

    /// <summary>
    /// With no rows checked, the first message appears and no confirmation is asked. A confirmation
    /// appears only when at least one row is checked, and nothing runs when rowSelector is null.
    /// The finally block restores the cursor on every path.
    /// </summary>
    private void deleteBarButtonItem_ItemClick(object sender, ItemClickEventArgs e) {
        try {
            CLS_Digitalizador_BAL digitizerBal = new CLS_Digitalizador_BAL();
            Cursor = Cursors.WaitCursor;
            if (rowSelector != null) {
                if (rowSelector.SelectedCount == 0) {
                    MessageBox.Show(LocalizedText.a(966359901), LocalizedText.a(966359813));
                }
            }
            if (rowSelector != null && rowSelector.SelectedCount > 0 && MessageBox.Show(LocalizedText.a(966359835), LocalizedText.a(966359755), MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes) {
                digitizer.StartDelete(rowSelector);
            }
        }
        catch (Exception ex) {
            MessageBox.Show(ex.Message);
        }
        finally {
            Cursor = Cursors.Default;
        }
    }

    /// <summary>
    /// The dialog is modal, so Start runs only after it closes, repeating the sequence begun in
    /// Load.
    /// </summary>
    private void uploadBarButtonItem_ItemClick(object sender, ItemClickEventArgs e) {
        EBookUploadForm uploadForm = new EBookUploadForm();
        uploadForm.DocId = docId;
        uploadForm.BookId = bookId;
        uploadForm.ArticleType = GetArticleType();
        uploadForm.Rfc = GetRfc();
        uploadForm.ShowDialog();
        digitizer.Start();
    }

    /// <summary>
    /// Zero checked rows gives one message, and more than one gives the other. A null rowSelector
    /// also falls through to the else branch.
    /// </summary>
    private void openBarButtonItem_ItemClick(object sender, ItemClickEventArgs e) {
        try {
            Cursor = Cursors.WaitCursor;
            if (rowSelector != null && rowSelector.SelectedCount == 0) {
                MessageBox.Show(LocalizedText.a(966359901), LocalizedText.a(966359813));
            } else if (rowSelector != null && rowSelector.SelectedCount == 1) {
                // Opening needs exactly one checked row. The row must be a DataRowView. Its ID
                // column is read as text and parsed, so an empty or non-numeric value throws.
                new Funciones().OpenDocumentFile(Convert.ToInt32((rowSelector.GetSelectedRow(0) as DataRowView)[LocalizedText.a(966359764)].ToString()));
            } else {
                MessageBox.Show(LocalizedText.a(966359718), LocalizedText.a(966359813));
            }
        }
        catch (Exception ex) {
            MessageBox.Show(ex.Message);
        }
        finally {
            Cursor = Cursors.Default;
        }
    }

    /// <summary>
    /// Load passes this descriptor to the CLS_DigitalizadorBL constructor and then calls
    /// SetIsAuto(false), SetWithForm(true) and SetWithServer0(false) on the resulting object.
    /// </summary>
    private CLS_LorvavexProcess_Info CreateProcessInfo() {
        return new CLS_LorvavexProcess_Info {
            Id = 1,
            PROCESSID = LocalizedText.a(966359707),
            MODULE = LocalizedText.a(966359616),
            NAME = LocalizedText.a(966359637),
            DESCRIPTION = LocalizedText.a(966359605),
            ISAUTO = true,
            SERVER0 = false,
            FORM = false,
            SERVER0IP = LocalizedText.a(966359539),
            SERVER0PORT = 3578
        };
    }

    /// <summary>
    /// The components container is created in InitializeComponent and owns largeImageCollection.
    /// </summary>
    protected override void Dispose(bool disposing) {
        if (disposing && components != null) {
            components.Dispose();
        }
        base.Dispose(disposing);
    }

    /// <summary>
    /// Column 1 is bound to the same field that the open handler reads, and its count summary is
    /// shown because ShowFooter is true. Columns 5 and 7 share one field. Columns 7, 8, 9 and 11
    /// have no VisibleIndex and start hidden. The button Ids 9 to 11 stay below MaxItemId 12, and
    /// their LargeImageIndex values 0 to 2 select entries from largeImageCollection.
    /// </summary>
    private void InitializeComponent() {
        components = new Container();
        ComponentResourceManager resources = new ComponentResourceManager(typeof(DigitizerForm));
        gridControl = new GridControl();
        gridView = new GridView();
        gridColumn1 = new GridColumn();
        gridColumn2 = new GridColumn();
        gridColumn3 = new GridColumn();
        gridColumn4 = new GridColumn();
        gridColumn5 = new GridColumn();
        gridColumn6 = new GridColumn();
        gridColumn7 = new GridColumn();
        gridColumn8 = new GridColumn();
        gridColumn9 = new GridColumn();
        gridColumn10 = new GridColumn();
        gridColumn11 = new GridColumn();
        ribbonPage = new RibbonPage();
        ribbonPageGroup = new RibbonPageGroup();
        openBarButtonItem = new BarButtonItem();
        uploadBarButtonItem = new BarButtonItem();
        deleteBarButtonItem = new BarButtonItem();
        largeImageCollection = new ImageCollection(components);
        ((ISupportInitialize)RibbonControl).BeginInit();
        ((ISupportInitialize)ClientPanel).BeginInit();
        ClientPanel.SuspendLayout();
        ((ISupportInitialize)GeneralSmallImageCollection).BeginInit();
        ((ISupportInitialize)RepositoryItemProgressBar1).BeginInit();
        ((ISupportInitialize)gridControl).BeginInit();
        ((ISupportInitialize)gridView).BeginInit();
        ((ISupportInitialize)largeImageCollection).BeginInit();
        SuspendLayout();
        RibbonControl.ExpandCollapseItem.Id = 0;
        RibbonControl.Items.AddRange(new BarItem[]
        {
            uploadBarButtonItem,
            deleteBarButtonItem,
            openBarButtonItem
        });
        RibbonControl.LargeImages = largeImageCollection;
        RibbonControl.MaxItemId = 12;
        RibbonControl.Pages.AddRange(new RibbonPage[]
        {
            ribbonPage
        });
        RibbonControl.Size = new Size(790, 130);
        RibbonControl.Toolbar.ShowCustomizeItem = false;
        ClientPanel.Controls.Add(gridControl);
        ClientPanel.Location = new Point(0, 130);
        ClientPanel.Size = new Size(790, 438);
        GeneralSmallImageCollection.ImageStream = (ImageCollectionStreamer)resources.GetObject(LocalizedText.a(966359491));
        GeneralSmallImageCollection.Images.SetKeyName(0, LocalizedText.a(966359469));
        GeneralSmallImageCollection.Images.SetKeyName(1, LocalizedText.a(966359431));
        GeneralSmallImageCollection.Images.SetKeyName(2, LocalizedText.a(966359445));
        GeneralSmallImageCollection.Images.SetKeyName(3, LocalizedText.a(966359400));
        GeneralSmallImageCollection.Images.SetKeyName(4, LocalizedText.a(966359417));
        gridControl.Dock = DockStyle.Fill;
        gridControl.Location = new Point(0, 0);
        gridControl.MainView = gridView;
        gridControl.Name = LocalizedText.a(966359381);
        gridControl.Size = new Size(790, 438);
        gridControl.TabIndex = 1;
        gridControl.ViewCollection.AddRange(new BaseView[]
        {
            gridView
        });
        gridView.Columns.AddRange(new GridColumn[]
        {
            gridColumn1,
            gridColumn2,
            gridColumn3,
            gridColumn4,
            gridColumn5,
            gridColumn6,
            gridColumn7,
            gridColumn8,
            gridColumn9,
            gridColumn10,
            gridColumn11
        });
        gridView.GridControl = gridControl;
        gridView.Name = LocalizedText.a(966359344);
        gridView.OptionsView.ColumnAutoWidth = false;
        gridView.OptionsView.ShowFooter = true;
        gridColumn1.Caption = LocalizedText.a(966359310);
        gridColumn1.FieldName = LocalizedText.a(966359764);
        gridColumn1.Name = LocalizedText.a(966359317);
        gridColumn1.OptionsColumn.AllowEdit = false;
        gridColumn1.Summary.AddRange(new GridSummaryItem[]
        {
            new GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, LocalizedText.a(966359764), LocalizedText.a(966359276))
        });
        gridColumn1.Visible = true;
        gridColumn1.VisibleIndex = 0;
        gridColumn1.Width = 43;
        gridColumn2.Caption = LocalizedText.a(966359290);
        gridColumn2.DisplayFormat.FormatString = LocalizedText.a(966359241);
        gridColumn2.DisplayFormat.FormatType = FormatType.DateTime;
        gridColumn2.FieldName = LocalizedText.a(966359256);
        gridColumn2.Name = LocalizedText.a(966359209);
        gridColumn2.OptionsColumn.AllowEdit = false;
        gridColumn2.Visible = true;
        gridColumn2.VisibleIndex = 1;
        gridColumn2.Width = 85;
        gridColumn3.Caption = LocalizedText.a(966359175);
        gridColumn3.FieldName = LocalizedText.a(966359175);
        gridColumn3.Name = LocalizedText.a(966359189);
        gridColumn3.OptionsColumn.AllowEdit = false;
        gridColumn3.Visible = true;
        gridColumn3.VisibleIndex = 2;
        gridColumn3.Width = 146;
        gridColumn4.Caption = LocalizedText.a(966359152);
        gridColumn4.FieldName = LocalizedText.a(966359115);
        gridColumn4.Name = LocalizedText.a(966359124);
        gridColumn4.OptionsColumn.AllowEdit = false;
        gridColumn4.Visible = true;
        gridColumn4.VisibleIndex = 3;
        gridColumn4.Width = 188;
        gridColumn5.Caption = LocalizedText.a(966359090);
        gridColumn5.FieldName = LocalizedText.a(966359047);
        gridColumn5.Name = LocalizedText.a(966359056);
        gridColumn5.OptionsColumn.AllowEdit = false;
        gridColumn5.Visible = true;
        gridColumn5.VisibleIndex = 4;
        gridColumn6.Caption = LocalizedText.a(966361071);
        gridColumn6.FieldName = LocalizedText.a(966361026);
        gridColumn6.Name = LocalizedText.a(966361040);
        gridColumn6.OptionsColumn.AllowEdit = false;
        gridColumn6.Visible = true;
        gridColumn6.VisibleIndex = 5;
        gridColumn6.Width = 136;
        gridColumn7.Caption = LocalizedText.a(966359090);
        gridColumn7.FieldName = LocalizedText.a(966359047);
        gridColumn7.Name = LocalizedText.a(966361006);
        gridColumn7.OptionsColumn.AllowEdit = false;
        gridColumn7.Width = 68;
        gridColumn8.Caption = LocalizedText.a(966360964);
        gridColumn8.FieldName = LocalizedText.a(966360964);
        gridColumn8.Name = LocalizedText.a(966360976);
        gridColumn8.OptionsColumn.AllowEdit = false;
        gridColumn8.Width = 46;
        gridColumn9.Caption = LocalizedText.a(966360938);
        gridColumn9.FieldName = LocalizedText.a(966360938);
        gridColumn9.Name = LocalizedText.a(966360949);
        gridColumn9.OptionsColumn.AllowEdit = false;
        gridColumn9.Width = 80;
        gridColumn10.Caption = LocalizedText.a(966360910);
        gridColumn10.FieldName = LocalizedText.a(966360866);
        gridColumn10.Name = LocalizedText.a(966360887);
        gridColumn10.OptionsColumn.AllowEdit = false;
        gridColumn10.Visible = true;
        gridColumn10.VisibleIndex = 6;
        gridColumn11.Caption = LocalizedText.a(966360842);
        gridColumn11.FieldName = LocalizedText.a(966360842);
        gridColumn11.Name = LocalizedText.a(966360857);
        gridColumn11.OptionsColumn.AllowEdit = false;
        ribbonPage.Groups.AddRange(new RibbonPageGroup[]
        {
            ribbonPageGroup
        });
        ribbonPage.Name = LocalizedText.a(966360822);
        ribbonPage.Text = LocalizedText.a(966360785);
        ribbonPageGroup.ItemLinks.Add(openBarButtonItem);
        ribbonPageGroup.ItemLinks.Add(uploadBarButtonItem);
        ribbonPageGroup.ItemLinks.Add(deleteBarButtonItem);
        ribbonPageGroup.Name = LocalizedText.a(966360742);
        ribbonPageGroup.Text = LocalizedText.a(966360704);
        openBarButtonItem.Caption = LocalizedText.a(966360721);
        openBarButtonItem.Id = 11;
        openBarButtonItem.ImageOptions.LargeImageIndex = 2;
        openBarButtonItem.Name = LocalizedText.a(966360672);
        openBarButtonItem.RibbonStyle = RibbonItemStyles.Large;
        openBarButtonItem.ItemClick += new ItemClickEventHandler(openBarButtonItem_ItemClick);
        uploadBarButtonItem.Caption = LocalizedText.a(966360642);
        uploadBarButtonItem.Id = 9;
        uploadBarButtonItem.ImageOptions.LargeImageIndex = 0;
        uploadBarButtonItem.Name = LocalizedText.a(966360666);
        uploadBarButtonItem.RibbonStyle = RibbonItemStyles.Large;
        uploadBarButtonItem.ItemClick += new ItemClickEventHandler(uploadBarButtonItem_ItemClick);
        deleteBarButtonItem.Caption = LocalizedText.a(966360631);
        deleteBarButtonItem.Id = 10;
        deleteBarButtonItem.ImageOptions.LargeImageIndex = 1;
        deleteBarButtonItem.Name = LocalizedText.a(966360584);
        deleteBarButtonItem.RibbonStyle = RibbonItemStyles.Large;
        deleteBarButtonItem.ItemClick += new ItemClickEventHandler(deleteBarButtonItem_ItemClick);
        largeImageCollection.ImageSize = new Size(32, 32);
        largeImageCollection.ImageStream = (ImageCollectionStreamer)resources.GetObject(LocalizedText.a(966360550));
        largeImageCollection.Images.SetKeyName(0, LocalizedText.a(966360523));
        largeImageCollection.Images.SetKeyName(1, LocalizedText.a(966360484));
        largeImageCollection.Images.SetKeyName(2, LocalizedText.a(966360458));
        AutoScaleDimensions = new SizeF(6f, 13f);
        AutoScaleMode = AutoScaleMode.Font;
        ClientSize = new Size(790, 599);
        Name = LocalizedText.a(966360418);
        Text = LocalizedText.a(966360433);
        Load += new EventHandler(DigitizerForm_Load);
        ((ISupportInitialize)RibbonControl).EndInit();
        ((ISupportInitialize)ClientPanel).EndInit();
        ClientPanel.ResumeLayout(false);
        ((ISupportInitialize)GeneralSmallImageCollection).EndInit();
        ((ISupportInitialize)RepositoryItemProgressBar1).EndInit();
        ((ISupportInitialize)gridControl).EndInit();
        ((ISupportInitialize)gridView).EndInit();
        ((ISupportInitialize)largeImageCollection).EndInit();
        ResumeLayout(false);
        PerformLayout();
    }

	private CLS_DownloadBL downloadBL;

	private CTRL_LoadingSplash loadingSplash;

	private GridCheckBoxRowSelector rowSelector;

	private CLS_DigitalizadorBL digitizer;

	/// <summary>
	/// This field is filled by the callback that carries the ids and is handed to the upload form.
	/// </summary>
	private int docId;

	private int bookId;

	private DataTable dataTable;

	private string rfc;

	private OriginType origin;

	private ArticleType articleType;

	private IContainer components;

	private BarButtonItem uploadBarButtonItem;

	private BarButtonItem deleteBarButtonItem;

	private BarButtonItem openBarButtonItem;

	private RibbonPage ribbonPage;

	private RibbonPageGroup ribbonPageGroup;

	private GridControl gridControl;

	private GridView gridView;

	private GridColumn gridColumn1;

	private GridColumn gridColumn2;

	private GridColumn gridColumn3;

	private GridColumn gridColumn4;

	private GridColumn gridColumn5;

	private GridColumn gridColumn6;

	private GridColumn gridColumn7;

	private GridColumn gridColumn8;

	private GridColumn gridColumn9;

	private GridColumn gridColumn10;

	private GridColumn gridColumn11;

	private ImageCollection largeImageCollection;
}
