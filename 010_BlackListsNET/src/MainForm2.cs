/*
 * Shows a ribbon form that runs a download task and displays what it reports back. On load it
 * makes sure the general settings hold download directories, then builds a CLS_DownloadBL worker
 * from a fixed process descriptor and subscribes to its callback. The download button switches the
 * worker to manual, form-bound, no-server mode and starts it. Results come back through
 * downloadBL_OnCallback, which matches each response's StepCustom against localized step keys to
 * drive the loading splash, show message boxes, bind both grids and fill the labels and count
 * boxes. Both downloadBL and loadingSplash exist only after the Load handler succeeds.
 */
using System;
using System.Threading;
using System.Windows.Forms;
using DevExpress.XtraBars;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Download;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.GeneralConfig;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Process;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.GeneralConfig;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Process;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;

/// <summary>
/// Relies on the base form for RibbonControl, ClientPanel, GeneralSmallImageCollection,
/// FormNameBarStaticItem and the bEnableEvents flag.
/// </summary>
public sealed class MainForm2 : eBookGeneralRibbonForm
{
	/// <summary>
	/// Created once in the Load handler and reused for every download click; the callback handler
	/// reaches the form through its OnCallback event.
	/// </summary>
	private CLS_DownloadBL downloadBL = null;

	/// <summary>
	/// Progress overlay that only callback steps show, hide or update.
	/// </summary>
	private CTRL_LoadingSplash loadingSplash = null;

	/// <summary>
	/// Required designer variable.
	/// </summary>
	private System.ComponentModel.IContainer components = null;

	private DevExpress.XtraBars.BarButtonItem downloadBarButtonItem;
	private DevExpress.XtraBars.Ribbon.RibbonPage mainRibbonPage;
	private DevExpress.XtraBars.Ribbon.RibbonPageGroup mainRibbonPageGroup;
	/// <summary>
	/// Results grid whose view groups rows by its first column, sorted ascending, and sums the two
	/// total columns in the footer.
	/// </summary>
	private DevExpress.XtraGrid.GridControl resultsGridControl;
	private DevExpress.XtraGrid.Views.Grid.GridView resultsGridView;
	private DevExpress.XtraGrid.Columns.GridColumn resultsGroupColumn;
	private DevExpress.XtraGrid.Columns.GridColumn resultsColumn1;
	private DevExpress.XtraGrid.Columns.GridColumn resultsColumn2;
	private DevExpress.XtraGrid.Columns.GridColumn resultsColumn4;
	private DevExpress.XtraGrid.Columns.GridColumn resultsTotalColumn1;
	private DevExpress.XtraGrid.Columns.GridColumn resultsColumn3;
	private DevExpress.XtraGrid.Columns.GridColumn resultsColumn5;
	private DevExpress.XtraGrid.Columns.GridColumn resultsTotalColumn2;
	/// <summary>
	/// Detail grid, filled by its own callback step. It starts invisible and its layout item is
	/// hidden and shown only in customization, so at run time it is off screen.
	/// </summary>
	private DevExpress.XtraGrid.GridControl detailGridControl;
	private DevExpress.XtraGrid.Views.Grid.GridView detailGridView;
	private DevExpress.XtraEditors.TextEdit recordCountTextEdit;
	private DevExpress.XtraGrid.Columns.GridColumn detailGroupColumn;
	private DevExpress.XtraGrid.Columns.GridColumn detailColumn1;
	private DevExpress.XtraGrid.Columns.GridColumn detailColumn2;
	private DevExpress.XtraGrid.Columns.GridColumn detailColumn4;
	private DevExpress.XtraGrid.Columns.GridColumn detailTotalColumn1;
	private DevExpress.XtraGrid.Columns.GridColumn detailColumn3;
	private DevExpress.XtraGrid.Columns.GridColumn detailColumn5;
	/// <summary>
	/// Second count box; its layout item has visibility Never, so the value the callback sets is
	/// not displayed.
	/// </summary>
	private DevExpress.XtraEditors.TextEdit secondaryCountTextEdit;
	private DevExpress.XtraGrid.Columns.GridColumn detailTotalColumn2;
	private DevExpress.XtraEditors.LabelControl row2Col5Label;
	private DevExpress.XtraEditors.LabelControl row2Col4Label;
	private DevExpress.XtraEditors.LabelControl row2Col3Label;
	private DevExpress.XtraEditors.LabelControl row2Col2Label;
	private DevExpress.XtraEditors.LabelControl row1Col4Label;
	private DevExpress.XtraEditors.LabelControl row2Col1Label;
	private DevExpress.XtraEditors.LabelControl row1Col1Label;
	private DevExpress.XtraBars.BarSubItem optionsBarSubItem;
	private DevExpress.XtraBars.BarSubItem exportBarSubItem;
	private DevExpress.XtraBars.BarButtonItem exportResultsBarButtonItem;
	private DevExpress.XtraBars.BarButtonItem exportDetailBarButtonItem;
	private DevExpress.XtraEditors.Repository.RepositoryItemComboBox comboBoxRepositoryItem;
	private DevExpress.XtraEditors.LabelControl row1Col2Label;
	private DevExpress.XtraEditors.LabelControl row1Col3Label;
	private DevExpress.XtraLayout.LayoutControl mainLayoutControl;
	private DevExpress.XtraLayout.LayoutControlGroup layoutRootGroup;
	private DevExpress.XtraLayout.LayoutControlItem row1Col1LayoutItem;
	private DevExpress.XtraLayout.LayoutControlItem row2Col1LayoutItem;
	private DevExpress.XtraLayout.LayoutControlItem row2Col4LayoutItem;
	private DevExpress.XtraLayout.LayoutControlItem row2Col5LayoutItem;
	private DevExpress.XtraLayout.LayoutControlItem row1Col4LayoutItem;
	private DevExpress.XtraLayout.LayoutControlItem row2Col2LayoutItem;
	private DevExpress.XtraLayout.LayoutControlItem row2Col3LayoutItem;
	private DevExpress.XtraLayout.LayoutControlItem row1Col2LayoutItem;
	private DevExpress.XtraLayout.LayoutControlItem row1Col3LayoutItem;
	private DevExpress.XtraLayout.LayoutControlItem resultsGridLayoutItem;
	private DevExpress.XtraLayout.LayoutControlItem recordCountLayoutItem;
	private DevExpress.XtraLayout.LayoutControlItem detailGridLayoutItem;
	private DevExpress.XtraLayout.LayoutControlItem secondaryCountLayoutItem;
	private DevExpress.XtraEditors.LabelControl row1Col5Label;
	private DevExpress.XtraLayout.LayoutControlItem row1Col5LayoutItem;
	private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem1;
	private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem2;

	public MainForm2()
	{
		this.InitializeComponent();
	}

	/// <summary>
	/// Builds the descriptor handed to the worker: not automatic, bound to a form, with server mode
	/// off, although an address and port 3578 are still filled in.
	/// </summary>
	private CLS_LorvavexProcess_Info CreateProcessInfo()
	{
		return new CLS_LorvavexProcess_Info
		{
			Id = 1,
			PROCESSID = LocalizedText.a(966359707),
			MODULE = LocalizedText.a(966359616),
			NAME = LocalizedText.a(966345208),
			DESCRIPTION = LocalizedText.a(966345171),
			ISAUTO = false,
			SERVER0 = false,
			FORM = true,
			SERVER0IP = LocalizedText.a(966359539),
			SERVER0PORT = 3578
		};
	}

