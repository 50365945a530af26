' Declares the fields of one part of a partial form class built on the eBook ribbon form base. The
' first group holds the designer's check, lookup, label, split-container and layout controls. The
' second holds the state the form keeps between calls: book datasets, company and configuration
' objects, a background callback with a loading splash, and the multi-company connection, log and
' file-grouping fields. No member here assigns a value, so every field starts at its type's
' default (Nothing, False or zero) until other code of the class sets it.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Guardata.Classes
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Multiempresa
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.EVRERA.Controls

Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ComprobanteImportForm2
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets the class bind handlers with Handles clauses. Assigning a new instance to
    ''' one of these fields moves those handlers onto it, so the designer's assignments must run
    ''' before events are expected.
    ''' </summary>
    Friend WithEvents ProveedorCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ClienteCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ChkEValidaEstatusSAT As DevExpress.XtraEditors.CheckEdit
    ''' <summary>
    ''' Empty space and layout items only position controls inside a LayoutControl and hold no data,
    ''' so changing them alters layout, not form state.
    ''' </summary>
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControlItem11 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SucursalLookUpEdit As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents EmpresasLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmpresaLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LayoutControlItem12 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ReporteBitacoraBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SplitContainerControl1 As DevExpress.XtraEditors.SplitContainerControl
    Friend WithEvents LayoutControl3 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup3 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControl2 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup2 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem10 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem9 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents GroupControl3 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents LayoutControl5 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup5 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents GroupControl2 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents LayoutControl4 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LayoutControlGroup4 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem15 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem3 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControlItem16 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem17 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem18 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem13 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem14 As DevExpress.XtraLayout.LayoutControlItem

    ''' <summary>
    ''' These fields are private, yet every partial part of the class shares them, because Visual
    ''' Basic merges partial declarations into one type.
    ''' </summary>
    Private m_DataSource As DataTable
    Private generalConfigBAL As CLS_GeneralConfigBAL
    Private generalConfigInfo As CLS_GeneralConfigInfo
    ''' <summary>
    ''' Six separate book datasets are held side by side, each Nothing until assigned, so code
    ''' reading one must not assume it was loaded.
    ''' </summary>
    Private ClientsDataset As CLS_BookDataset
    Private SuppliersDataset As CLS_BookDataset
    Private TrabajadorDataset As CLS_BookDataset
    Private ProductDataset As CLS_BookDataset
    Private SupplierProductDataset As CLS_BookDataset
    Private TrabajadorProductDataset As CLS_BookDataset
    Private CompanyInfo As CLS_CompaniaInfo
    Private ComplementoComercioExterior As List(Of CLS_ComercioExteriorInfo)
    Private CallBack As CLS_BackgroundCallBack
    Private LoadingSplash As CTRL_LoadingSplash
    ''' <summary>
    ''' The flag stays False until some code of the class assigns it.
    ''' </summary>
    Private IsNormal As Boolean

    'Multiempresa
    Private OriginalProjectId As Integer
    ''' <summary>
    ''' Both connection strings start as Nothing. Holding the original and the selected one in
    ''' separate fields keeps either from overwriting the other.
    ''' </summary>
    Private OriginalConnectionString As String
    Private SelectedConnectionString As String
    Private EmpresasProjectsConfig As List(Of CLS_gConfigMultiempresa_Info)
    Private BitacoraMultiempresaBAL As CLS_BitacoraMultiempresa_BAL
    Private OrganizeFiles As CLS_OrganizeFiles
    ''' <summary>
    ''' ListFiles is one flat list, while DictionaryFiles groups lists of FileInfo under string
    ''' keys. The default Dictionary comparer is case-sensitive, so keys that differ only in case
    ''' form separate groups.
    ''' </summary>
    Private ListFiles As List(Of IO.FileInfo)
    ''' <summary>
    ''' A Visual Basic Date is a System.DateTime, and an unset one equals DateTime.MinValue.
    ''' Subtracting InicioEjecucion from FinEjecucion gives a meaningful TimeSpan only after both
    ''' have been assigned.
    ''' </summary>
    Private InicioEjecucion As Date
    Private FinEjecucion As Date
    Private DictionaryFiles As Dictionary(Of String, List(Of IO.FileInfo))
End Class
End Namespace
