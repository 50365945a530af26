/*
 * A user control that shows, checks and reads the input fields for one download-center document
 * type, chosen by a string key that is parsed case-insensitively into eDocumentType. On load,
 * ShowCtrlsBydocumentKey hides every layout item and then shows only the ones that type uses: the
 * two date fields for the CFDI period types and the year field for the DIOT period type.
 * GetDownloadCenterTemplateFields first runs FormIsValid on the same key and only then builds a
 * CLS_DownloadCenterTemplateFields_Info from the editor values, returning null when validation
 * fails. The documentKey property is read only by the Load handler, while the public methods take
 * their own key argument. CleanControls empties all sixteen editors but leaves their visibility as
 * it is.
 */
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using SATProcessCore.EntityObjects.DownloadCenter;
using SATProcessCore.EntityObjects.Enums;
using DevExpress.XtraEditors.Repository;
using MinetraCore;

namespace SATProcessWinForm.Controls
{
    public partial class Ctrl_DownloadCenterTemplateFields : DevExpress.XtraEditors.XtraUserControl
    {
        /// <summary>
        /// Key read by the Load handler to decide which fields to show, so it must be set before
        /// the control first loads; after that, changing it does nothing unless
        /// ShowCtrlsBydocumentKey is called directly.
        /// </summary>
        public string documentKey { get; set; }

        public Ctrl_DownloadCenterTemplateFields()
        {
            InitializeComponent();
        }

