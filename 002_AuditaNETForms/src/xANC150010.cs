/*
 * Lets the user pick a month and year and applies them to every record in gMaestraInfoList. On
 * load the editors are prefilled from the first record; on accept the input is validated, each
 * record gets the chosen month and year and is saved through gMaestraBal, and a log entry is
 * written for each save that returns more than zero. The caller must set gMaestraInfoList and
 * gMaestraBal, and the satellite properties choose which log is written. The inherited bStart and
 * bEnableEvents flags keep the handlers from running again while one is at work.
 */
using System;
using System.Windows.Forms;
using LORVAVEX.EVRERA.DataAccess;
using System.Collections.Generic;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;

using AuditaNET.Classes;

namespace AuditaNET.Forms
{
    public partial class xANC150010 : eBookGeneralRibbonForm
    {
        public xANC150010()
        {
            InitializeComponent();
        }

        public List<CLS_gMaestraInfo> gMaestraInfoList { get; set; }
        
        public CLS_gMaestraBAL gMaestraBal { get; set; }
        
        public xANC110012.SatelliteType CurrentSatellite { get; set; }
        public xANC110010_MISATIX.SatelliteType CurrentSatellite_Misatix { get; set; }

        /// <summary>
        /// Reports bad input by throwing rather than returning false, so it only ever returns true.
        /// The message reaches the user through the catch in AceptSimpleButton_Click, with focus
        /// already on the editor at fault for the month and year checks.
        /// </summary>
        private bool FormIsValid()
        {
            if(String.IsNullOrEmpty(MonthComboBoxEdit.EditValue.ToString()))
            {
                MonthComboBoxEdit.Focus();
                throw new Exception("Debe establecer un mes.");
            }
            if(String.IsNullOrEmpty(AnioSpinEdit.EditValue.ToString()))
            {
                AnioSpinEdit.Focus();
                throw new Exception("Debe establecer un año");
            }
            // Years before 2011 are rejected: 2010 fails here, while 2011 passes.
            if (Convert.ToInt32(AnioSpinEdit.EditValue) < 2011)
            {
                throw new Exception("Debeestablecer un año igual o superior al 2011");
            }
            return true;
        }

        /// <summary>
        /// Prefills the editors only when the list holds at least one record, and reads only the
        /// first one. Both flags are cleared while it works and set back to true in finally, even
        /// after an exception has been shown.
        /// </summary>
        private void xANC150010_Load(object sender, EventArgs e)
        {
            if(bStart == true)
            {
                bStart = !bStart;
                if(bEnableEvents == true)
                {
                    bEnableEvents = !bEnableEvents;
                    try
                    {
                        FormNameBarStaticItem.Caption = Name;
                        if(gMaestraInfoList != null)
                            if(gMaestraInfoList.Count > 0)
                            {
                                MonthComboBoxEdit.SelectedItem = gMaestraInfoList[0].Mes;
                                AnioSpinEdit.EditValue = gMaestraInfoList[0].Año;
                            }
                    }
                    catch (Exception ex)
                    {
                        MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                    finally
                    {
                        bStart = true;
                        bEnableEvents = true;
                    }
                }
            }
        }

        private void CancelSimpleButton_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void AceptSimpleButton_Click(object sender, EventArgs e)
        {
            // While bEnableEvents is false the click is ignored, so a second click during the save
            // loop does nothing.
            if(bEnableEvents == true)
            {
                bEnableEvents = !bEnableEvents;
                Cursor = Cursors.WaitCursor;
                try
                {
                    if(FormIsValid() == true)
                        if(gMaestraInfoList != null)
                        {
                            if(gMaestraInfoList.Count > 0)
                            {
                                // Every record receives the same month and year. A Save result of
                                // zero or less skips logging for that record but the loop goes on,
                                // while an exception stops the loop with the earlier records
                                // already saved.
                                foreach(var item in gMaestraInfoList)
                                {
                                    item.Mes = MonthComboBoxEdit.SelectedItem.ToString();
                                    item.Año = Convert.ToInt32(AnioSpinEdit.EditValue);

                                    if(gMaestraBal.Save(item) > 0)                                               
                                        if (CurrentSatellite == xANC110012.SatelliteType.AuditaNET || CurrentSatellite_Misatix == xANC110010_MISATIX.SatelliteType.AuditaNET)
                                            CLS_Bitacora_BAL.pushBitacoraSAT("Cambiar de mes o año", item.Serie + item.Folio + ".xml", "ID: " + item.ID + ",  Archivo " + item.Serie + item.Folio + ".xml ",
                                                                             0, "Actualizado OK", item.Origen, "");
                                        else
                                            CLS_BitacoraBAL.PushBitacora("Cambiar de mes o año", item.Serie + item.Folio + ".xml", "ID: " + item.ID + ",  Archivo " + item.Serie + item.Folio + ".xml ",
                                                                     0, "Actualizado OK", item.Origen, "");
                                }
                                
                                // Reached only for a non-empty list, so a null or empty list
                                // leaves the form open with nothing saved.
                                Close();
                            }
                        }                        
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }
    }
}