	private void MainForm2_Load(object sender, EventArgs e)
	{
		try
		{
			base.FormNameBarStaticItem.Caption = base.Name;
			CLS_ConfiguracionLNInfo configInfo = new CLS_ConfiguracionLNInfo();
			// The configuration dialog opens modally when there are no settings at all, or when
			// either the CSV or the XML download directory is empty.
			configInfo = new CLS_ConfiguracionLNBAL().GetGeneralConfigInfo();
			ConfigurationForm configurationForm = new ConfigurationForm();

			if(configInfo == null)
			{
				configurationForm.ShowDialog();
			}
			else if(string.IsNullOrEmpty(configInfo.DirDescargaCSV) || string.IsNullOrEmpty(configInfo.DirDescargaXML))
			{
				configurationForm.ShowDialog();
			}

			// Runs whether or not the dialog was shown.
			configurationForm.Dispose();

			this.loadingSplash = new CTRL_LoadingSplash(this);
			CLS_LorvavexProcess_Info processInfo = this.CreateProcessInfo();
			this.downloadBL = new CLS_DownloadBL(processInfo, string.Empty);
			// Subscribing before StartForm means any callback raised while the worker starts
			// already reaches this form.
			this.downloadBL.OnCallback += this.downloadBL_OnCallback;
			new CLS_DowloadBAL();
			this.downloadBL.StartForm();
		}
		catch(Exception ex)
		{
			// A failure anywhere in setup is reported and then closes the form, so the form does
			// not stay open without a worker.
			MessageBox.Show(LocalizedText.a(966345111) + ex.Message, LocalizedText.a(966357290), MessageBoxButtons.OK, MessageBoxIcon.Hand);

			base.Close();
		}
	}

	/// <summary>
	/// Each click reapplies the same three mode flags before Start, overriding whatever the worker
	/// held. Errors are shown, but the form stays open.
	/// </summary>
	private void downloadBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
	{
		try
		{
			this.downloadBL.SetIsAuto(false);
			this.downloadBL.SetWithForm(true);
			this.downloadBL.SetWithServer0(false);
			this.downloadBL.Start();
		}
		catch(Exception ex)
		{
			MessageBox.Show(LocalizedText.a(966345111) + ex.Message, LocalizedText.a(966357290), MessageBoxButtons.OK, MessageBoxIcon.Hand);
		}
	}

