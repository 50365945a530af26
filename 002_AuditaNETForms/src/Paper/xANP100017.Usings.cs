// ///////////////////////////////////////////////////////////////////////////
// 
// Formulario: <xANP100017>: <Concentrado Anual del Rubro>
// 
// Descripción:
// 
//  <Formulario para visualizacion, modificacion y consulta de movimientos mensuales>
//  <Formulario que genera el concentrado anual de un rubro en especifico>
// 
// /////////////////////////////////////////////////////////////////////////
using System.Web;
using System.Runtime;
using System.ServiceModel;
using System.ServiceModel.Channels;
using ClosedXML.Excel;
using System.Windows.Forms;
using Microsoft.Office.Interop.Excel;
using DevExpress.XtraBars;
using LORVAVEX.MINETRA.WinForms;
using AuditaNET;


namespace AuditaNET.Forms.Paper
{
    public partial class xANP100017 : eBookGeneralRibbonForm
    {
    }
}
