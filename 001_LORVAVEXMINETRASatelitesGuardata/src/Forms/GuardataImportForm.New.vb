' Holds the import form's working state: two data tables, a list of new column names and the
' chosen source, which starts as "Clientes". The constructor builds the designer controls, and
' Dispose releases the designer components before the base form.
Imports System.Data.Common
Imports System.Xml.Serialization

Imports LORVAVEX.MINETRA.Common
Imports LORVAVEX.MINETRA.Common.Enums
Imports LORVAVEX.MINETRA.Satelites.Guardata.Forms.SYSALIXAuxiliar013

Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports DevExpress.XtraCharts
Imports DevExpress.XtraGrid
Imports DevExpress.XtraPivotGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.BandedGrid

Imports Procnasa.XML.Nomina.v1_2

Imports CrystalDecisions
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine

Namespace Forms
Partial Public Class GuardataImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Requerido por el Diseñador de Windows Forms

    Private dtImpuestos As Object = New DataTable
    ''' <summary>
    ''' Both tables are declared As Object, so DataTable members used through them need a cast or
    ''' late binding.
    ''' </summary>
    Private dtFacturasImpuestos As Object = New DataTable

    Private columnasNuevas As New List(Of String)
    Private OrigenSeleccionado As String = "Clientes".Trim

    ''' <summary>
    ''' InitializeComponent must run before any control on the form is touched.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar reemplazos de Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit Dispose, not during finalization.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Finally runs the base Dispose even if releasing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
