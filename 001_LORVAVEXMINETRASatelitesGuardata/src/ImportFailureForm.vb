' Lists import failure records in a grid and lets the user delete the selected ones. Load builds
' an empty typed table in m_sourceTable and binds it to the grid. Shown then fills it from
' CLS_gImportFail_BAL.GetAll and splits each record's pipe-delimited Detail text into separate
' columns. The delete button sends the selected Mid values to the same business class and drops
' the confirmed rows from the bound table. A wait form covers both loading and deleting.
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer

Public NotInheritable Class ImportFailureForm
    Inherits eBookGeneralRibbonForm
    ''' <summary>
    ''' Grid source shared by all handlers: created in InitializeDataSource, filled in Shown,
    ''' trimmed by the delete handler.
    ''' </summary>
    Dim m_sourceTable As DataTable

    Private Sub ImportFailureForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try

            ' The form's own Name is shown in the status bar item.
            FormNameBarStaticItem.Caption = Name
            Call InitializeDataSource()

        Catch ex As Exception
            MessageBox.Show(String.Format("Error Loading Form" & vbNewLine & "{0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub


    Private Sub ImportFailureForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The manager is created without showing anything. It is disposed in Finally, whichever
        ' way the Try exits.
        Dim splashScreen As New SplashScreenManager(Me, GetType(WaitForm1), False, True)
        Try

            splashScreen.ShowWaitForm()
            splashScreen.SetWaitFormCaption("Information")
            splashScreen.SetWaitFormDescription("Loading...")
            ' Clearing first means a repeat load replaces the rows rather than adding to them.
            m_sourceTable.Rows.Clear()
            Dim dtResult As DataTable = (New CLS_gImportFail_BAL()).GetAll
            For Each row As DataRow In dtResult.Rows
                Dim NewRow As DataRow = m_sourceTable.NewRow
                ' Mid is an Integer column, so the text is converted on assignment. Non-numeric
                ' text throws, and the Catch then empties the whole table.
                NewRow("Mid") = row("MID").ToString
                NewRow("Year") = row("Year").ToString
                NewRow("Source") = row("Source").ToString
                NewRow("Register") = row("Register").ToString
                ' For example "M1|x|S9|Text|More" gives Mother M1, Serial S9, Description Text and
                ' Detail More. With fewer than five parts all five columns stay empty, and any
                ' parts after the fifth are dropped.
                Dim detail_parts = row("Detail").ToString.Split("|"c)
                If detail_parts.Length >= 5 Then
                    NewRow("Mother") = detail_parts(0)
                    ' ImportDate is a DateTime column. Text that cannot be converted leaves it
                    ' empty for this row only.
                    Dim importDate As DateTime
                    If DateTime.TryParse(detail_parts(1), importDate) Then NewRow("ImportDate") = importDate
                    NewRow("Serial") = detail_parts(2)
                    NewRow("Description") = detail_parts(3)
                    NewRow("Detail") = detail_parts(4)
                End If
                m_sourceTable.Rows.Add(NewRow)
            Next
            SetGridView.BestFitColumns()
        Catch ex As Exception
            ' Drops rows already added, so a failed load leaves an empty grid and not a partial
            ' one.
            m_sourceTable.Rows.Clear()
            If splashScreen.IsSplashFormVisible Then
                splashScreen.CloseWaitForm()
            End If
            MessageBox.Show(String.Format("Error Loading DataTable" & vbNewLine & "{0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            If splashScreen.IsSplashFormVisible Then
                splashScreen.CloseWaitForm()
            End If
            splashScreen.Dispose()
        End Try
    End Sub
    Private Sub DeleteButton_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SetDeleteButton.ItemClick
        ' bEnableEvents blocks re-entry while a delete runs. Finally restores it, including after
        ' the early Returns below.
        If bEnableEvents Then
            Me.bEnableEvents = False

            Dim SplashScreen As New SplashScreenManager(Me, GetType(WaitForm1), False, True)
            Try
                Dim ListIdx As New List(Of Integer)
                For Each row_idx As Integer In SetGridView.GetSelectedRows
                    ' Group rows carry no data row, so only real record handles are kept.
                    If Not SetGridView.IsGroupRow(row_idx) Then
                        ListIdx.Add(row_idx)
                    End If
                Next row_idx
                If ListIdx.Count <= 0 Then
                    MessageBox.Show("There is No Selected Rows", "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
                If MessageBox.Show("All Selected Rows Wiil Be Deleted. Are you sure?", "Warning", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
                    Return
                End If
                SplashScreen.ShowWaitForm()
                SplashScreen.SetWaitFormCaption("Information")
                SplashScreen.SetWaitFormDescription("Deleting...")
                Dim colSeleccionado As DataRowView
                Dim ImportFail As New CLS_gImportFail_BAL
                Dim result = String.Empty
                For Each ID In ListIdx
                    colSeleccionado = SetGridView.GetRow(ID)
                    ' Only Mid values whose Delete returned a positive count are collected, so a
                    ' failed delete leaves its row in the grid. Two successes with Mids 7 and 12
                    ' give "7, 12".
                    If ImportFail.Delete(CInt(colSeleccionado.Row("Mid")), Nothing) > 0 Then
                        If Not String.IsNullOrWhiteSpace(result) Then result &= ", "
                        result &= String.Format("{0}", colSeleccionado.Row("Mid"))
                    End If
                Next
                If Not String.IsNullOrWhiteSpace(result) Then
                    ' The collected list becomes a filter such as "Mid In (7, 12)". It parses
                    ' because every entry came from an Integer column.
                    Dim itemRow() As DataRow = m_sourceTable.Select(String.Format("Mid In ({0})", result))
                    If itemRow IsNot Nothing AndAlso itemRow.Length > 0 Then
                        For Each row In itemRow
                            row.Delete()
                        Next
                    End If
                End If
            Catch ex As Exception
                If SplashScreen.IsSplashFormVisible Then SplashScreen.CloseWaitForm()
                MessageBox.Show(String.Format("Error Loading DataTable" & vbNewLine & "{0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                If SplashScreen.IsSplashFormVisible Then SplashScreen.CloseWaitForm()
                SplashScreen.Dispose()
                bEnableEvents = True
            End Try
        End If


    End Sub

#Region " Methods "

    Private Sub InitializeDataSource()
        ' Releases any earlier table before a new one replaces it.
        If Me.m_sourceTable IsNot Nothing Then
            Me.m_sourceTable.Dispose()
        End If
        m_sourceTable = New DataTable
        m_sourceTable.Columns.Add("Mid", GetType(Integer))
        m_sourceTable.Columns.Add("ImportDate", GetType(DateTime))
        m_sourceTable.Columns.Add("Mother", GetType(String))
        m_sourceTable.Columns.Add("Serial", GetType(String))
        m_sourceTable.Columns.Add("Description", GetType(String))
        m_sourceTable.Columns.Add("Source", GetType(String))
        m_sourceTable.Columns.Add("Register", GetType(String))
        m_sourceTable.Columns.Add("Year", GetType(String))
        m_sourceTable.Columns.Add("Detail", GetType(String))
        ' The grid reads this table directly, so the later row changes show up without rebinding.
        Me.SetGridControl.DataSource = m_sourceTable
    End Sub

#End Region

End Class
