' Shows a fixed table of eleven two-column rows in a DevExpress grid when the form loads, and on
' an action-bar click runs the menu option for the value in the focused row. Load fills the grid
' from GetCarField, and the click reads the focused row's second column and passes it to
' CreateCar. CreateCar clears bEnableEvents while an option runs, so clicks during that time are
' ignored. Errors from either handler are shown in a message box instead of being raised further.
Partial Public NotInheritable Class SatelliteBrowserForm

#Region " CONSTRUCTOR "
    Public Sub New()

        ' Llamada necesaria para el Diseñador de Windows Forms.
        InitializeComponent()

        ' Inicialización necesaria después de llamar a InitializeComponent().

    End Sub
#End Region

#Region " EVENTS "
    Private Sub SatelliteBrowserForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' GetCarField rethrows failures as a plain Exception with the same message, so that
            ' message is what appears here.
            Me.DataGrid.DataSource = GetCarField()
        Catch ex As Exception
            MessageBox.Show(ex.Message, StringLookup.a(1663633662), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub ActionButton_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ActionButton.ItemClick
        Dim VIN As String
        Try
            ' With no focused data row, the click does nothing.
            If DataGridView.GetFocusedDataRow IsNot Nothing Then
                ' This is the same column key as column two in GetCarField, so it reads the
                ' testsVal entry of that row.
                VIN = DataGridView.GetFocusedRowCellDisplayText(StringLookup.a(1663690997))
                If Not String.IsNullOrEmpty(VIN) Then
                    CreateCar(VIN)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, StringLookup.a(1663633662), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
#End Region

#Region " METHODS "
    Private Function GetCarField() As DataTable
        Try
            Dim table As New DataTable
            Dim column As DataColumn
            'Add column one
            column = New DataColumn(StringLookup.a(1663655257))
            table.Columns.Add(column)

            'Add column two
            column = New DataColumn(StringLookup.a(1663690997))
            table.Columns.Add(column)

            ' The two arrays pair by position, so row k gets tests(k) in column one and
            ' testsVal(k) in column two.
            Dim tests() As String = {StringLookup.a(1663665492), StringLookup.a(1663690981), StringLookup.a(1663691011), StringLookup.a(1663691056), StringLookup.a(1663691044), StringLookup.a(1663691072), StringLookup.a(1663691104), StringLookup.a(1663691137), StringLookup.a(1663691195), StringLookup.a(1663691224), StringLookup.a(1663691261)}
            Dim testsVal() As String = {StringLookup.a(1663634097), StringLookup.a(1663634143), StringLookup.a(1663634167), StringLookup.a(1663634145), StringLookup.a(1663634173), StringLookup.a(1663634085), StringLookup.a(1663634121), StringLookup.a(1663634055), StringLookup.a(1663634215), StringLookup.a(1663634250), StringLookup.a(1663634244)}
            Dim i As Integer = 0
            For Each item As String In tests
                Dim row As DataRow
                row = table.NewRow()
                row(0) = item
                ' If testsVal had fewer entries than tests, this index would throw and be rethrown
                ' below.
                row(1) = testsVal(i)
                i += 1
                table.Rows.Add(row)
            Next item
            Return table
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Private Sub CreateCar(VIN As String)
        ' If a previous option is still running, the flag is False and this call returns without
        ' doing anything.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Dim CarProcess As New PrincipalMenuOptions(VIN) With {.ParentForm = Me}
                CarProcess.PerformOption()
            Catch ex As Exception
                MessageBox.Show(String.Format(StringLookup.a(1663657173), ex.Message))
            Finally
                ' The Finally block runs on both success and failure, so the flag and cursor are
                ' restored even if PerformOption throws.
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
#End Region

End Class
