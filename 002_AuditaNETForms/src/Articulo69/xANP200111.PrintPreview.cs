namespace AuditaNET.Forms.Articulo69
{
    partial class xANP200111
    {
        private void barLargeButtonItem2_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                if (xtraTabControl1.SelectedTabPage == xtraTabPage1)
                {
                    if (gridViewBoletinados.RowCount == 0) { System.Windows.Forms.MessageBox.Show("El GridControl esta Vacio.", "Visualizar", System.Windows.Forms.MessageBoxButtons.OK); return; }
                    if (CurrentArticle == 0)
                    {
                        gridViewBoletinados.Columns["Marcar"].Visible = false;
                        gridViewBoletinados.Columns["ID"].Visible = false;
                        gridViewBoletinados.Columns["Origen"].Visible = false;
                        gridViewBoletinados.Columns["Adjuntos"].Visible = false;
                        gridViewBoletinados.Columns["Message"].Visible = false;
                        gridViewBoletinados.Columns["Persona"].Visible = false;
                        gridViewBoletinados.Columns["EstatusInvestigacion"].Visible = false;

                        gridViewFacturas.Columns["Marcar"].Visible = false;
                        gridViewFacturas.Columns["NUM_DOC"].Visible = false;
                        gridViewFacturas.Columns["FechaTimbradoSAT"].Visible = false;
                        gridViewFacturas.Columns["RFC"].Visible = false;
                        gridViewFacturas.Columns["RazonSocialEmisorSAT"].Visible = false;
                        gridViewFacturas.Columns["DescuentoSAT"].Visible = false;
                        gridViewFacturas.Columns["typeOrigin"].Visible = false;

                        gridViewFacturas.Columns["IsAuditaNet"].Visible = false;
                        gridViewFacturas.Columns["IsGuardata"].Visible = false;
                        gridViewFacturas.Columns["VersionSAT"].Visible = false;
                        gridViewFacturas.Columns["FormaDePagoSAT"].Visible = false;
                        gridViewFacturas.Columns["MetodoDePagoSAT"].Visible = false;

                        gridViewFacturas.BestFitColumns();
                        gridViewBoletinados.ShowPrintPreview();

                        gridViewBoletinados.Columns["Marcar"].Visible = true;
                        gridViewBoletinados.Columns["ID"].Visible = true;
                        gridViewBoletinados.Columns["Origen"].Visible = true;
                        gridViewBoletinados.Columns["Adjuntos"].Visible = true;
                        gridViewBoletinados.Columns["Message"].Visible = true;
                        gridViewBoletinados.Columns["Persona"].Visible = true;
                        gridViewBoletinados.Columns["EstatusInvestigacion"].Visible = true;

                        gridViewFacturas.Columns["Marcar"].Visible = true;
                        gridViewFacturas.Columns["NUM_DOC"].Visible = true;
                        gridViewFacturas.Columns["FechaTimbradoSAT"].Visible = true;
                        gridViewFacturas.Columns["RFC"].Visible = true;
                        gridViewFacturas.Columns["RazonSocialEmisorSAT"].Visible = true;
                        gridViewFacturas.Columns["DescuentoSAT"].Visible = true;
                        gridViewFacturas.Columns["typeOrigin"].Visible = true;

                        gridViewFacturas.Columns["IsAuditaNet"].Visible = true;
                        gridViewFacturas.Columns["IsGuardata"].Visible = true;
                        gridViewFacturas.Columns["VersionSAT"].Visible = true;
                        gridViewFacturas.Columns["FormaDePagoSAT"].Visible = true;
                        gridViewFacturas.Columns["MetodoDePagoSAT"].Visible = true;

                        gridViewBoletinados.Columns["Marcar"].VisibleIndex = 0;
                        gridViewBoletinados.Columns["Origen"].VisibleIndex = 1;
                        gridViewBoletinados.Columns["Adjuntos"].VisibleIndex = 2;
                        gridViewBoletinados.Columns["ID"].VisibleIndex = 3;
                        gridViewBoletinados.Columns["RFC"].VisibleIndex = 4;
                        gridViewBoletinados.Columns["RazonSocial"].VisibleIndex = 5;
                        gridViewBoletinados.Columns["EstatusInvestigacion"].VisibleIndex = 6;

                        gridViewFacturas.Columns["Marcar"].VisibleIndex = 0;
                        gridViewFacturas.Columns["NUM_DOC"].VisibleIndex = 1;

                    }
                    else
                    {
                        gridViewBoletinados.Columns["Marcar"].Visible = false;
                        gridViewBoletinados.Columns["ID"].Visible = false;
                        gridViewBoletinados.Columns["Origen"].Visible = false;
                        gridViewBoletinados.Columns["Adjuntos"].Visible = false;
                        gridViewBoletinados.Columns["EstatusInvestigacion"].Visible = false;
                        gridViewBoletinados.Columns["InfoSATpresunto"].Visible = false;
                        gridViewBoletinados.Columns["InfoDOFpresunto"].Visible = false;
                        gridViewBoletinados.Columns["InfoDesvirtuaron"].Visible = false;
                        gridViewBoletinados.Columns["InfoDefinitivo"].Visible = false;
                        gridViewBoletinados.Columns["FechaSATpresunto"].Visible = false;
                        gridViewBoletinados.Columns["FechaDOFpresunto"].Visible = false;
                        gridViewBoletinados.Columns["FechaSATdesvirtuaron"].Visible = false;
                        gridViewBoletinados.Columns["FechaDOFdesvirtuaron"].Visible = false;
                        gridViewBoletinados.Columns["FechaSATdefinitivo"].Visible = false;
                        gridViewBoletinados.Columns["FechaDOFdefinitivo"].Visible = false;

                        gridViewFacturas.Columns["Marcar"].Visible = false;
                        gridViewFacturas.Columns["NUM_DOC"].Visible = false;
                        gridViewFacturas.Columns["FechaTimbradoSAT"].Visible = false;
                        gridViewFacturas.Columns["RFC"].Visible = false;
                        gridViewFacturas.Columns["RazonSocialEmisorSAT"].Visible = false;
                        gridViewFacturas.Columns["DescuentoSAT"].Visible = false;
                        gridViewFacturas.Columns["typeOrigin"].Visible = false;

                        gridViewFacturas.Columns["IsAuditaNet"].Visible = false;
                        gridViewFacturas.Columns["IsGuardata"].Visible = false;
                        gridViewFacturas.Columns["VersionSAT"].Visible = false;
                        gridViewFacturas.Columns["FormaDePagoSAT"].Visible = false;
                        gridViewFacturas.Columns["MetodoDePagoSAT"].Visible = false;

                        gridViewBoletinados.ShowPrintPreview();

                        gridViewBoletinados.Columns["Marcar"].Visible = true;
                        gridViewBoletinados.Columns["ID"].Visible = true;
                        gridViewBoletinados.Columns["Origen"].Visible = true;
                        gridViewBoletinados.Columns["Adjuntos"].Visible = true;
                        gridViewBoletinados.Columns["EstatusInvestigacion"].Visible = true;
                        gridViewBoletinados.Columns["InfoSATpresunto"].Visible = true;
                        gridViewBoletinados.Columns["InfoDOFpresunto"].Visible = true;
                        gridViewBoletinados.Columns["InfoDesvirtuaron"].Visible = true;
                        gridViewBoletinados.Columns["InfoDefinitivo"].Visible = true;
                        gridViewBoletinados.Columns["FechaSATpresunto"].Visible = true;
                        gridViewBoletinados.Columns["FechaDOFpresunto"].Visible = true;
                        gridViewBoletinados.Columns["FechaSATdesvirtuaron"].Visible = true;
                        gridViewBoletinados.Columns["FechaDOFdesvirtuaron"].Visible = true;
                        gridViewBoletinados.Columns["FechaSATdefinitivo"].Visible = true;
                        gridViewBoletinados.Columns["FechaDOFdefinitivo"].Visible = true;

                        gridViewFacturas.Columns["Marcar"].Visible = true;
                        gridViewFacturas.Columns["NUM_DOC"].Visible = true;
                        gridViewFacturas.Columns["FechaTimbradoSAT"].Visible = true;
                        gridViewFacturas.Columns["RFC"].Visible = true;
                        gridViewFacturas.Columns["RazonSocialEmisorSAT"].Visible = true;
                        gridViewFacturas.Columns["DescuentoSAT"].Visible = true;
                        gridViewFacturas.Columns["typeOrigin"].Visible = true;

                        gridViewFacturas.Columns["IsAuditaNet"].Visible = true;
                        gridViewFacturas.Columns["IsGuardata"].Visible = true;
                        gridViewFacturas.Columns["VersionSAT"].Visible = true;
                        gridViewFacturas.Columns["FormaDePagoSAT"].Visible = true;
                        gridViewFacturas.Columns["MetodoDePagoSAT"].Visible = true;

                        gridViewBoletinados.Columns["Marcar"].VisibleIndex = 0;
                        gridViewBoletinados.Columns["ID"].VisibleIndex = 3;
                        gridViewBoletinados.Columns["Origen"].VisibleIndex = 1;
                        gridViewBoletinados.Columns["Adjuntos"].VisibleIndex = 2;
                        gridViewBoletinados.Columns["RFC"].VisibleIndex = 4;
                        gridViewBoletinados.Columns["RazonSocial"].VisibleIndex = 5;
                        gridViewBoletinados.Columns["EstatusInvestigacion"].VisibleIndex = 6;
                        gridViewBoletinados.Columns["Tipo"].VisibleIndex = 7;

                        gridViewFacturas.Columns["Marcar"].VisibleIndex = 0;
                        gridViewFacturas.Columns["NUM_DOC"].VisibleIndex = 1;
                    }
                }

                #region RFC

                else
                {
                    if (RFCSgridView.RowCount == 0) { System.Windows.Forms.MessageBox.Show("El GridControl esta Vacio.", "Visualizar", System.Windows.Forms.MessageBoxButtons.OK); return; }
                    if (CurrentArticle == 0)
                    {
                        RFCSgridView.Columns["Marcar"].Visible = false;
                        RFCSgridView.Columns["ID"].Visible = false;
                        RFCSgridView.Columns["Origen"].Visible = false;
                        RFCSgridView.Columns["Adjuntos"].Visible = false;
                        RFCSgridView.Columns["Message"].Visible = false;
                        RFCSgridView.Columns["Persona"].Visible = false;
                        RFCSgridView.Columns["EstatusInvestigacion"].Visible = false;

                        FacturasgridView.Columns["Marcar"].Visible = false;
                        FacturasgridView.Columns["NUM_DOC"].Visible = false;
                        FacturasgridView.Columns["FechaTimbradoSAT"].Visible = false;
                        FacturasgridView.Columns["RFC"].Visible = false;
                        FacturasgridView.Columns["RazonSocialEmisorSAT"].Visible = false;
                        FacturasgridView.Columns["DescuentoSAT"].Visible = false;

                        FacturasgridView.Columns["IsAuditaNet"].Visible = false;
                        FacturasgridView.Columns["IsGuardata"].Visible = false;
                        FacturasgridView.Columns["VersionSAT"].Visible = false;
                        FacturasgridView.Columns["FormaDePagoSAT"].Visible = false;
                        FacturasgridView.Columns["MetodoDePagoSAT"].Visible = false;

                        FacturasgridView.BestFitColumns();
                        RFCSgridView.ShowPrintPreview();

                        RFCSgridView.Columns["Marcar"].Visible = true;
                        RFCSgridView.Columns["ID"].Visible = true;
                        RFCSgridView.Columns["Origen"].Visible = true;
                        RFCSgridView.Columns["Adjuntos"].Visible = true;
                        RFCSgridView.Columns["Message"].Visible = true;
                        RFCSgridView.Columns["Persona"].Visible = true;
                        RFCSgridView.Columns["EstatusInvestigacion"].Visible = true;

                        FacturasgridView.Columns["Marcar"].Visible = true;
                        FacturasgridView.Columns["NUM_DOC"].Visible = true;
                        FacturasgridView.Columns["FechaTimbradoSAT"].Visible = true;
                        FacturasgridView.Columns["RFC"].Visible = true;
                        FacturasgridView.Columns["RazonSocialEmisorSAT"].Visible = true;
                        FacturasgridView.Columns["DescuentoSAT"].Visible = true;

                        FacturasgridView.Columns["IsAuditaNet"].Visible = true;
                        FacturasgridView.Columns["IsGuardata"].Visible = true;
                        FacturasgridView.Columns["VersionSAT"].Visible = true;
                        FacturasgridView.Columns["FormaDePagoSAT"].Visible = true;
                        FacturasgridView.Columns["MetodoDePagoSAT"].Visible = true;

                        RFCSgridView.Columns["Marcar"].VisibleIndex = 0;
                        RFCSgridView.Columns["Origen"].VisibleIndex = 1;
                        RFCSgridView.Columns["Adjuntos"].VisibleIndex = 2;
                        RFCSgridView.Columns["ID"].VisibleIndex = 3;
                        RFCSgridView.Columns["RFC"].VisibleIndex = 4;
                        RFCSgridView.Columns["RazonSocial"].VisibleIndex = 5;
                        RFCSgridView.Columns["EstatusInvestigacion"].VisibleIndex = 6;

                        FacturasgridView.Columns["Marcar"].VisibleIndex = 0;
                        FacturasgridView.Columns["NUM_DOC"].VisibleIndex = 1;
                    }
                    else
                    {
                        RFCSgridView.Columns["Marcar"].Visible = false;
                        RFCSgridView.Columns["ID"].Visible = false;
                        RFCSgridView.Columns["Origen"].Visible = false;
                        RFCSgridView.Columns["Adjuntos"].Visible = false;
                        RFCSgridView.Columns["EstatusInvestigacion"].Visible = false;
                        RFCSgridView.Columns["InfoSATpresunto"].Visible = false;
                        RFCSgridView.Columns["InfoDOFpresunto"].Visible = false;
                        RFCSgridView.Columns["InfoDesvirtuaron"].Visible = false;
                        RFCSgridView.Columns["InfoDefinitivo"].Visible = false;
                        RFCSgridView.Columns["FechaSATpresunto"].Visible = false;
                        RFCSgridView.Columns["FechaDOFpresunto"].Visible = false;
                        RFCSgridView.Columns["FechaSATdesvirtuaron"].Visible = false;
                        RFCSgridView.Columns["FechaDOFdesvirtuaron"].Visible = false;
                        RFCSgridView.Columns["FechaSATdefinitivo"].Visible = false;
                        RFCSgridView.Columns["FechaDOFdefinitivo"].Visible = false;

                        FacturasgridView.Columns["Marcar"].Visible = false;
                        FacturasgridView.Columns["NUM_DOC"].Visible = false;
                        FacturasgridView.Columns["FechaTimbradoSAT"].Visible = false;
                        FacturasgridView.Columns["RFC"].Visible = false;
                        FacturasgridView.Columns["RazonSocialEmisorSAT"].Visible = false;
                        FacturasgridView.Columns["DescuentoSAT"].Visible = false;

                        FacturasgridView.Columns["IsAuditaNet"].Visible = false;
                        FacturasgridView.Columns["IsGuardata"].Visible = false;
                        FacturasgridView.Columns["VersionSAT"].Visible = false;
                        FacturasgridView.Columns["FormaDePagoSAT"].Visible = false;
                        FacturasgridView.Columns["MetodoDePagoSAT"].Visible = false;

                        RFCSgridView.ShowPrintPreview();

                        RFCSgridView.Columns["Marcar"].Visible = true;
                        RFCSgridView.Columns["ID"].Visible = true;
                        RFCSgridView.Columns["Origen"].Visible = true;
                        RFCSgridView.Columns["Adjuntos"].Visible = true;
                        RFCSgridView.Columns["EstatusInvestigacion"].Visible = true;
                        RFCSgridView.Columns["InfoSATpresunto"].Visible = true;
                        RFCSgridView.Columns["InfoDOFpresunto"].Visible = true;
                        RFCSgridView.Columns["InfoDesvirtuaron"].Visible = true;
                        RFCSgridView.Columns["InfoDefinitivo"].Visible = true;
                        RFCSgridView.Columns["FechaSATpresunto"].Visible = true;
                        RFCSgridView.Columns["FechaDOFpresunto"].Visible = true;
                        RFCSgridView.Columns["FechaSATdesvirtuaron"].Visible = true;
                        RFCSgridView.Columns["FechaDOFdesvirtuaron"].Visible = true;
                        RFCSgridView.Columns["FechaSATdefinitivo"].Visible = true;
                        RFCSgridView.Columns["FechaDOFdefinitivo"].Visible = true;

                        FacturasgridView.Columns["Marcar"].Visible = true;
                        FacturasgridView.Columns["NUM_DOC"].Visible = true;
                        FacturasgridView.Columns["FechaTimbradoSAT"].Visible = true;
                        FacturasgridView.Columns["RFC"].Visible = true;
                        FacturasgridView.Columns["RazonSocialEmisorSAT"].Visible = true;
                        FacturasgridView.Columns["DescuentoSAT"].Visible = true;

                        FacturasgridView.Columns["IsAuditaNet"].Visible = true;
                        FacturasgridView.Columns["IsGuardata"].Visible = true;
                        FacturasgridView.Columns["VersionSAT"].Visible = true;
                        FacturasgridView.Columns["FormaDePagoSAT"].Visible = true;
                        FacturasgridView.Columns["MetodoDePagoSAT"].Visible = true;

                        RFCSgridView.Columns["Marcar"].VisibleIndex = 0;
                        RFCSgridView.Columns["ID"].VisibleIndex = 3;
                        RFCSgridView.Columns["Origen"].VisibleIndex = 1;
                        RFCSgridView.Columns["Adjuntos"].VisibleIndex = 2;
                        RFCSgridView.Columns["RFC"].VisibleIndex = 4;
                        RFCSgridView.Columns["RazonSocial"].VisibleIndex = 5;
                        RFCSgridView.Columns["EstatusInvestigacion"].VisibleIndex = 6;
                        RFCSgridView.Columns["Tipo"].VisibleIndex = 7;

                        FacturasgridView.Columns["Marcar"].VisibleIndex = 0;
                        FacturasgridView.Columns["NUM_DOC"].VisibleIndex = 1;
                    }
                }

                #endregion RFC
            }
            catch (System.Exception ex)
            {
                throw new System.Exception("VisualizarButton: " + ex.Message);
            }
        }

    }
}
