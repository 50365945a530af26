' Declares the state and designer-managed members of a ribbon form, along with its constructor and
' disposal. The fields hold configuration and company info, several book datasets, a comprobante
' object, and lists of XML entries and dates, none of which the shown code fills. Two
' BackgroundWorker fields and the grid and bar items are WithEvents designer controls. The
' constructor must run InitializeComponent before any control is used.
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Enumerables
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraSplashScreen
Imports System.Xml.Serialization
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core

Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ComprobanteImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Variables"

    ''' <summary>
    ''' Starts as Nothing, so any reader must handle the unassigned case.
    ''' </summary>
    Private m_DataSource As DataTable = Nothing
    Private generalConfigBAL As CLS_GeneralConfigBAL
    Private generalConfigInfo As CLS_GeneralConfigInfo
    Private ClientsDataset As CLS_BookDataset
    Private SuppliersDataset As CLS_BookDataset
    Private TrabajadorDataset As CLS_BookDataset
    Private ProductDataset As CLS_BookDataset
    Private SupplierProductDataset As CLS_BookDataset
    Private TrabajadorProductDataset As CLS_BookDataset
    Private CompanyInfo As CLS_CompaniaInfo
    ''' <summary>
    ''' Built eagerly with New when the form is constructed, unlike the other object fields, which
    ''' stay Nothing until assigned.
    ''' </summary>
    Private comprobante33 As New Facturak.EntityObjects.cfdv3_3.Comprobante
    Private ComplementoComercioExterior As List(Of CLS_ComercioExteriorInfo)
    Private gTiposDocumentosBAL As CLS_gTipoDocumentoBAL
    Private dsTiposDocumentos As CLS_BookDataset = Nothing
    Private gConfiguracionWSBAL As CLS_gConfiguracionWS_BAL
#End Region
#Region "Properties"
    Private CancelImport As Boolean = False
#End Region
#Region "Métodos Privados"
    Private PathLog As String = "Logs"
    Private FileLog As String = "LogLANTERO"

    Private Const FileName As String = "MonitorWebServiceLantero.xml"
    Private ErrorQuery As List(Of Date)
    Private XMLALEN As List(Of ListaXML)
    ''' <summary>
    ''' Holds several ListaXML lists, each of the same element type as XMLALEN.
    ''' </summary>
    Private ListXMLALEN As List(Of List(Of ListaXML))
    Private maxInsert As Integer = 0

    Private MessagePercentage As String = "0%"

#End Region
#Region "Properties"

#Region "Public Properties"


#End Region

#End Region

    ''' <summary>
    ''' InitializeComponent creates and wires the designer controls, so the WithEvents fields stay
    ''' Nothing until it runs.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block runs MyBase.Dispose even if disposing the components throws.
        Try
            ' The components are released only on an explicit Dispose (disposing True), and only
            ' when the designer created a container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ImportDayBarButtonItem As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' WithEvents attaches any Handles clauses to this worker, and assigning a new instance moves
    ''' those handlers to it.
    ''' </summary>
    Friend WithEvents WSBackgroundWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents TryBackgroundWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents UUIDGridColumn As DevExpress.XtraGrid.Columns.GridColumn

End Class
End Namespace