        private void Ctrl_DownloadCenterTemplateFields_Load(object sender, EventArgs e)
        {
            try
            {
                // Any exception is shown in a warning box that names this handler instead of
                // propagating, so the control still loads with a bad key.
                ShowCtrlsBydocumentKey(documentKey);
            }
            catch (Exception ex)
            {
                MessageBox.Show("Ctrl_DownloadCenterTemplateFields_Load: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Valida que los campos sean correctos antes de procesar el formulario.
        /// Muestra un mensaje y regresa false en caso de fallo
        /// </summary>
        /// <returns></returns>
        public bool FormIsValid(string documentKey)
        {
            try
            {
                bool result = true;

                // A blank key gets its own message and returns false before parsing, so Enum.Parse
                // never sees null or whitespace.
                if (string.IsNullOrWhiteSpace(documentKey))
                {
                    MessageBox.Show("No se encontró la opción del tipo de documento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    return false;
                }

                // Parsing ignores case, so "dIOTporperiodo" selects DiotPorPeriodo. A name that
                // matches no member throws, and the catch below rewraps it, so callers get an
                // exception rather than false. A numeric string with no matching member parses but
                // falls to the default branch.
                eDocumentType eDocumentType = (eDocumentType)Enum.Parse(typeof(eDocumentType), documentKey, true);

                switch (eDocumentType)
                {
                    case eDocumentType.CFDIEmitidoPorPeriodo:
                    case eDocumentType.CFDIRecibidoPorPeriodo:

                        // An empty editor or a value equal to DateTime.MinValue both count as
                        // missing. Each failure focuses the editor concerned before showing the
                        // message, so the user lands on the field to correct.
                        if (FechaInicialDateEdit.EditValue == null || Convert.ToDateTime(FechaInicialDateEdit.EditValue) == DateTime.MinValue)
                        {
                            FechaInicialDateEdit.Focus();
                            MessageBox.Show("Debe seleccionar la fecha inicial.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                            return result = false;
                        }

                        if (FechaFinalDateEdit.EditValue == null || Convert.ToDateTime(FechaFinalDateEdit.EditValue) == DateTime.MinValue)
                        {
                            FechaFinalDateEdit.Focus();
                            MessageBox.Show("Debe seleccionar la fecha final.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                            return result = false;
                        }

                        // Equal dates pass; only a start strictly later than the end fails. For
                        // example, 2021-03-05 to 2021-03-05 is accepted.
                        if (Convert.ToDateTime(FechaInicialDateEdit.EditValue) > Convert.ToDateTime(FechaFinalDateEdit.EditValue))
                        {
                            FechaInicialDateEdit.Focus();
                            MessageBox.Show("La fecha inicial es mayor a la fecha final.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                            return result = false;
                        }
                        break;
                    case eDocumentType.DiotPorPeriodo:
                        // The text passes when its trimmed form holds only numbers separated by ";". For
                        // example, "2021;2022" and "2021" both pass.
                        var matchList = System.Text.RegularExpressions.Regex.IsMatch(EjercicioTextEdit.Text.Trim(), @"^\d+(\s*;\s*\d+)*\s*;?$");

                        // The pattern result was computed above, but the blank check runs first,
                        // so an empty field gets the "add the year" message instead of the
                        // numeric-only one. The pattern also accepts a trailing separator, as in
                        // "2021;", and rejects "2021,2022".
                        if (string.IsNullOrWhiteSpace(EjercicioTextEdit.Text))
                        {
                            EjercicioTextEdit.Focus();
                            MessageBox.Show("Debe agregar el ejercicio o año.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                            return result = false;
                        }

                        if (!matchList)
                        {
                            EjercicioTextEdit.Focus();
                            MessageBox.Show("Solo puede agregar datos numéricos. Si desea agregar mas de un año puede separar cada año "
                                            + "por medio del carácter “;”", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                            return result = false;
                        }

                        break;
                    // These types have no fields to check and return true.
                    case eDocumentType.RelacionDeDocumentosAConciliarPorPeriodo:
                    case eDocumentType.DocumentosAConciliarNoOrigenCFDIPorPeriodo:
                        result = true;
                        break;
                    case eDocumentType.CuentasAcreedorasDeudorasValidadasPorPeriodo:
                        break;
                    case eDocumentType.ReintegroPorConciliacion:
                        break;
                    case eDocumentType.DevolucionPorConciliacion:
                        break;
                    case eDocumentType.ListaDeDocumentosXEstatusDelDocumento:
                        break;
                    case eDocumentType.AutorizacionesYAnticipos:
                        break;
                    case eDocumentType.EdoCtaAntYAut:
                        break;
                    case eDocumentType.AuxiliarAnticipoNoAutorizado:
                        break;
                    case eDocumentType.AuxiliarGastoNoAutorizado:
                        break;
                    case eDocumentType.SolicitudesCFDI:
                        break;
                            
                    // Types not listed fail validation without showing any message, so the caller
                    // only sees false.
                    default:
                        result = false;
                        break;
                }
                return result;
            }
            catch (Exception ex)
            {
                // Callers receive a plain Exception whose message starts with "FormIsValid:"
                // followed by the original message.
                throw new Exception("FormIsValid:" + ex.Message);
            }
        }

        public void ShowCtrlsBydocumentKey(string documentKey)
        {
            try
            {
                // Hiding everything first resets items left visible by an earlier key, so only the
                // current type's fields remain; a blank key returns with all of them hidden.
                LayoutVisibility(DevExpress.XtraLayout.Utils.LayoutVisibility.Never);

                if (string.IsNullOrWhiteSpace(documentKey))
                    return;

                // An unknown key throws here and ends in the message box below, leaving every
                // field hidden.
                eDocumentType eDocumentType = (eDocumentType)Enum.Parse(typeof(eDocumentType), documentKey, true);

                switch (eDocumentType)
                {
                    case eDocumentType.CFDIEmitidoPorPeriodo:
                    case eDocumentType.CFDIRecibidoPorPeriodo:
                        FechaInicialLayoutCI.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always;
                        FechaFinalLayoutCI.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always;

                        break;
                    case eDocumentType.DiotPorPeriodo:
                        EjercicioLayoutCI.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always;
                        break;
                    case eDocumentType.RelacionDeDocumentosAConciliarPorPeriodo:
                    case eDocumentType.DocumentosAConciliarNoOrigenCFDIPorPeriodo:
                        LayoutVisibility(DevExpress.XtraLayout.Utils.LayoutVisibility.Never);
                        break;
                    // These types need no input, so all fields stay hidden from the reset above.
                    case eDocumentType.CuentasAcreedorasDeudorasValidadasPorPeriodo:
                        break;
                    case eDocumentType.ReintegroPorConciliacion:
                        break;
                    case eDocumentType.DevolucionPorConciliacion:
                        break;
                    case eDocumentType.ListaDeDocumentosXEstatusDelDocumento:
                        break;
                    case eDocumentType.AutorizacionesYAnticipos:
                        break;
                    case eDocumentType.EdoCtaAntYAut:
                        break;
                    case eDocumentType.AuxiliarAnticipoNoAutorizado:
                        break;
                    case eDocumentType.AuxiliarGastoNoAutorizado:
                        break;
                    case eDocumentType.SolicitudesCFDI:
                        break;
                    default:
                        LayoutVisibility(DevExpress.XtraLayout.Utils.LayoutVisibility.Never);
                        break;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("ShowCtrlsBydocumentKey:" + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        /// <summary>
        /// Cambia la visibilidad de todos los controles simultáneamente
        /// </summary>
        /// <param name="value"></param>
        public void LayoutVisibility(DevExpress.XtraLayout.Utils.LayoutVisibility value)
        {
            // Sets each of the sixteen layout items in turn; a field added in the designer must
            // also be added here, or a reset to Never will leave it showing.
            FechaInicialLayoutCI.Visibility = value;
            FechaFinalLayoutCI.Visibility = value;
            TipoComprobanteLayoutCI.Visibility = value;
            EstatusLayoutCI.Visibility = value;
            EjercicioLayoutCI.Visibility = value;
            MesInicioLayoutCI.Visibility = value;
            MesFinalLayoutCI.Visibility = value;
            MotivoLayoutCI.Visibility = value;
            TipoArchivoLayoutCI.Visibility = value;
            ConsultaFacturaLayoutCI.Visibility = value;
            PeriodicidadLayoutCI.Visibility = value;
            PeriodoLayoutCI.Visibility = value;
            TipoSolicitudLayoutCI.Visibility = value;
            MostrarSolicitudLayoutCI.Visibility = value;
            TipoDocumentoLayoutCI.Visibility = value;
            TipoComplementoLayoutCI.Visibility = value;
        }

        public CLS_DownloadCenterTemplateFields_Info GetDownloadCenterTemplateFields(string documentKey)
        {
            try
            {
                // FormIsValid shows its own messages, so null is returned here without another
                // one. An invalid key throws inside FormIsValid, and the rewrap below turns the
                // message into "GetDownloadCenterTemplateFields:FormIsValid:…".
                if (!FormIsValid(documentKey))
                    return null;

                CLS_DownloadCenterTemplateFields_Info downloadCenterTemplateFields = new CLS_DownloadCenterTemplateFields_Info();
                // Parsing the same key again cannot fail, because FormIsValid has already parsed
                // it without throwing.
                eDocumentType eDocumentType = (eDocumentType)Enum.Parse(typeof(eDocumentType), documentKey, true);

                switch (eDocumentType)
                {
                    case eDocumentType.CFDIEmitidoPorPeriodo:
                    case eDocumentType.CFDIRecibidoPorPeriodo:
                        DateTime FechaInicialFirst = Convert.ToDateTime(FechaInicialDateEdit.EditValue);
                        DateTime FechaFinalFirst = Convert.ToDateTime(FechaFinalDateEdit.EditValue);
                        // The start is moved back to midnight and the end forward to the last
                        // second of its day, so the whole last day is covered. For example, a
                        // start of 2021-03-05 14:20 becomes 2021-03-05 00:00:00, and an end of
                        // 2021-03-10 08:00 becomes 2021-03-10 23:59:59.
                        downloadCenterTemplateFields.FechaInicial = new DateTime(FechaInicialFirst.Year, FechaInicialFirst.Month, FechaInicialFirst.Day, 0, 0, 0);
                        downloadCenterTemplateFields.FechaFinal = new DateTime(FechaFinalFirst.Year, FechaFinalFirst.Month, FechaFinalFirst.Day, 23, 59, 59);
                        break;
                    case eDocumentType.DiotPorPeriodo:
                        // For this type no value is copied into the returned object, which keeps
                        // its default values; this branch only makes the year item visible.
                        EjercicioLayoutCI.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always;
                        break;
                    case eDocumentType.RelacionDeDocumentosAConciliarPorPeriodo:
                    case eDocumentType.DocumentosAConciliarNoOrigenCFDIPorPeriodo:
                        // These types return a new info object with default values and leave every
                        // field hidden.
                        LayoutVisibility(DevExpress.XtraLayout.Utils.LayoutVisibility.Never);
                        break;
                    case eDocumentType.CuentasAcreedorasDeudorasValidadasPorPeriodo:
                        break;
                    case eDocumentType.ReintegroPorConciliacion:
                        break;
                    case eDocumentType.DevolucionPorConciliacion:
                        break;
                    case eDocumentType.ListaDeDocumentosXEstatusDelDocumento:
                        break;
                    case eDocumentType.AutorizacionesYAnticipos:
                        break;
                    case eDocumentType.EdoCtaAntYAut:
                        break;
                    case eDocumentType.AuxiliarAnticipoNoAutorizado:
                        break;
                    case eDocumentType.AuxiliarGastoNoAutorizado:
                        break;
                    case eDocumentType.SolicitudesCFDI:
                        break;
                    default:
                        downloadCenterTemplateFields = null;
                        break;
                }
                return downloadCenterTemplateFields;
            }
            catch (Exception ex)
            {
                throw new Exception("GetDownloadCenterTemplateFields:" + ex.Message);
            }
        }

        public void CleanControls()
        {
            try
            {
                // Only values are cleared, and visibility stays as it was. After this, the date
                // editors are null, so a CFDI period type fails validation until new dates are
                // picked.
                FechaFinalDateEdit.EditValue = null;
                FechaInicialDateEdit.EditValue = null;
                TipoComprobanteButtonEdit.EditValue = null;
                EstatusButtonEdit.EditValue = null;
                EjercicioTextEdit.EditValue = null;
                MesInicioButtonEdit.EditValue = null;
                MesFinalButtonEdit.EditValue = null;
                MotivoButtonEdit.EditValue = null;
                TipoArchivoButtonEdit.EditValue = null;
                ConsultaFacturaButtonEdit.EditValue = null;
                PeriodicidadButtonEdit.EditValue = null;
                PeriodoButtonEdit.EditValue = null;
                TipoSolicitudButtonEdit.EditValue = null;
                MostrarSolicitudButtonEdit.EditValue = null;
                TipoDocumentoButtonEdit.EditValue = null;
                TipoComplementoButtonEdit.EditValue = null;
            }
            catch (Exception ex)
            {
                // Callers receive a plain Exception whose message starts with "CleanControls:".
                throw new Exception("CleanControls:" + ex.Message);
            }
        }
    }
}
