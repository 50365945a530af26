' Declares part of a Windows Forms ribbon form: DevExpress check-box and layout-item fields,
' private fields for configuration, company data, several book datasets and a foreign-trade
' complement list, a constructor, and a Dispose override. The constructor builds the designer UI
' through InitializeComponent. Dispose frees the designer's component container before handing off
' to the base form.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Constants
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports System.ComponentModel
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.GDSelsania.Core
Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class BulkXmlImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring these controls WithEvents lets Handles clauses in the class bind to their events.
    ''' </summary>
    Friend WithEvents ProdTrabajadorCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ProdProveedorCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ProductoCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents TrabajadorCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ProveedorCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ClienteCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlItem9 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ChkEValidaEstatusSAT As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControlItem11 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem3 As DevExpress.XtraLayout.EmptySpaceItem

    ''' <summary>
    ''' This field starts as Nothing, so any reader has to allow for the unset case.
    ''' </summary>
    Private m_DataSource As DataTable = Nothing


    Dim generalConfigBAL As CLS_GeneralConfigBAL
    Dim generalConfigInfo As CLS_GeneralConfigInfo
    ''' <summary>
    ''' Each CLS_BookDataset is held in its own field rather than in a shared collection.
    ''' </summary>
    Private ClientsDataset As CLS_BookDataset
    Private SuppliersDataset As CLS_BookDataset
    Private TrabajadorDataset As CLS_BookDataset
    Private ProductDataset As CLS_BookDataset
    Private SupplierProductDataset As CLS_BookDataset
    Private TrabajadorProductDataset As CLS_BookDataset
    Private CompanyInfo As CLS_CompaniaInfo
    Private ComplementoComercioExterior As List(Of CLS_ComercioExteriorInfo)

    ''' <summary>
    ''' This flag stays False unless it is assigned after construction.
    ''' </summary>
    Private IsMisatix As Boolean = False

    ''' <summary>
    ''' InitializeComponent creates the controls and fills the components container that Dispose
    ''' later releases.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form's Dispose run even if disposing the container
        ' throws.
        Try
            ' The container is disposed only on an explicit dispose, and only when the designer
            ' created it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
