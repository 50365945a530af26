' Shows grouping records in a grid and lets the user attach a Crystal Reports .rpt file to the
' focused grouping. On load the grid is filled from the list supplied through AgrupacionesInfo, or
' from the business layer when none was supplied, and all groups are expanded. Clicking the grid's
' button editor opens a file dialog. It stores the file bytes as an attachment keyed by
' "GuardataRPT" and the focused row's Id, writes the file name onto the grouping, saves it and
' reloads the grid.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer


Namespace Forms
Public Class PrintFormatAssignForm

    Public Property AgrupacionesInfo As List(Of CLS_AgrupacionesInfo)
        Set(value As List(Of CLS_AgrupacionesInfo))
            m_AgrupacionesInfo = value
        End Set
        Get
            Return m_AgrupacionesInfo
        End Get
    End Property
    ''' <summary>
    ''' When left Nothing, LoadData reads the groupings from CLS_AgrupacionesBAL instead.
    ''' </summary>
    Private m_AgrupacionesInfo As List(Of CLS_AgrupacionesInfo)


    Private Sub PrintFormatAssignForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        FormNameBarStaticItem.Caption = Name
        LoadData()
    End Sub

    Private Sub RepositoryItemButtonEdit1_Click(sender As Object, e As EventArgs) Handles RepositoryItemButtonEdit1.Click
        SetRPTSource()
    End Sub

    ''' <summary>
    ''' Cargar datos en grid de agrupaciones
    ''' </summary>
    Private Sub LoadData()

        Dim objBalDatos As New CLS_AgrupacionesBAL

        ' A list assigned before the form loads takes precedence over the business layer.
        If (m_AgrupacionesInfo IsNot Nothing) Then
            GridControl1.DataSource = m_AgrupacionesInfo
        Else
            Dim objListaDatos = objBalDatos.GetEntityObjects()
            GridControl1.DataSource = objBalDatos.GetEntityObjects()
        End If

        GridView1.ExpandAllGroups()

    End Sub

    Private Sub SetRPTSource()
        Dim fileName As String = CLS_FileAccess.PerformOpenFileDialog("Buscar archivo", "Archivo Crystal Reports (*.rpt)|*.rpt", "rpt")

        Dim objAgrupacionesBAL As New CLS_AgrupacionesBAL

        ' An empty name from the dialog leaves everything unchanged.
        If Not String.IsNullOrEmpty(fileName) Then
            Dim objFileAttachBAL As New CLS_FileAttach
            Dim objFileAttachInfo As CLS_FileAttachInfo = objFileAttachBAL.GetFileAttach("GuardataRPT", CInt(GridView1.GetFocusedRowCellValue(GridColumnId)), False)

            ' If GetFileAttach returns Nothing, nothing is saved and the grid is not reloaded.
            If objFileAttachInfo IsNot Nothing Then
                objFileAttachInfo.AttachDate = Now.Date
                objFileAttachInfo.IdSec = CInt(GridView1.GetFocusedRowCellValue(GridColumnId))
                objFileAttachInfo.ProgramSec = "GuardataRPT"
                objFileAttachInfo.FileName = fileName.Split("\"c).Last
                objFileAttachInfo.FileData = File.ReadAllBytes(fileName)
                objFileAttachInfo.ContentType = "RPT"

                ' An Id above zero means an attachment already exists for this grouping, and
                ' answering No keeps it untouched.
                If objFileAttachInfo.Id > 0 AndAlso
                    MessageBox.Show("Existe publicado previamente un archivo RPT, ¿Desea reemplazarlo?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    Return
                End If

                If objFileAttachInfo.Id > 0 Then
                    ' Only text before the first dot is kept, so "Report.v2.rpt" is stored as
                    ' "Report_n.rpt".
                    objFileAttachInfo.FileName = String.Format("{0}_n.rpt", objFileAttachInfo.FileName.Split("."c)(0))
                End If

                objFileAttachBAL.Save(objFileAttachInfo)

                Dim agrupacion As CLS_AgrupacionesInfo = DirectCast(GridView1.GetFocusedRow(), CLS_AgrupacionesInfo)
                ' The grouping gets the name chosen on disk, not the "_n" name stored on a
                ' replaced attachment.
                agrupacion.PrintFormaName = fileName.Split("\"c).Last

                objAgrupacionesBAL.Save(agrupacion)

                LoadData()
            End If
        End If

    End Sub


    Private Sub GridControl1_Click(sender As Object, e As EventArgs) Handles GridControl1.Click

    End Sub
End Class
End Namespace
