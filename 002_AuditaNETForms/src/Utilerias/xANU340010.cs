/*
 * Fills SQL catalog tables from the rows of dbo.gMaestraSat. Clicking the Procesar ribbon button
 * builds one T-SQL batch in GetQuery and hands it to SqlHelper.ExecuteNonQuery with
 * CONFIG.SystemConnectionString and the value 9999. A wait form is created lazily by
 * MessageToSplash and torn down by CloseSplash in the click handler's finally block, and the
 * shared splash field is reset to null after each run. When isAuto is set before the form loads,
 * the Load handler fires the click itself and closes the form, and every wait-form and message-box
 * call is skipped.
 */
using System;
using System.Text;
using System.Windows.Forms;

using LORVAVEX.MINETRA;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.DataAccess;

using DevExpress.XtraBars;
using DevExpress.Utils.Menu;

using AuditaNET.Forms;

namespace AuditaNET.Forms.Utilerias
{
    public partial class xANU340010 : eBookGeneralRibbonForm
    {
        public xANU340010()
        {
            InitializeComponent();
        }
        /// <summary>
        /// Read by the Load handler when the form loads, so it must be set before showing the form.
        /// When true, MessageToSplash and CloseSplash do nothing and no completion message box
        /// appears.
        /// </summary>
        public bool isAuto { get; set; }

        
        /// <summary>
        /// Created on first use by MessageToSplash and disposed by CloseSplash. The click handler's
        /// finally block sets it back to null so the next run builds a new manager. It stays null
        /// for the whole run when isAuto is true.
        /// </summary>
        DevExpress.XtraSplashScreen.SplashScreenManager splash;

        private void xANU340010_Load(object sender, EventArgs e)
        {
            try
            {
                // Shows the runtime type name of the form, here xANU340010, in the status bar
                // item.
                FormNameBarStaticItem.Caption = this.GetType().Name;

                if (isAuto)
                {
                    // PerformClick raises ItemClick, which calls ProcessBarButtonItem1_ItemClick
                    // synchronously, so the whole database run finishes before the next line. If
                    // that run throws, the exception lands in the catch below and Close is not
                    // reached.
                    ProcessBarButtonItem1.PerformClick();
                    this.Close();

                }

            }
            catch (Exception exc)
            {
                // The new exception carries only the message text, prefixed with this method's
                // name, so a failure in auto mode arrives with both the click handler's prefix and
                // this one.
                throw new Exception("xANU340010_Load(): " + exc.Message);
            }
        }


