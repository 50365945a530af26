' Declares the state of a designer-generated partial form built on eBookGeneralRibbonForm. It
' holds WithEvents fields for ribbon buttons, ribbon page groups, a ribbon page category, grid
' columns, repository editors and a label. It also holds private fields for a list of
' CLS_gMaestraInfo, a CLS_gMaestraBAL instance, a check-mark selection helper, a permissions
' object, a session number, a connection string and two flags.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.BussinessLayer
Imports System.ComponentModel
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns

Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class GuardataImportForm
    Inherits MINETRA.WinForms.eBookGeneralRibbonForm

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each WithEvents field is backed by a property, so assigning a new control moves any
    ''' Handles-clause handlers from the old instance to the new one, and assigning Nothing leaves
    ''' them unattached.
    ''' </summary>
    Friend WithEvents CtrL_GeneralAgrupaciones1 As CTRL_GeneralAgrupaciones
    Friend WithEvents ShowCancelledBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents MessageGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' A repository item is a DevExpress editor definition that grid columns can reference, so one
    ''' instance can serve every cell of a column instead of one editor per row.
    ''' </summary>
    Friend WithEvents RepositoryItemMemoEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit
    Friend WithEvents IsValidGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RibbonPageGroup5 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ShowInfoBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents IsValidRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents RibbonPageGroup3 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup4 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ValidateBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents CancelarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents TipoNominaGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents PeriodicidadGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FechaPagoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents PolizaGeneradaGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents PolizaGeneradaRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents DesmarcarPolizaBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents CrearGruposBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup6 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents GruposBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageCategory1 As DevExpress.XtraBars.Ribbon.RibbonPageCategory
    Friend WithEvents DescargarAcuseCanceladoBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents VerAcuseCanceladoBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ValidarVsSATBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents FechaEmisionGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ISHImporteGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ISHPorcentajeGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents OrigenLabelControl As DevExpress.XtraEditors.LabelControl

    Friend WithEvents VersionGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FormaDePagoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents MetodoDePagoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ExportarZalbenobarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents MontoPagoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents TrabajadoresZalbenobarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents DescuentoGridColumn As DevExpress.XtraGrid.Columns.GridColumn

    ''' <summary>
    ''' Starts as Nothing, so any code that reads it before a list is assigned gets a null
    ''' reference.
    ''' </summary>
    Dim m_gMaestraList As List(Of CLS_gMaestraInfo)
    Dim m_gMaestraBAL As CLS_gMaestraBAL
    ''' <summary>
    ''' Dim inside a class declares a Private field, yet WithEvents still lets methods of this class
    ''' handle its events through Handles clauses.
    ''' </summary>
    Dim WithEvents TempGridCheckMarksSelection As MINETRA.WinForms.Common.GridCheckMarksSelection

    ''' <summary>
    ''' Starts as False until assigned.
    ''' </summary>
    Dim lPrimera As Boolean
    Dim GuardataPermissions As CLS_PERMISOS
    ''' <summary>
    ''' Starts at 0 until assigned.
    ''' </summary>
    Private M_SessionId As Integer
    ''' <summary>
    ''' Starts as Nothing rather than an empty string until assigned.
    ''' </summary>
    Private M_stringConexionSINF As String
    ''' <summary>
    ''' Starts as False, so cancelled state reads as not visible until something sets it.
    ''' </summary>
    Private m_IsCancelledVisible As Boolean

End Class
End Namespace