	private void exportResultsBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
	{
		// An empty or unbound grid has RowCount 0, so an information message appears instead of an
		// export.
		if(this.resultsGridView.RowCount > 0)
		{
			CLS_Excel.ExportAndOpenExcelFile(this.resultsGridControl);
		}
		else
		{
			MessageBox.Show(LocalizedText.a(966353260), LocalizedText.a(966354883), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
		}
	}

	private void exportDetailBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
	{
		// Uses the same guard for the detail grid; its menu button is visible only while
		// customizing the ribbon.
		if(this.detailGridView.RowCount > 0)
		{
			CLS_Excel.ExportAndOpenExcelFile(this.detailGridControl);
		}
		else
		{
			MessageBox.Show(LocalizedText.a(966353260), LocalizedText.a(966354883), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
		}
	}

	private void row2Col3Label_Click(object sender, EventArgs e)
	{
	}

	private void row1Col4Label_Click(object sender, EventArgs e)
	{
	}

	private void resultsGridControl_Click(object sender, EventArgs e)
	{
	}

	private void downloadBL_OnCallback(object sender, CLS_BackgroundResponseInfo response)
	{
		try
		{
			// The string == comparison is ordinal, and the first matching branch wins; a step that
			// matches no key does nothing.
			string step = response.StepCustom;

			if(step == LocalizedText.a(966360007))
			{
				// Turns off the base form's event flag while the splash is up; the hide step below
				// turns it back on.
				bEnableEvents = false;
				this.loadingSplash.Show(response.MssgGral, response.MssgDet);
			}
			else if(step == LocalizedText.a(966359989))
			{
				bEnableEvents = true;
				this.loadingSplash.Hide();
			}
			else if(step == LocalizedText.a(966359947))
			{
				MessageBox.Show(response.MssgGral, LocalizedText.a(966357290), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			}
			else if(step == LocalizedText.a(966359956))
			{
				MessageBox.Show(response.MssgGral, LocalizedText.a(966357290), MessageBoxButtons.OK, MessageBoxIcon.Hand);
			}
			else if(step == LocalizedText.a(966345058))
			{
				this.loadingSplash.SetDescription(response.StrValue);

				// A negative IntValue updates only the text and leaves the bar where it was; for
				// example, -1 keeps the last percentage.
				if(response.IntValue >= 0)
				{
					this.loadingSplash.SetProgressValue(response.IntValue);
				}
			}
			else if(step == LocalizedText.a(966359972))
			{
				// Forces the bar to 100 and repaints it, then pauses one second so the full bar is
				// visible before the modal message blocks.
				this.loadingSplash.SetProgressValue(100);
				this.loadingSplash.Refresh();
				Thread.Sleep(1000);
				MessageBox.Show(LocalizedText.a(966359879), LocalizedText.a(966357290), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			}
			else if(step == LocalizedText.a(966345075))
			{
				MessageBox.Show(LocalizedText.a(966344870), LocalizedText.a(966357290), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			}
			else if(step == LocalizedText.a(966360021))
			{
				// TableValue replaces the grid's source as a whole, and RefreshDataSource makes
				// the view reload and regroup it.
				this.resultsGridControl.DataSource = response.TableValue;
				this.resultsGridControl.RefreshDataSource();
			}
			else if(step == LocalizedText.a(966345086))
			{
				// A null StrValue clears the label rather than leaving text from an earlier run.
				this.row2Col1Label.Text = response.StrValue ?? string.Empty;
			}
			else if(step == LocalizedText.a(966345046))
			{
				this.row1Col3Label.Text = response.StrValue ?? string.Empty;
			}
			else if(step == LocalizedText.a(966345001))
			{
				this.row2Col5Label.Text = response.StrValue ?? string.Empty;
			}
			else if(step == LocalizedText.a(966344963))
			{
				this.row2Col3Label.Text = response.StrValue ?? string.Empty;
			}
			else if(step == LocalizedText.a(966344981))
			{
				// The detail grid is rebound here even though its layout keeps it hidden.
				this.detailGridControl.DataSource = response.TableValue;
				this.detailGridControl.RefreshDataSource();
			}
			else if(step == LocalizedText.a(966344939))
			{
				// Stores the raw integer over the initial text; the box is read-only, so only
				// these steps change it.
				this.recordCountTextEdit.EditValue = response.IntValue;
			}
			else if(step == LocalizedText.a(966344903))
			{
				this.secondaryCountTextEdit.EditValue = response.IntValue;
			}
		}
		catch(Exception ex)
		{
			// Failures while handling a step are shown and not rethrown, so they do not reach the
			// code that raised OnCallback.
			MessageBox.Show(ex.Message, LocalizedText.a(966357290), MessageBoxButtons.OK, MessageBoxIcon.Hand);
		}
	}

	/// <summary>
	/// Disposes the designer container only when called with disposing true, then always chains to
	/// the base form.
	/// </summary>
	protected override void Dispose(bool disposing)
	{
		if(disposing)
		{
			if(this.components != null)
			{
				this.components.Dispose();
			}
		}

		base.Dispose(disposing);
	}

	/// <summary>
	/// Calls BeginInit and SuspendLayout on the ribbon, panels, grids and layout items, sets their
	/// properties, then ends initialization and resumes layout. This lets each control apply its
	/// settings once. The ribbon gets the download button and the export submenu, and a fixed grid
	/// of labels sits above the results grid and its count box.
	/// </summary>
	private void InitializeComponent()
	{
		System.ComponentModel.ComponentResourceManager componentResourceManager = new System.ComponentModel.ComponentResourceManager(typeof(MainForm2));
		this.mainRibbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
		this.mainRibbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
		this.downloadBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
		this.exportBarSubItem = new DevExpress.XtraBars.BarSubItem();
		this.exportResultsBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
		this.exportDetailBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
		this.row1Col3Label = new DevExpress.XtraEditors.LabelControl();
		this.mainLayoutControl = new DevExpress.XtraLayout.LayoutControl();
		this.row1Col5Label = new DevExpress.XtraEditors.LabelControl();
		this.secondaryCountTextEdit = new DevExpress.XtraEditors.TextEdit();
		this.row1Col1Label = new DevExpress.XtraEditors.LabelControl();
		this.detailGridControl = new DevExpress.XtraGrid.GridControl();
		this.detailGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
		this.detailGroupColumn = new DevExpress.XtraGrid.Columns.GridColumn();
		this.detailColumn1 = new DevExpress.XtraGrid.Columns.GridColumn();
		this.detailColumn2 = new DevExpress.XtraGrid.Columns.GridColumn();
		this.detailColumn3 = new DevExpress.XtraGrid.Columns.GridColumn();
		this.detailColumn4 = new DevExpress.XtraGrid.Columns.GridColumn();
		this.detailColumn5 = new DevExpress.XtraGrid.Columns.GridColumn();
		this.detailTotalColumn1 = new DevExpress.XtraGrid.Columns.GridColumn();
		this.detailTotalColumn2 = new DevExpress.XtraGrid.Columns.GridColumn();
		this.recordCountTextEdit = new DevExpress.XtraEditors.TextEdit();
		this.row1Col2Label = new DevExpress.XtraEditors.LabelControl();
		this.row2Col1Label = new DevExpress.XtraEditors.LabelControl();
		this.resultsGridControl = new DevExpress.XtraGrid.GridControl();
		this.resultsGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
		this.resultsGroupColumn = new DevExpress.XtraGrid.Columns.GridColumn();
		this.resultsColumn1 = new DevExpress.XtraGrid.Columns.GridColumn();
		this.resultsColumn2 = new DevExpress.XtraGrid.Columns.GridColumn();
		this.resultsColumn3 = new DevExpress.XtraGrid.Columns.GridColumn();
		this.resultsColumn4 = new DevExpress.XtraGrid.Columns.GridColumn();
		this.resultsColumn5 = new DevExpress.XtraGrid.Columns.GridColumn();
		this.resultsTotalColumn1 = new DevExpress.XtraGrid.Columns.GridColumn();
		this.resultsTotalColumn2 = new DevExpress.XtraGrid.Columns.GridColumn();
		this.row2Col3Label = new DevExpress.XtraEditors.LabelControl();
		this.row2Col5Label = new DevExpress.XtraEditors.LabelControl();
		this.row2Col2Label = new DevExpress.XtraEditors.LabelControl();
		this.row2Col4Label = new DevExpress.XtraEditors.LabelControl();
		this.row1Col4Label = new DevExpress.XtraEditors.LabelControl();
		this.detailGridLayoutItem = new DevExpress.XtraLayout.LayoutControlItem();
		this.secondaryCountLayoutItem = new DevExpress.XtraLayout.LayoutControlItem();
		this.layoutRootGroup = new DevExpress.XtraLayout.LayoutControlGroup();
		this.row1Col1LayoutItem = new DevExpress.XtraLayout.LayoutControlItem();
		this.row2Col1LayoutItem = new DevExpress.XtraLayout.LayoutControlItem();
		this.row1Col4LayoutItem = new DevExpress.XtraLayout.LayoutControlItem();
		this.row2Col2LayoutItem = new DevExpress.XtraLayout.LayoutControlItem();
		this.resultsGridLayoutItem = new DevExpress.XtraLayout.LayoutControlItem();
		this.recordCountLayoutItem = new DevExpress.XtraLayout.LayoutControlItem();
		this.row1Col2LayoutItem = new DevExpress.XtraLayout.LayoutControlItem();
		this.row2Col3LayoutItem = new DevExpress.XtraLayout.LayoutControlItem();
		this.row1Col3LayoutItem = new DevExpress.XtraLayout.LayoutControlItem();
		this.row2Col4LayoutItem = new DevExpress.XtraLayout.LayoutControlItem();
		this.row2Col5LayoutItem = new DevExpress.XtraLayout.LayoutControlItem();
		this.row1Col5LayoutItem = new DevExpress.XtraLayout.LayoutControlItem();
		this.emptySpaceItem1 = new DevExpress.XtraLayout.EmptySpaceItem();
		this.emptySpaceItem2 = new DevExpress.XtraLayout.EmptySpaceItem();
		this.optionsBarSubItem = new DevExpress.XtraBars.BarSubItem();
		this.comboBoxRepositoryItem = new DevExpress.XtraEditors.Repository.RepositoryItemComboBox();
		((System.ComponentModel.ISupportInitialize)this.RibbonControl).BeginInit();
		((System.ComponentModel.ISupportInitialize)this.ClientPanel).BeginInit();
		this.ClientPanel.SuspendLayout();
		((System.ComponentModel.ISupportInitialize)this.GeneralSmallImageCollection).BeginInit();
		((System.ComponentModel.ISupportInitialize)this.RepositoryItemProgressBar1).BeginInit();
		((System.ComponentModel.ISupportInitialize)this.mainLayoutControl).BeginInit();
		this.mainLayoutControl.SuspendLayout();
		((System.ComponentModel.ISupportInitialize)this.secondaryCountTextEdit.Properties).BeginInit();
		((System.ComponentModel.ISupportInitialize)this.detailGridControl).BeginInit();
		((System.ComponentModel.ISupportInitialize)this.detailGridView).BeginInit();
		((System.ComponentModel.ISupportInitialize)this.recordCountTextEdit.Properties).BeginInit();
		((System.ComponentModel.ISupportInitialize)this.resultsGridControl).BeginInit();
		((System.ComponentModel.ISupportInitialize)this.resultsGridView).BeginInit();
		((System.ComponentModel.ISupportInitialize)this.detailGridLayoutItem).BeginInit();
		((System.ComponentModel.ISupportInitialize)this.secondaryCountLayoutItem).BeginInit();
		((System.ComponentModel.ISupportInitialize)this.layoutRootGroup).BeginInit();
		((System.ComponentModel.ISupportInitialize)this.row1Col1LayoutItem).BeginInit();
		((System.ComponentModel.ISupportInitialize)this.row2Col1LayoutItem).BeginInit();
		((System.ComponentModel.ISupportInitialize)this.row1Col4LayoutItem).BeginInit();
		((System.ComponentModel.ISupportInitialize)this.row2Col2LayoutItem).BeginInit();
		((System.ComponentModel.ISupportInitialize)this.resultsGridLayoutItem).BeginInit();
		((System.ComponentModel.ISupportInitialize)this.recordCountLayoutItem).BeginInit();
		((System.ComponentModel.ISupportInitialize)this.row1Col2LayoutItem).BeginInit();
		((System.ComponentModel.ISupportInitialize)this.row2Col3LayoutItem).BeginInit();
		((System.ComponentModel.ISupportInitialize)this.row1Col3LayoutItem).BeginInit();
		((System.ComponentModel.ISupportInitialize)this.row2Col4LayoutItem).BeginInit();
		((System.ComponentModel.ISupportInitialize)this.row2Col5LayoutItem).BeginInit();
		((System.ComponentModel.ISupportInitialize)this.row1Col5LayoutItem).BeginInit();
		((System.ComponentModel.ISupportInitialize)this.emptySpaceItem1).BeginInit();
		((System.ComponentModel.ISupportInitialize)this.emptySpaceItem2).BeginInit();
		((System.ComponentModel.ISupportInitialize)this.comboBoxRepositoryItem).BeginInit();
		base.SuspendLayout();
		this.RibbonControl.ExpandCollapseItem.Id = 0;
		this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[]
		{
			this.downloadBarButtonItem,
			this.optionsBarSubItem,
			this.exportBarSubItem,
			this.exportResultsBarButtonItem,
			this.exportDetailBarButtonItem
		});
		this.RibbonControl.MaxItemId = 16;
		this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[]
		{
			this.mainRibbonPage
		});
		this.RibbonControl.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[]
		{
			this.comboBoxRepositoryItem
		});
		this.RibbonControl.Size = new System.Drawing.Size(790, 130);
		this.RibbonControl.Toolbar.ShowCustomizeItem = false;
		this.ClientPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
		this.ClientPanel.Controls.Add(this.mainLayoutControl);
		this.ClientPanel.Location = new System.Drawing.Point(0, 130);
		this.ClientPanel.Size = new System.Drawing.Size(790, 438);
		this.GeneralSmallImageCollection.ImageStream = (DevExpress.Utils.ImageCollectionStreamer)componentResourceManager.GetObject(LocalizedText.a(966359491));
		this.GeneralSmallImageCollection.Images.SetKeyName(0, LocalizedText.a(966359469));
		this.GeneralSmallImageCollection.Images.SetKeyName(1, LocalizedText.a(966359431));
		this.GeneralSmallImageCollection.Images.SetKeyName(2, LocalizedText.a(966359445));
		this.GeneralSmallImageCollection.Images.SetKeyName(3, LocalizedText.a(966359400));
		this.GeneralSmallImageCollection.Images.SetKeyName(4, LocalizedText.a(966359417));
		this.mainRibbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[]
		{
			this.mainRibbonPageGroup
		});
		this.mainRibbonPage.Name = LocalizedText.a(966344846);
		this.mainRibbonPage.Text = LocalizedText.a(966360704);
		this.mainRibbonPageGroup.ItemLinks.Add(this.downloadBarButtonItem);
		this.mainRibbonPageGroup.ItemLinks.Add(this.exportBarSubItem);
		this.mainRibbonPageGroup.Name = LocalizedText.a(966344806);
		this.mainRibbonPageGroup.Text = LocalizedText.a(966344828);
		this.downloadBarButtonItem.Caption = LocalizedText.a(966344782);
		this.downloadBarButtonItem.Id = 9;
		this.downloadBarButtonItem.ImageOptions.Image = (System.Drawing.Image)componentResourceManager.GetObject(LocalizedText.a(966344798));
		this.downloadBarButtonItem.ImageOptions.LargeImage = (System.Drawing.Image)componentResourceManager.GetObject(LocalizedText.a(966344719));
		this.downloadBarButtonItem.Name = LocalizedText.a(966346691);
		this.downloadBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
		this.downloadBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.downloadBarButtonItem_ItemClick);
		this.exportBarSubItem.Caption = LocalizedText.a(966354883);
		this.exportBarSubItem.Id = 13;
		this.exportBarSubItem.ImageOptions.Image = ImageResources.GetBitmapFive();
		this.exportBarSubItem.ImageOptions.LargeImage = ImageResources.GetBitmapFive();
		this.exportBarSubItem.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[]
		{
			new DevExpress.XtraBars.LinkPersistInfo(this.exportResultsBarButtonItem),
			new DevExpress.XtraBars.LinkPersistInfo(this.exportDetailBarButtonItem)
		});
		this.exportBarSubItem.Name = LocalizedText.a(966346719);
		this.exportBarSubItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
		this.exportResultsBarButtonItem.Caption = LocalizedText.a(966346686);
		this.exportResultsBarButtonItem.Id = 14;
		this.exportResultsBarButtonItem.Name = LocalizedText.a(966346650);
		this.exportResultsBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.exportResultsBarButtonItem_ItemClick);
		this.exportDetailBarButtonItem.Caption = LocalizedText.a(966346563);
		this.exportDetailBarButtonItem.Id = 15;
		this.exportDetailBarButtonItem.Name = LocalizedText.a(966346530);
		this.exportDetailBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInCustomizing;
		this.exportDetailBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.exportDetailBarButtonItem_ItemClick);
		this.row1Col3Label.Location = new System.Drawing.Point(277, 12);
		this.row1Col3Label.Name = LocalizedText.a(966346502);
		this.row1Col3Label.Size = new System.Drawing.Size(140, 13);
		this.row1Col3Label.StyleController = this.mainLayoutControl;
		this.row1Col3Label.TabIndex = 6;
		this.row1Col3Label.Text = LocalizedText.a(966346465);
		this.mainLayoutControl.Controls.Add(this.row1Col5Label);
		this.mainLayoutControl.Controls.Add(this.row1Col3Label);
		this.mainLayoutControl.Controls.Add(this.secondaryCountTextEdit);
		this.mainLayoutControl.Controls.Add(this.row1Col1Label);
		this.mainLayoutControl.Controls.Add(this.detailGridControl);
		this.mainLayoutControl.Controls.Add(this.recordCountTextEdit);
		this.mainLayoutControl.Controls.Add(this.row1Col2Label);
		this.mainLayoutControl.Controls.Add(this.row2Col1Label);
		this.mainLayoutControl.Controls.Add(this.resultsGridControl);
		this.mainLayoutControl.Controls.Add(this.row2Col3Label);
		this.mainLayoutControl.Controls.Add(this.row2Col5Label);
		this.mainLayoutControl.Controls.Add(this.row2Col2Label);
		this.mainLayoutControl.Controls.Add(this.row2Col4Label);
		this.mainLayoutControl.Controls.Add(this.row1Col4Label);
		this.mainLayoutControl.Dock = System.Windows.Forms.DockStyle.Fill;
		this.mainLayoutControl.HiddenItems.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[]
		{
			this.detailGridLayoutItem,
			this.secondaryCountLayoutItem
		});
		this.mainLayoutControl.Location = new System.Drawing.Point(0, 0);
		this.mainLayoutControl.Name = LocalizedText.a(966346438);
		this.mainLayoutControl.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new System.Drawing.Rectangle(567,
			506, 650, 400);
		this.mainLayoutControl.Root = this.layoutRootGroup;
		this.mainLayoutControl.Size = new System.Drawing.Size(790, 438);
		this.mainLayoutControl.TabIndex = 5;
		this.mainLayoutControl.Text = LocalizedText.a(966346438);
		this.row1Col5Label.Location = new System.Drawing.Point(595, 12);
		this.row1Col5Label.Name = LocalizedText.a(966346457);
		this.row1Col5Label.Size = new System.Drawing.Size(183, 13);
		this.row1Col5Label.StyleController = this.mainLayoutControl;
		this.row1Col5Label.TabIndex = 7;
		this.row1Col5Label.Text = LocalizedText.a(966346413);
		this.secondaryCountTextEdit.EditValue = LocalizedText.a(966357304);
		this.secondaryCountTextEdit.Location = new System.Drawing.Point(245, 406);
		this.secondaryCountTextEdit.MenuManager = this.RibbonControl;
		this.secondaryCountTextEdit.Name = LocalizedText.a(966346427);
		this.secondaryCountTextEdit.Properties.Appearance.BackColor = System.Drawing.Color.White;
		this.secondaryCountTextEdit.Properties.Appearance.Font = new System.Drawing.Font(LocalizedText.a(966353673), 8.25f, System.Drawing.FontStyle.Bold,
			System.Drawing.GraphicsUnit.Point, 0);
		this.secondaryCountTextEdit.Properties.Appearance.Options.UseBackColor = true;
		this.secondaryCountTextEdit.Properties.Appearance.Options.UseFont = true;
		this.secondaryCountTextEdit.Properties.ReadOnly = true;
		this.secondaryCountTextEdit.Size = new System.Drawing.Size(136, 20);
		this.secondaryCountTextEdit.StyleController = this.mainLayoutControl;
		this.secondaryCountTextEdit.TabIndex = 4;
		this.row1Col1Label.Appearance.Font = new System.Drawing.Font(LocalizedText.a(966353673), 8.25f, System.Drawing.FontStyle.Bold,
			System.Drawing.GraphicsUnit.Point, 0);
		this.row1Col1Label.Appearance.Options.UseFont = true;
		this.row1Col1Label.Location = new System.Drawing.Point(12, 12);
		this.row1Col1Label.Name = LocalizedText.a(966346388);
		this.row1Col1Label.Size = new System.Drawing.Size(140, 13);
		this.row1Col1Label.StyleController = this.mainLayoutControl;
		this.row1Col1Label.TabIndex = 1;
		this.row1Col1Label.Text = LocalizedText.a(966346344);
		this.detailGridControl.Location = new System.Drawing.Point(12, 254);
		this.detailGridControl.MainView = this.detailGridView;
		this.detailGridControl.MenuManager = this.RibbonControl;
		this.detailGridControl.Name = LocalizedText.a(966346315);
		this.detailGridControl.Size = new System.Drawing.Size(766, 148);
		this.detailGridControl.TabIndex = 3;
		this.detailGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[]
		{
			this.detailGridView
		});
		this.detailGridControl.Visible = false;
		this.detailGridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[]
		{
			this.detailGroupColumn,
			this.detailColumn1,
			this.detailColumn2,
			this.detailColumn3,
			this.detailColumn4,
			this.detailColumn5,
			this.detailTotalColumn1,
			this.detailTotalColumn2
		});
		this.detailGridView.GridControl = this.detailGridControl;
		this.detailGridView.GroupCount = 1;
		this.detailGridView.Name = LocalizedText.a(966346281);
		this.detailGridView.OptionsView.ShowFooter = true;
		this.detailGridView.OptionsView.ShowViewCaption = true;
		this.detailGridView.SortInfo.AddRange(new DevExpress.XtraGrid.Columns.GridColumnSortInfo[]
		{
			new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.detailGroupColumn, DevExpress.Data.ColumnSortOrder.Ascending)
		});
		this.detailGridView.ViewCaption = LocalizedText.a(966346250);
		this.detailGroupColumn.Caption = LocalizedText.a(966355730);
		this.detailGroupColumn.FieldName = LocalizedText.a(966355730);
		this.detailGroupColumn.Name = LocalizedText.a(966346205);
		this.detailGroupColumn.OptionsColumn.AllowEdit = false;
		this.detailGroupColumn.Visible = true;
		this.detailGroupColumn.VisibleIndex = 0;
		this.detailColumn1.Caption = LocalizedText.a(966346174);
		this.detailColumn1.FieldName = LocalizedText.a(966346174);
		this.detailColumn1.Name = LocalizedText.a(966346123);
		this.detailColumn1.OptionsColumn.AllowEdit = false;
		this.detailColumn1.Visible = true;
		this.detailColumn1.VisibleIndex = 0;
		this.detailColumn2.Caption = LocalizedText.a(966346080);
		this.detailColumn2.FieldName = LocalizedText.a(966346104);
		this.detailColumn2.Name = LocalizedText.a(966346071);
		this.detailColumn2.OptionsColumn.AllowEdit = false;
		this.detailColumn2.Visible = true;
		this.detailColumn2.VisibleIndex = 1;
		this.detailColumn3.Caption = LocalizedText.a(966346037);
		this.detailColumn3.FieldName = LocalizedText.a(966346003);
		this.detailColumn3.Name = LocalizedText.a(966345960);
		this.detailColumn3.OptionsColumn.AllowEdit = false;
		this.detailColumn3.Visible = true;
		this.detailColumn3.VisibleIndex = 2;
		this.detailColumn4.Caption = LocalizedText.a(966345934);
		this.detailColumn4.FieldName = LocalizedText.a(966345894);
		this.detailColumn4.Name = LocalizedText.a(966345916);
		this.detailColumn4.OptionsColumn.AllowEdit = false;
		this.detailColumn4.Visible = true;
		this.detailColumn4.VisibleIndex = 3;
		this.detailColumn5.Caption = LocalizedText.a(966345826);
		this.detailColumn5.FieldName = LocalizedText.a(966345848);
		this.detailColumn5.Name = LocalizedText.a(966345812);
		this.detailColumn5.OptionsColumn.AllowEdit = false;
		this.detailColumn5.Visible = true;
		this.detailColumn5.VisibleIndex = 4;
		this.detailTotalColumn1.Caption = LocalizedText.a(966345786);
		this.detailTotalColumn1.FieldName = LocalizedText.a(966345751);
		this.detailTotalColumn1.Name = LocalizedText.a(966347753);
		this.detailTotalColumn1.OptionsColumn.AllowEdit = false;
		this.detailTotalColumn1.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[]
		{
			new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, LocalizedText.a(966345751),
				LocalizedText.a(966347721))
		});
		this.detailTotalColumn1.Visible = true;
		this.detailTotalColumn1.VisibleIndex = 5;
		this.detailTotalColumn2.Caption = LocalizedText.a(966347685);
		this.detailTotalColumn2.FieldName = LocalizedText.a(966347648);
		this.detailTotalColumn2.Name = LocalizedText.a(966347672);
		this.detailTotalColumn2.OptionsColumn.AllowEdit = false;
		this.detailTotalColumn2.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[]
		{
			new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, LocalizedText.a(966347648),
				LocalizedText.a(966347640))
		});
		this.detailTotalColumn2.Visible = true;
		this.detailTotalColumn2.VisibleIndex = 6;
		this.recordCountTextEdit.EditValue = LocalizedText.a(966357304);
		this.recordCountTextEdit.Location = new System.Drawing.Point(157, 406);
		this.recordCountTextEdit.MenuManager = this.RibbonControl;
		this.recordCountTextEdit.Name = LocalizedText.a(966347610);
		this.recordCountTextEdit.Properties.Appearance.BackColor = System.Drawing.Color.White;
		this.recordCountTextEdit.Properties.Appearance.Font = new System.Drawing.Font(LocalizedText.a(966353673), 8.25f, System.Drawing.FontStyle.Bold,
			System.Drawing.GraphicsUnit.Point, 0);
		this.recordCountTextEdit.Properties.Appearance.Options.UseBackColor = true;
		this.recordCountTextEdit.Properties.Appearance.Options.UseFont = true;
		this.recordCountTextEdit.Properties.ReadOnly = true;
		this.recordCountTextEdit.Size = new System.Drawing.Size(219, 20);
		this.recordCountTextEdit.StyleController = this.mainLayoutControl;
		this.recordCountTextEdit.TabIndex = 2;
		this.row1Col2Label.Appearance.Font = new System.Drawing.Font(LocalizedText.a(966353673), 8.25f, System.Drawing.FontStyle.Bold,
			System.Drawing.GraphicsUnit.Point, 0);
		this.row1Col2Label.Appearance.Options.UseFont = true;
		this.row1Col2Label.Location = new System.Drawing.Point(156, 12);
		this.row1Col2Label.Name = LocalizedText.a(966347568);
		this.row1Col2Label.Size = new System.Drawing.Size(117, 13);
		this.row1Col2Label.StyleController = this.mainLayoutControl;
		this.row1Col2Label.TabIndex = 5;
		this.row1Col2Label.Text = LocalizedText.a(966347524);
		this.row2Col1Label.Location = new System.Drawing.Point(12, 29);
		this.row2Col1Label.Name = LocalizedText.a(966347495);
		this.row2Col1Label.Size = new System.Drawing.Size(140, 13);
		this.row2Col1Label.StyleController = this.mainLayoutControl;
		this.row2Col1Label.TabIndex = 1;
		this.row2Col1Label.Text = LocalizedText.a(966346465);
		this.resultsGridControl.Location = new System.Drawing.Point(12, 46);
		this.resultsGridControl.MainView = this.resultsGridView;
		this.resultsGridControl.MenuManager = this.RibbonControl;
		this.resultsGridControl.Name = LocalizedText.a(966347463);
		this.resultsGridControl.Size = new System.Drawing.Size(766, 356);
		this.resultsGridControl.TabIndex = 0;
		this.resultsGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[]
		{
			this.resultsGridView
		});
		this.resultsGridControl.Click += new System.EventHandler(this.resultsGridControl_Click);
		this.resultsGridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[]
		{
			this.resultsGroupColumn,
			this.resultsColumn1,
			this.resultsColumn2,
			this.resultsColumn3,
			this.resultsColumn4,
			this.resultsColumn5,
			this.resultsTotalColumn1,
			this.resultsTotalColumn2
		});
		this.resultsGridView.GridControl = this.resultsGridControl;
		this.resultsGridView.GroupCount = 1;
		this.resultsGridView.Name = LocalizedText.a(966347425);
		this.resultsGridView.OptionsView.ShowFooter = true;
		this.resultsGridView.OptionsView.ShowViewCaption = true;
		this.resultsGridView.SortInfo.AddRange(new DevExpress.XtraGrid.Columns.GridColumnSortInfo[]
		{
			new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.resultsGroupColumn, DevExpress.Data.ColumnSortOrder.Ascending)
		});
		this.resultsGridView.ViewCaption = LocalizedText.a(966347451);
		this.resultsGroupColumn.Caption = LocalizedText.a(966355730);
		this.resultsGroupColumn.FieldName = LocalizedText.a(966347376);
		this.resultsGroupColumn.Name = LocalizedText.a(966355683);
		this.resultsGroupColumn.OptionsColumn.AllowEdit = false;
		this.resultsGroupColumn.Visible = true;
		this.resultsGroupColumn.VisibleIndex = 0;
		this.resultsGroupColumn.Width = 76;
		this.resultsColumn1.Caption = LocalizedText.a(966346174);
		this.resultsColumn1.FieldName = LocalizedText.a(966347335);
		this.resultsColumn1.Name = LocalizedText.a(966360887);
		this.resultsColumn1.OptionsColumn.AllowEdit = false;
		this.resultsColumn1.Visible = true;
		this.resultsColumn1.VisibleIndex = 0;
		this.resultsColumn1.Width = 79;
		this.resultsColumn2.Caption = LocalizedText.a(966347346);
		this.resultsColumn2.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
		this.resultsColumn2.FieldName = LocalizedText.a(966347306);
		this.resultsColumn2.Name = LocalizedText.a(966347327);
		this.resultsColumn2.OptionsColumn.AllowEdit = false;
		this.resultsColumn2.Visible = true;
		this.resultsColumn2.VisibleIndex = 1;
		this.resultsColumn2.Width = 110;
		this.resultsColumn3.Caption = LocalizedText.a(966347287);
		this.resultsColumn3.FieldName = LocalizedText.a(966347247);
		this.resultsColumn3.Name = LocalizedText.a(966347201);
		this.resultsColumn3.OptionsColumn.AllowEdit = false;
		this.resultsColumn3.Visible = true;
		this.resultsColumn3.VisibleIndex = 2;
		this.resultsColumn3.Width = 105;
		this.resultsColumn4.Caption = LocalizedText.a(966347223);
		this.resultsColumn4.FieldName = LocalizedText.a(966347177);
		this.resultsColumn4.Name = LocalizedText.a(966347197);
		this.resultsColumn4.OptionsColumn.AllowEdit = false;
		this.resultsColumn4.Visible = true;
		this.resultsColumn4.VisibleIndex = 3;
		this.resultsColumn4.Width = 97;
		this.resultsColumn5.Caption = LocalizedText.a(966347155);
		this.resultsColumn5.FieldName = LocalizedText.a(966347108);
		this.resultsColumn5.Name = LocalizedText.a(966347133);
		this.resultsColumn5.OptionsColumn.AllowEdit = false;
		this.resultsColumn5.Visible = true;
		this.resultsColumn5.VisibleIndex = 4;
		this.resultsColumn5.Width = 87;
		this.resultsTotalColumn1.Caption = LocalizedText.a(966347091);
		this.resultsTotalColumn1.FieldName = LocalizedText.a(966347050);
		this.resultsTotalColumn1.Name = LocalizedText.a(966347011);
		this.resultsTotalColumn1.OptionsColumn.AllowEdit = false;
		this.resultsTotalColumn1.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[]
		{
			new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, LocalizedText.a(966347050),
				LocalizedText.a(966347025))
		});
		this.resultsTotalColumn1.Visible = true;
		this.resultsTotalColumn1.VisibleIndex = 5;
		this.resultsTotalColumn1.Width = 98;
		this.resultsTotalColumn2.Caption = LocalizedText.a(966346991);
		this.resultsTotalColumn2.FieldName = LocalizedText.a(966346949);
		this.resultsTotalColumn2.Name = LocalizedText.a(966346915);
		this.resultsTotalColumn2.OptionsColumn.AllowEdit = false;
		this.resultsTotalColumn2.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[]
		{
			new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, LocalizedText.a(966346949),
				LocalizedText.a(966346929))
		});
		this.resultsTotalColumn2.Visible = true;
		this.resultsTotalColumn2.VisibleIndex = 6;
		this.resultsTotalColumn2.Width = 96;
		this.row2Col3Label.Location = new System.Drawing.Point(277, 29);
		this.row2Col3Label.Name = LocalizedText.a(966346894);
		this.row2Col3Label.Size = new System.Drawing.Size(140, 13);
		this.row2Col3Label.StyleController = this.mainLayoutControl;
		this.row2Col3Label.TabIndex = 1;
		this.row2Col3Label.Text = LocalizedText.a(966346856);
		this.row2Col3Label.Click += new System.EventHandler(this.row2Col3Label_Click);
		this.row2Col5Label.Location = new System.Drawing.Point(595, 29);
		this.row2Col5Label.Name = LocalizedText.a(966346826);
		this.row2Col5Label.Size = new System.Drawing.Size(183, 13);
		this.row2Col5Label.StyleController = this.mainLayoutControl;
		this.row2Col5Label.TabIndex = 1;
		this.row2Col5Label.Text = LocalizedText.a(966346856);
		this.row2Col2Label.Appearance.Font = new System.Drawing.Font(LocalizedText.a(966353673), 8.25f, System.Drawing.FontStyle.Bold,
			System.Drawing.GraphicsUnit.Point, 0);
		this.row2Col2Label.Appearance.Options.UseFont = true;
		this.row2Col2Label.Location = new System.Drawing.Point(156, 29);
		this.row2Col2Label.Name = LocalizedText.a(966346788);
		this.row2Col2Label.Size = new System.Drawing.Size(117, 13);
		this.row2Col2Label.StyleController = this.mainLayoutControl;
		this.row2Col2Label.TabIndex = 1;
		this.row2Col2Label.Text = LocalizedText.a(966346808);
		this.row2Col4Label.Appearance.Font = new System.Drawing.Font(LocalizedText.a(966353673), 8.25f, System.Drawing.FontStyle.Bold,
			System.Drawing.GraphicsUnit.Point, 0);
		this.row2Col4Label.Appearance.Options.UseFont = true;
		this.row2Col4Label.Location = new System.Drawing.Point(421, 29);
		this.row2Col4Label.Name = LocalizedText.a(966346779);
		this.row2Col4Label.Size = new System.Drawing.Size(170, 13);
		this.row2Col4Label.StyleController = this.mainLayoutControl;
		this.row2Col4Label.TabIndex = 1;
		this.row2Col4Label.Text = LocalizedText.a(966348783);
		this.row1Col4Label.Appearance.Font = new System.Drawing.Font(LocalizedText.a(966353673), 8.25f, System.Drawing.FontStyle.Bold,
			System.Drawing.GraphicsUnit.Point, 0);
		this.row1Col4Label.Appearance.Options.UseFont = true;
		this.row1Col4Label.Location = new System.Drawing.Point(421, 12);
		this.row1Col4Label.Name = LocalizedText.a(966348753);
		this.row1Col4Label.Size = new System.Drawing.Size(170, 13);
		this.row1Col4Label.StyleController = this.mainLayoutControl;
		this.row1Col4Label.TabIndex = 1;
		this.row1Col4Label.Text = LocalizedText.a(966348709);
		this.row1Col4Label.Click += new System.EventHandler(this.row1Col4Label_Click);
		this.detailGridLayoutItem.Control = this.detailGridControl;
		this.detailGridLayoutItem.Location = new System.Drawing.Point(0, 242);
		this.detailGridLayoutItem.Name = LocalizedText.a(966353684);
		this.detailGridLayoutItem.Size = new System.Drawing.Size(770, 152);
		this.detailGridLayoutItem.TextSize = new System.Drawing.Size(0, 0);
		this.detailGridLayoutItem.TextVisible = false;
		this.detailGridLayoutItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.OnlyInCustomization;
		this.secondaryCountLayoutItem.AppearanceItemCaption.Font = new System.Drawing.Font(LocalizedText.a(966353673), 8.25f, System.Drawing.FontStyle.Bold,
			System.Drawing.GraphicsUnit.Point, 0);
		this.secondaryCountLayoutItem.AppearanceItemCaption.Options.UseFont = true;
		this.secondaryCountLayoutItem.Control = this.secondaryCountTextEdit;
		this.secondaryCountLayoutItem.Location = new System.Drawing.Point(0, 394);
		this.secondaryCountLayoutItem.Name = LocalizedText.a(966348680);
		this.secondaryCountLayoutItem.Size = new System.Drawing.Size(373, 24);
		this.secondaryCountLayoutItem.Text = LocalizedText.a(966348647);
		this.secondaryCountLayoutItem.TextSize = new System.Drawing.Size(230, 13);
		this.secondaryCountLayoutItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
		this.layoutRootGroup.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
		this.layoutRootGroup.GroupBordersVisible = false;
		this.layoutRootGroup.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[]
		{
			this.row1Col1LayoutItem,
			this.row2Col1LayoutItem,
			this.row1Col4LayoutItem,
			this.row2Col2LayoutItem,
			this.resultsGridLayoutItem,
			this.recordCountLayoutItem,
			this.row1Col2LayoutItem,
			this.row2Col3LayoutItem,
			this.row1Col3LayoutItem,
			this.row2Col4LayoutItem,
			this.row2Col5LayoutItem,
			this.row1Col5LayoutItem,
			this.emptySpaceItem1,
			this.emptySpaceItem2
		});
		this.layoutRootGroup.Name = LocalizedText.a(966353701);
		this.layoutRootGroup.Size = new System.Drawing.Size(790, 438);
		this.layoutRootGroup.TextVisible = false;
		this.row1Col1LayoutItem.Control = this.row1Col1Label;
		this.row1Col1LayoutItem.Location = new System.Drawing.Point(0, 0);
		this.row1Col1LayoutItem.MaxSize = new System.Drawing.Size(144, 17);
		this.row1Col1LayoutItem.MinSize = new System.Drawing.Size(144, 17);
		this.row1Col1LayoutItem.Name = LocalizedText.a(966353520);
		this.row1Col1LayoutItem.Size = new System.Drawing.Size(144, 17);
		this.row1Col1LayoutItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
		this.row1Col1LayoutItem.TextSize = new System.Drawing.Size(0, 0);
		this.row1Col1LayoutItem.TextVisible = false;
		this.row2Col1LayoutItem.Control = this.row2Col1Label;
		this.row2Col1LayoutItem.Location = new System.Drawing.Point(0, 17);
		this.row2Col1LayoutItem.MaxSize = new System.Drawing.Size(144, 17);
		this.row2Col1LayoutItem.MinSize = new System.Drawing.Size(144, 17);
		this.row2Col1LayoutItem.Name = LocalizedText.a(966348630);
		this.row2Col1LayoutItem.Size = new System.Drawing.Size(144, 17);
		this.row2Col1LayoutItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
		this.row2Col1LayoutItem.TextSize = new System.Drawing.Size(0, 0);
		this.row2Col1LayoutItem.TextVisible = false;
		this.row1Col4LayoutItem.Control = this.row1Col4Label;
		this.row1Col4LayoutItem.Location = new System.Drawing.Point(409, 0);
		this.row1Col4LayoutItem.MaxSize = new System.Drawing.Size(174, 17);
		this.row1Col4LayoutItem.MinSize = new System.Drawing.Size(174, 17);
		this.row1Col4LayoutItem.Name = LocalizedText.a(966348588);
		this.row1Col4LayoutItem.Size = new System.Drawing.Size(174, 17);
		this.row1Col4LayoutItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
		this.row1Col4LayoutItem.TextSize = new System.Drawing.Size(0, 0);
		this.row1Col4LayoutItem.TextVisible = false;
		this.row2Col2LayoutItem.Control = this.row2Col2Label;
		this.row2Col2LayoutItem.Location = new System.Drawing.Point(144, 17);
		this.row2Col2LayoutItem.MaxSize = new System.Drawing.Size(121, 17);
		this.row2Col2LayoutItem.MinSize = new System.Drawing.Size(121, 17);
		this.row2Col2LayoutItem.Name = LocalizedText.a(966348555);
		this.row2Col2LayoutItem.Size = new System.Drawing.Size(121, 17);
		this.row2Col2LayoutItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
		this.row2Col2LayoutItem.TextSize = new System.Drawing.Size(0, 0);
		this.row2Col2LayoutItem.TextVisible = false;
		this.resultsGridLayoutItem.Control = this.resultsGridControl;
		this.resultsGridLayoutItem.ControlAlignment = System.Drawing.ContentAlignment.BottomCenter;
		this.resultsGridLayoutItem.Location = new System.Drawing.Point(0, 34);
		this.resultsGridLayoutItem.MinSize = new System.Drawing.Size(104, 24);
		this.resultsGridLayoutItem.Name = LocalizedText.a(966353714);
		this.resultsGridLayoutItem.Size = new System.Drawing.Size(770, 360);
		this.resultsGridLayoutItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
		this.resultsGridLayoutItem.TextSize = new System.Drawing.Size(0, 0);
		this.resultsGridLayoutItem.TextVisible = false;
		this.recordCountLayoutItem.AppearanceItemCaption.Font = new System.Drawing.Font(LocalizedText.a(966353673), 8.25f, System.Drawing.FontStyle.Bold,
			System.Drawing.GraphicsUnit.Point, 0);
		this.recordCountLayoutItem.AppearanceItemCaption.Options.UseFont = true;
		this.recordCountLayoutItem.Control = this.recordCountTextEdit;
		this.recordCountLayoutItem.Location = new System.Drawing.Point(0, 394);
		this.recordCountLayoutItem.Name = LocalizedText.a(966353600);
		this.recordCountLayoutItem.Size = new System.Drawing.Size(368, 24);
		this.recordCountLayoutItem.Text = LocalizedText.a(966348513);
		this.recordCountLayoutItem.TextSize = new System.Drawing.Size(142, 13);
		this.row1Col2LayoutItem.Control = this.row1Col2Label;
		this.row1Col2LayoutItem.Location = new System.Drawing.Point(144, 0);
		this.row1Col2LayoutItem.MaxSize = new System.Drawing.Size(121, 17);
		this.row1Col2LayoutItem.MinSize = new System.Drawing.Size(121, 17);
		this.row1Col2LayoutItem.Name = LocalizedText.a(966353576);
		this.row1Col2LayoutItem.Size = new System.Drawing.Size(121, 17);
		this.row1Col2LayoutItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
		this.row1Col2LayoutItem.TextSize = new System.Drawing.Size(0, 0);
		this.row1Col2LayoutItem.TextVisible = false;
		this.row2Col3LayoutItem.Control = this.row2Col3Label;
		this.row2Col3LayoutItem.Location = new System.Drawing.Point(265, 17);
		this.row2Col3LayoutItem.MaxSize = new System.Drawing.Size(144, 17);
		this.row2Col3LayoutItem.MinSize = new System.Drawing.Size(144, 17);
		this.row2Col3LayoutItem.Name = LocalizedText.a(966348481);
		this.row2Col3LayoutItem.Size = new System.Drawing.Size(144, 17);
		this.row2Col3LayoutItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
		this.row2Col3LayoutItem.TextSize = new System.Drawing.Size(0, 0);
		this.row2Col3LayoutItem.TextVisible = false;
		this.row1Col3LayoutItem.Control = this.row1Col3Label;
		this.row1Col3LayoutItem.Location = new System.Drawing.Point(265, 0);
		this.row1Col3LayoutItem.MaxSize = new System.Drawing.Size(144, 17);
		this.row1Col3LayoutItem.MinSize = new System.Drawing.Size(144, 17);
		this.row1Col3LayoutItem.Name = LocalizedText.a(966353543);
		this.row1Col3LayoutItem.Size = new System.Drawing.Size(144, 17);
		this.row1Col3LayoutItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
		this.row1Col3LayoutItem.TextSize = new System.Drawing.Size(0, 0);
		this.row1Col3LayoutItem.TextVisible = false;
		this.row2Col4LayoutItem.Control = this.row2Col4Label;
		this.row2Col4LayoutItem.Location = new System.Drawing.Point(409, 17);
		this.row2Col4LayoutItem.MaxSize = new System.Drawing.Size(174, 17);
		this.row2Col4LayoutItem.MinSize = new System.Drawing.Size(174, 17);
		this.row2Col4LayoutItem.Name = LocalizedText.a(966348511);
		this.row2Col4LayoutItem.Size = new System.Drawing.Size(174, 17);
		this.row2Col4LayoutItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
		this.row2Col4LayoutItem.TextSize = new System.Drawing.Size(0, 0);
		this.row2Col4LayoutItem.TextVisible = false;
		this.row2Col5LayoutItem.Control = this.row2Col5Label;
		this.row2Col5LayoutItem.Location = new System.Drawing.Point(583, 17);
		this.row2Col5LayoutItem.MinSize = new System.Drawing.Size(129, 17);
		this.row2Col5LayoutItem.Name = LocalizedText.a(966348469);
		this.row2Col5LayoutItem.Size = new System.Drawing.Size(187, 17);
		this.row2Col5LayoutItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
		this.row2Col5LayoutItem.TextSize = new System.Drawing.Size(0, 0);
		this.row2Col5LayoutItem.TextVisible = false;
		this.row1Col5LayoutItem.Control = this.row1Col5Label;
		this.row1Col5LayoutItem.Location = new System.Drawing.Point(583, 0);
		this.row1Col5LayoutItem.MinSize = new System.Drawing.Size(22, 17);
		this.row1Col5LayoutItem.Name = LocalizedText.a(966348435);
		this.row1Col5LayoutItem.Size = new System.Drawing.Size(187, 17);
		this.row1Col5LayoutItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
		this.row1Col5LayoutItem.TextSize = new System.Drawing.Size(0, 0);
		this.row1Col5LayoutItem.TextVisible = false;
		this.emptySpaceItem1.AllowHotTrack = false;
		this.emptySpaceItem1.Location = new System.Drawing.Point(368, 394);
		this.emptySpaceItem1.Name = LocalizedText.a(966353566);
		this.emptySpaceItem1.Size = new System.Drawing.Size(402, 10);
		this.emptySpaceItem1.TextSize = new System.Drawing.Size(0, 0);
		this.emptySpaceItem2.AllowHotTrack = false;
		this.emptySpaceItem2.Location = new System.Drawing.Point(368, 404);
		this.emptySpaceItem2.Name = LocalizedText.a(966348394);
		this.emptySpaceItem2.Size = new System.Drawing.Size(402, 14);
		this.emptySpaceItem2.TextSize = new System.Drawing.Size(0, 0);
		this.optionsBarSubItem.Caption = LocalizedText.a(966348412);
		this.optionsBarSubItem.Id = 11;
		this.optionsBarSubItem.Name = LocalizedText.a(966348412);
		this.comboBoxRepositoryItem.AutoHeight = false;
		this.comboBoxRepositoryItem.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[]
		{
			new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)
		});
		this.comboBoxRepositoryItem.Name = LocalizedText.a(966348370);
		this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
		this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
		base.ClientSize = new System.Drawing.Size(790, 599);
		base.Name = LocalizedText.a(966348332);
		this.Text = LocalizedText.a(966348291);
		base.Load += new System.EventHandler(this.MainForm2_Load);
		((System.ComponentModel.ISupportInitialize)this.RibbonControl).EndInit();
		((System.ComponentModel.ISupportInitialize)this.ClientPanel).EndInit();
		this.ClientPanel.ResumeLayout(false);
		((System.ComponentModel.ISupportInitialize)this.GeneralSmallImageCollection).EndInit();
		((System.ComponentModel.ISupportInitialize)this.RepositoryItemProgressBar1).EndInit();
		((System.ComponentModel.ISupportInitialize)this.mainLayoutControl).EndInit();
		this.mainLayoutControl.ResumeLayout(false);
		((System.ComponentModel.ISupportInitialize)this.secondaryCountTextEdit.Properties).EndInit();
		((System.ComponentModel.ISupportInitialize)this.detailGridControl).EndInit();
		((System.ComponentModel.ISupportInitialize)this.detailGridView).EndInit();
		((System.ComponentModel.ISupportInitialize)this.recordCountTextEdit.Properties).EndInit();
		((System.ComponentModel.ISupportInitialize)this.resultsGridControl).EndInit();
		((System.ComponentModel.ISupportInitialize)this.resultsGridView).EndInit();
		((System.ComponentModel.ISupportInitialize)this.detailGridLayoutItem).EndInit();
		((System.ComponentModel.ISupportInitialize)this.secondaryCountLayoutItem).EndInit();
		((System.ComponentModel.ISupportInitialize)this.layoutRootGroup).EndInit();
		((System.ComponentModel.ISupportInitialize)this.row1Col1LayoutItem).EndInit();
		((System.ComponentModel.ISupportInitialize)this.row2Col1LayoutItem).EndInit();
		((System.ComponentModel.ISupportInitialize)this.row1Col4LayoutItem).EndInit();
		((System.ComponentModel.ISupportInitialize)this.row2Col2LayoutItem).EndInit();
		((System.ComponentModel.ISupportInitialize)this.resultsGridLayoutItem).EndInit();
		((System.ComponentModel.ISupportInitialize)this.recordCountLayoutItem).EndInit();
		((System.ComponentModel.ISupportInitialize)this.row1Col2LayoutItem).EndInit();
		((System.ComponentModel.ISupportInitialize)this.row2Col3LayoutItem).EndInit();
		((System.ComponentModel.ISupportInitialize)this.row1Col3LayoutItem).EndInit();
		((System.ComponentModel.ISupportInitialize)this.row2Col4LayoutItem).EndInit();
		((System.ComponentModel.ISupportInitialize)this.row2Col5LayoutItem).EndInit();
		((System.ComponentModel.ISupportInitialize)this.row1Col5LayoutItem).EndInit();
		((System.ComponentModel.ISupportInitialize)this.emptySpaceItem1).EndInit();
		((System.ComponentModel.ISupportInitialize)this.emptySpaceItem2).EndInit();
		((System.ComponentModel.ISupportInitialize)this.comboBoxRepositoryItem).EndInit();
		base.ResumeLayout(false);
		this.PerformLayout();
	}
}