        private void ProcessBarButtonItem1_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // bEnableEvents acts as a gate: it is cleared for the duration of the run, so a
                // click arriving while it is false does nothing beyond the finally block.
                if (bEnableEvents)
                {
                    // On the first call this creates and shows the wait form; later calls only
                    // change its caption and description.
                    MessageToSplash("Por favor espere...", "");

                    bEnableEvents=false;

                    MessageToSplash("Por favor espere...", "Opteniendo Query");
                    string strQuery = GetQuery();

                    MessageToSplash("Por favor espere...", "Procesando Comprobantes");
                    // Runs the entire batch from GetQuery as a single call. Any database error
                    // jumps straight to the catch block, skipping the completion message.
                    SqlHelper.ExecuteNonQuery(strQuery, CONFIG.SystemConnectionString, 9999);

                    // Restored here on success. The catch block restores it on failure, so the
                    // gate is never left closed after a run that started.
                    bEnableEvents=true;

                    if (!isAuto)
                    {
                        MessageBox.Show("Proceso finalizado");
                    }
                   
                }
            }
            catch (Exception exc)
            {
                // Reopens the gate before rethrowing, so the button still works after a failed
                // run.
                bEnableEvents = true;
                throw new Exception("ProcessbarButtonItem():" + exc.Message);
            }
            finally
            {
                // Runs on every path, including when the gate was closed and no wait form was ever
                // created; CloseSplash tolerates a null manager.
                CloseSplash();
                // CloseSplash disposes the manager but leaves the field set. Clearing it makes the
                // next MessageToSplash create a fresh instance instead of reusing the disposed
                // one.
                splash = null;    
            }
        }

        /// <summary>
        /// Builds one batch wrapped in BEGIN TRAN and COMMIT TRAN, with two stages. The first stage
        /// fills each catalog with the distinct values of the same-named column in gMaestraSat. The
        /// second stage writes each catalog's id back onto the gMaestraSat rows.
        /// </summary>
        public string GetQuery()
        {
            StringBuilder strResult = new StringBuilder();
            strResult.AppendLine("BEGIN TRAN ");
            strResult.AppendLine("		-------------------------------------------------------------------------------- ");
            strResult.AppendLine("		--------------- LLENAR CATÁLOGOS EN BASE A LA INFO DE gMaestraSAt ");
            strResult.AppendLine("		-------------------------------------------------------------------------------- ");
            strResult.AppendLine("	BEGIN ");
            strResult.AppendLine(" ");
            strResult.AppendLine("		-------------------------------------------------------------------------------- ");
            strResult.AppendLine("		--------------- INSERTAR CATÁLOGO DE Tipo ComprobanteSat ");
            strResult.AppendLine("		-------------------------------------------------------------------------------- ");
            strResult.AppendLine(" ");
            // GROUP BY yields one row per distinct value, with NULL forming its own group. For
            // example, source rows with values A, A and B insert two rows, A and B. No filter
            // against rows already in the catalog is applied, so a repeated run depends on the
            // target table's constraints.
            strResult.AppendLine("		INSERT INTO  ");
            strResult.AppendLine("			dbo.TipoComprobanteSat ");
            strResult.AppendLine("			( ");
            strResult.AppendLine("				tipocomprobantesat ");
            strResult.AppendLine("			) ");
            strResult.AppendLine("		SELECT  ");
            strResult.AppendLine("			tipocomprobantesat  ");
            strResult.AppendLine("		FROM  ");
            strResult.AppendLine("			dbo.gMaestraSat  ");
            strResult.AppendLine("		GROUP BY  ");
            strResult.AppendLine("			tipocomprobantesat ");
            strResult.AppendLine(" ");
            strResult.AppendLine("		-------------------------------------------------------------------------------- ");
            strResult.AppendLine("		--------------- INSERTAR CATÁLOGO DE Tipo OrigenSat ");
            strResult.AppendLine("		-------------------------------------------------------------------------------- ");
            strResult.AppendLine(" ");
            strResult.AppendLine("		INSERT INTO  ");
            strResult.AppendLine("			dbo.OrigenSat ");
            strResult.AppendLine("			( ");
            strResult.AppendLine("				OrigenSat ");
            strResult.AppendLine("			) ");
            strResult.AppendLine("		SELECT  ");
            strResult.AppendLine("			OrigenSat  ");
            strResult.AppendLine("		FROM  ");
            strResult.AppendLine("			dbo.gMaestraSat  ");
            strResult.AppendLine("		GROUP BY  ");
            strResult.AppendLine("			OrigenSat ");
            strResult.AppendLine(" ");
            strResult.AppendLine("		-------------------------------------------------------------------------------- ");
            strResult.AppendLine("		--------------- INSERTAR CATÁLOGO DE Tipo SerieSAT ");
            strResult.AppendLine("		-------------------------------------------------------------------------------- ");
            strResult.AppendLine(" ");
            // The SerieSAT insert is commented out inside the SQL text, so this batch never fills
            // dbo.SerieSAT; it is only read further down.
            strResult.AppendLine("		--INSERT INTO  ");
            strResult.AppendLine("		--	dbo.SerieSAT ");
            strResult.AppendLine("		--	( ");
            strResult.AppendLine("		--		SerieSAT ");
            strResult.AppendLine("		--	) ");
            strResult.AppendLine("		--SELECT  ");
            strResult.AppendLine("		--	SerieSAT  ");
            strResult.AppendLine("		--FROM  ");
            strResult.AppendLine("		--	dbo.gMaestraSat  ");
            strResult.AppendLine("		--GROUP BY  ");
            strResult.AppendLine("		--	SerieSAT ");
            strResult.AppendLine(" ");
            strResult.AppendLine("		-------------------------------------------------------------------------------- ");
            // Despite the SerieSAT heading, this block fills dbo.MesSat.
            strResult.AppendLine("		--------------- INSERTAR CATÁLOGO DE Tipo SerieSAT ");
            strResult.AppendLine("		-------------------------------------------------------------------------------- ");
            strResult.AppendLine(" ");
            strResult.AppendLine("		INSERT INTO  ");
            strResult.AppendLine("			dbo.MesSat ");
            strResult.AppendLine("			( ");
            strResult.AppendLine("				MesSat ");
            strResult.AppendLine("			) ");
            strResult.AppendLine("		SELECT  ");
            strResult.AppendLine("			MesSat  ");
            strResult.AppendLine("		FROM  ");
            strResult.AppendLine("			dbo.gMaestraSat  ");
            strResult.AppendLine("		GROUP BY  ");
            strResult.AppendLine("			MesSat ");
            strResult.AppendLine(" ");
            strResult.AppendLine("		-------------------------------------------------------------------------------- ");
            strResult.AppendLine("		--------------- INSERTAR CATÁLOGO DE Tipo MonedaSat ");
            strResult.AppendLine("		-------------------------------------------------------------------------------- ");
            strResult.AppendLine(" ");
            strResult.AppendLine("		INSERT INTO  ");
            strResult.AppendLine("			dbo.MonedaSat ");
            strResult.AppendLine("			( ");
            strResult.AppendLine("				MonedaSat ");
            strResult.AppendLine("			) ");
            strResult.AppendLine("		SELECT  ");
            strResult.AppendLine("			MonedaSat  ");
            strResult.AppendLine("		FROM  ");
            strResult.AppendLine("			dbo.gMaestraSat  ");
            strResult.AppendLine("		GROUP BY  ");
            strResult.AppendLine("			MonedaSat ");
            strResult.AppendLine(" ");
            strResult.AppendLine("		-------------------------------------------------------------------------------- ");
            strResult.AppendLine("		--------------- INSERTAR CATÁLOGO DE Tipo VersionSat ");
            strResult.AppendLine("		-------------------------------------------------------------------------------- ");
            strResult.AppendLine(" ");
            strResult.AppendLine("		INSERT INTO  ");
            strResult.AppendLine("			dbo.VersionSat ");
            strResult.AppendLine("			( ");
            strResult.AppendLine("				VersionSat ");
            strResult.AppendLine("			) ");
            strResult.AppendLine("		SELECT  ");
            strResult.AppendLine("			VersionSat  ");
            strResult.AppendLine("		FROM  ");
            strResult.AppendLine("			dbo.gMaestraSat  ");
            strResult.AppendLine("		GROUP BY  ");
            strResult.AppendLine("			VersionSat ");
            strResult.AppendLine(" ");
            strResult.AppendLine("		-------------------------------------------------------------------------------- ");
            strResult.AppendLine("		--------------- INSERTAR CATÁLOGO DE Tipo MetodoDePagoSat ");
            strResult.AppendLine("		-------------------------------------------------------------------------------- ");
            strResult.AppendLine(" ");
            strResult.AppendLine("		INSERT INTO  ");
            strResult.AppendLine("			dbo.MetodoDePagoSat ");
            strResult.AppendLine("			(");
            strResult.AppendLine("				MetodoDePagoSat ");
            strResult.AppendLine("			) ");
            strResult.AppendLine("		SELECT  ");
            strResult.AppendLine("			MetodoDePagoSat  ");
            strResult.AppendLine("		FROM  ");
            strResult.AppendLine("			dbo.gMaestraSat  ");
            strResult.AppendLine("		GROUP BY  ");
            strResult.AppendLine("			MetodoDePagoSat ");
            strResult.AppendLine(" ");
            // Reads back all seven catalogs inside the transaction, including SerieSAT, which this
            // batch does not fill.
            strResult.AppendLine("		SELECT * FROM dbo.TipoComprobanteSAT ");
            strResult.AppendLine("		SELECT * FROM dbo.OrigenSat ");
            strResult.AppendLine("		SELECT * FROM dbo.SerieSAT ");
            strResult.AppendLine("		SELECT * FROM dbo.MesSat  ");
            strResult.AppendLine("		SELECT * FROM dbo.MonedaSat  ");
            strResult.AppendLine("		SELECT * FROM dbo.VersionSat ");
            strResult.AppendLine("		SELECT * FROM dbo.MetodoDePagoSat  ");
            strResult.AppendLine("	END ");
            strResult.AppendLine("	 ");
            strResult.AppendLine("		-------------------------------------------------------------------------------- ");
            strResult.AppendLine("		--------------- INSERTAR TABLAS INTERMEDIAS ");
            strResult.AppendLine("		-------------------------------------------------------------------------------- ");
            strResult.AppendLine(" ");
            strResult.AppendLine("	BEGIN ");
            strResult.AppendLine(" ");
            // Each UPDATE joins gMaestraSat to a catalog by text, using LIKE, and copies the
            // catalog's id onto the row. For example, a row whose MonedaSat is B takes the id of
            // the catalog row B. LIKE treats % and _ in a catalog value as wildcards, and NULL
            // values match nothing, so those rows keep their current id column.
            strResult.AppendLine("		UPDATE g SET g.id_tipocomprobantesat = T.id_tipocomprobantesat FROM	dbo.gMaestraSat g INNER JOIN dbo.TipoComprobanteSat T ON g.TipoComprobanteSat LIKE T.TipoComprobanteSat  ");
            strResult.AppendLine("		UPDATE g SET g.id_OrigenSat			= T.id_OrigenSat			FROM	dbo.gMaestraSat g INNER JOIN dbo.OrigenSat			T ON g.OrigenSat			LIKE T.OrigenSat		  ");
            // Commented out inside the SQL, in line with the skipped SerieSAT insert, so
            // id_SerieSAT is left untouched.
            strResult.AppendLine("		--UPDATE g SET g.id_SerieSAT			= T.id_SerieSAT				FROM	dbo.gMaestraSat g INNER JOIN dbo.SerieSAT			T ON g.SerieSAT				LIKE T.SerieSAT		  ");
            strResult.AppendLine("		UPDATE g SET g.id_MesSat			= T.id_MesSat				FROM	dbo.gMaestraSat g INNER JOIN dbo.MesSat				T ON g.MesSat				LIKE T.MesSat		 ");
            strResult.AppendLine("		UPDATE g SET g.id_MonedaSat			= T.id_MonedaSat			FROM	dbo.gMaestraSat g INNER JOIN dbo.MonedaSat			T ON g.MonedaSat			LIKE T.MonedaSat		  ");
            strResult.AppendLine("		UPDATE g SET g.id_VersionSat		= T.id_VersionSat			FROM	dbo.gMaestraSat g INNER JOIN dbo.VersionSat			T ON g.VersionSat			LIKE T.VersionSat	 ");
            strResult.AppendLine("		UPDATE g SET g.id_MetodoDePagoSat	= T.id_MetodoDePagoSat		FROM	dbo.gMaestraSat g INNER JOIN dbo.MetodoDePagoSat	T ON g.MetodoDePagoSat		LIKE T.MetodoDePagoSat ");
            strResult.AppendLine("	");
            // Every insert into the gMaestraSat_* intermediate tables is commented out, so this
            // second stage only updates columns of gMaestraSat.
            strResult.AppendLine("		--INSERT INTO dbo.gMaestraSat_TipoComprobanteSat (CVE_ENC, id_TipoComprobanteSat) SELECT CVE_ENC, t.id_TipoComprobanteSat	FROM dbo.TipoComprobanteSat	t INNER JOIN dbo.gMaestraSat g ON t.TipoComprobanteSat	LIKE g.TipoComprobanteSat ");
            strResult.AppendLine("		--INSERT INTO dbo.gMaestraSat_OrigenSat		   (CVE_ENC, id_OrigenSat)		  	SELECT CVE_ENC, t.id_OrigenSat			FROM dbo.OrigenSat			t INNER JOIN dbo.gMaestraSat g ON t.OrigenSat			LIKE g.OrigenSat ");
            strResult.AppendLine("		--INSERT INTO dbo.gMaestraSat_SerieSAT		   (CVE_ENC, id_SerieSAT)		  	SELECT CVE_ENC, t.id_SerieSAT			FROM dbo.SerieSAT			t INNER JOIN dbo.gMaestraSat g ON t.SerieSAT			LIKE g.SerieSAT ");
            strResult.AppendLine("		--INSERT INTO dbo.gMaestraSat_MesSat			   (CVE_ENC, id_MesSat)			  	SELECT CVE_ENC, t.id_MesSat				FROM dbo.MesSat				t INNER JOIN dbo.gMaestraSat g ON t.MesSat				LIKE g.MesSat ");
            strResult.AppendLine("		--INSERT INTO dbo.gMaestraSat_MonedaSat		   (CVE_ENC, id_MonedaSat)		  	SELECT CVE_ENC, t.id_MonedaSat			FROM dbo.MonedaSat			t INNER JOIN dbo.gMaestraSat g ON t.MonedaSat			LIKE g.MonedaSat ");
            strResult.AppendLine("		--INSERT INTO dbo.gMaestraSat_VersionSat		   (CVE_ENC, id_VersionSat)		  	SELECT CVE_ENC, t.id_VersionSat			FROM dbo.VersionSat			t INNER JOIN dbo.gMaestraSat g ON t.VersionSat			LIKE g.VersionSat ");
            strResult.AppendLine("		--INSERT INTO dbo.gMaestraSat_MetodoDePagoSat	   (CVE_ENC, id_MetodoDePagoSat)  	SELECT CVE_ENC, t.id_MetodoDePagoSat	FROM dbo.MetodoDePagoSat	t INNER JOIN dbo.gMaestraSat g ON t.MetodoDePagoSat		LIKE g.MetodoDePagoSat ");
            strResult.AppendLine(" ");
            strResult.AppendLine("	END ");
            strResult.AppendLine(" ");
            strResult.AppendLine("COMMIT TRAN ");

            // Each AppendLine ends with a line break, which keeps the -- comments inside the SQL
            // from swallowing the statements that follow them.
            return strResult.ToString();            
        }

        
        /// <summary>
        /// Muestra el cuadro infomativo
        /// </summary>
        /// <param name="_caption">Titulo del mensaje</param>
        /// <param name="_description">Descripción del proceso</param>
        private void MessageToSplash(string _caption, string _description)
        {
            // Does nothing in auto mode, so a form that runs and closes from Load never shows a
            // wait form.
            if (!isAuto)
            {
                // Created only once per run. The click handler nulls the field after CloseSplash
                // disposes it, which brings this branch back into play on the next run.
                if (splash == null)
                    splash = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(WaitForm1), false, false);

                // Shows the form only when it is hidden, so repeated calls during one run only
                // update the texts.
                if (!splash.IsSplashFormVisible)
                    splash.ShowWaitForm();
                splash.SetWaitFormCaption(_caption);
                splash.SetWaitFormDescription(_description);
            }
        }

        /// <summary>
        /// Closes the wait form if it is visible, then disposes the manager. The field itself is
        /// cleared by the caller.
        /// </summary>
        private void CloseSplash()
        {
            if (!isAuto)
            {
                // splash is null when the gate blocked the run, or when the run failed before
                // MessageToSplash was called.
                if (splash != null)
                {
                    if (splash.IsSplashFormVisible)
                        splash.CloseWaitForm();

                    // After Dispose the instance cannot be reused, which is why the click handler
                    // resets the field right after this call.
                    splash.Dispose();
                }
            }
        }
    }

}
