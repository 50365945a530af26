' Partial Windows Forms class for an import screen: it declares the check-box and layout controls
' and the private state fields, builds the controls through InitializeComponent in the
' constructor, and releases the designer's component container on disposal.
Imports System.Xml.Serialization
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.LogicLayer
Imports LORVAVEX.MINETRA.LogicLayer.Functions
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.cfdv3_3
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer

Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class GuardataImportForm2
    Inherits WinForms.eBookGeneralRibbonForm

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods of this class attach to these controls' events with Handles clauses.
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
    ''' Dim at class level makes this field private; it stays Nothing until assigned, so any read
    ''' must allow for that.
    ''' </summary>
    Dim m_DataSource As DataTable = Nothing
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
    ''' Unlike the other object fields, this one is created with each form instance, so it is not
    ''' Nothing unless reassigned.
    ''' </summary>
    Private comprobante33 As New Facturak.EntityObjects.cfdv3_3.Comprobante
    Private ComplementoComercioExterior As List(Of CLS_ComercioExteriorInfo)
    Private NewPATH As String
    Private ServerConfigInfo As CLS_ExternalTable_InfoServerConfig
    Private BindingFieldsInfo As CLS_ExternalTable_InfoBindingFields
    ''' <summary>
    ''' Both flags start False and stay so until code sets them.
    ''' </summary>
    Private AllowFindXmlInDB As Boolean = False
    Private EmpresasProjectsConfig As List(Of DbImportConfigForm.EmpresaProjectConfig)
    Private IsMisatix As Boolean = False

    ''' <summary>
    ''' InitializeComponent must run here before any declared control is used, because it creates
    ''' and lays them out.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base disposal run even if disposing the container throws.
        Try
            ' Managed components are released only on an explicit Dispose call, not during
            ' finalization, and only if the container was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
