' Lists a fixed menu of option names in the grid and runs the option whose row is focused when the
' start button is clicked. Load builds the table; the click handler reads the focused row's
' "Parametro" code and passes it to ExecuteOption, which hands it to CLS_MenuOption with this form
' as parent. The bEnableEvents flag stops a second option from starting while one runs.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Classes

Namespace Forms
Public Class xSYSALIX220010


    Private Sub xSYSALIX220010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            GridControl1.DataSource = CreateSourceTable()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub StartBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles StartBarButtonItem.ItemClick
        Try
            Dim selectedRow = GridView1.GetFocusedDataRow
            If Not selectedRow Is Nothing Then
                ' The code is read from the grid's display text, not from the DataRow; an empty
                ' code runs nothing.
                Dim OptionParameter As String = GridView1.GetFocusedRowCellDisplayText("Parametro")
                If Not String.IsNullOrEmpty(OptionParameter) Then ExecuteOption(OptionParameter)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub
#Region "Funciones"
    Private Function CreateSourceTable() As DataTable
        Try

            Dim ReturnTable As New DataTable
            Dim Column As DataColumn

            Column = New DataColumn("Nombre")
            ReturnTable.Columns.Add(Column)

            Column = New DataColumn("Parametro")
            ReturnTable.Columns.Add(Column)

            ' The two arrays are paired by index, so "Bitacora" (index 2) gets "GAJ". arrParams
            ' must be at least as long as arrNames, or arrParams(Counter) throws.
            Dim arrNames As String() = New String() {"Importar xml", "Comprobantes importados", "Bitacora", "Resumen anual", "Configuracion general", "Configuracion de empresas", "Catalogo de agrupaciones", "CHK", "LLenar books adicionales", "Verificar gMaestra-Recibonet", "Grupos de comprobantes"}
            Dim arrParams As String() = New String() {"GAB", "GAD", "GAJ", "GAK", "GAI", "GAC", "GAE", "GAA", "GAR", "GAS", "GAT"}
            Dim Counter As Integer = 0
            For Each DescriptionOption As String In arrNames
                Dim Row As DataRow
                Row = ReturnTable.NewRow
                Row(0) = DescriptionOption
                Row(1) = arrParams(Counter)
                Counter += 1
                ReturnTable.Rows.Add(Row)
            Next

            Return ReturnTable
        Catch ex As Exception
            ' Only the message is kept; Load shows it in a message box.
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

#Region "Procedimientos"
    ''' <summary>
    ''' Ejecuta la funcion que se selecciona dentro de la cinta
    ''' </summary>
    ''' <param name="OptionName">Nombre de la opcion a ejecutar</param>
    Private Sub ExecuteOption(ByVal OptionName As String)
        ' When the flag is already False, the request is ignored with no message.
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                Dim OptionToExecute As New CLS_MenuOption(OptionName)
                OptionToExecute.ParentForm = Me
                OptionToExecute.PerformOption()
            Catch ex As Exception
                MessageBox.Show(String.Format("{0}", ex.Message))
            Finally
                ' The Finally block resets the message, the flag and the cursor even when the
                ' option throws, so the menu stays usable.
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

#End Region

End Class
End Namespace
