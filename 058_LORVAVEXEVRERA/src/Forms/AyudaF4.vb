' Shows a lookup dialog over a DataTable passed in by the caller, lets the user narrow it by text
' matched against the first chosen column, and exposes the picked row in RowSelected. Load copies
' the source schema into a working table bound to the grid. It then builds one sized column style
' per chosen column plus zero-width styles for the rest, and runs the first filter. Every filter
' queries the full source table and refills the working table, so the grid shows only imported
' copies. Accepting finds the current grid row again in the working table by its first shown
' values, then disposes the form.
Namespace Forms
Partial Public Class AyudaF4
    Inherits System.Windows.Forms.Form

#Region "Propiedades"

    ''' <summary>
    ''' Source rows from the caller; every filter reads from it, and AutoSize may write empty
    ''' strings into its null text cells.
    ''' </summary>
    Private _TablaAyuda As DataTable = New DataTable
    ''' <summary>
    ''' Bound to the grid; holds the source schema and only the rows matching the current filter.
    ''' </summary>
    Private _TablaAyudaTrabajo As DataTable = New DataTable
    ''' <summary>
    ''' An empty name marks an unused slot; the first column is the one every filter applies to.
    ''' </summary>
    Private _Columna1 As String
    Private _Columna2 As String
    Private _Columna3 As String
    Private _TituloColumna1 As String
    Private _TituloColumna2 As String
    Private _TituloColumna3 As String

    Private _PalabraFiltro As String

    ''' <summary>
    ''' Taken from the working table, so it is an imported copy of a source row; stays Nothing when
    ''' nothing matches or the dialog is closed.
    ''' </summary>
    Public RowSelected As DataRow

    ''' <summary>
    ''' Single grid style holding every column style; its MappingName must equal the working table's
    ''' name for the grid to apply it.
    ''' </summary>
    Private tabla As DataGridTableStyle = New DataGridTableStyle
    ''' <summary>
    ''' Sum of the shown column widths, built up by the AutoSize calls in Load and never reset.
    ''' </summary>
    Private _AnchoMaximo As Double

#End Region

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregue cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    ''' <summary>
    ''' Only stores the arguments; all data work waits for Load.
    ''' </summary>
    Public Sub New(ByVal TablaAyuda As DataTable, _
                    ByVal PalabraFiltro As String, _
                    ByVal Columna1 As String, _
                    ByVal TituloColumna1 As String, _
                    Optional ByVal Columna2 As String = "", _
                    Optional ByVal TituloColumna2 As String = "", _
                    Optional ByVal Columna3 As String = "", _
                    Optional ByVal TituloColumna3 As String = "")
        MyBase.New()

        _TablaAyuda = TablaAyuda
        _PalabraFiltro = PalabraFiltro
        _Columna1 = Columna1
        _Columna2 = Columna2
        _Columna3 = Columna3
        _TituloColumna1 = TituloColumna1
        _TituloColumna2 = TituloColumna2
        _TituloColumna3 = TituloColumna3

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()
    End Sub

    Private Sub AyudaF4_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim column As DataGridTextBoxColumn
        Dim dataColumn As DataColumn
        ' An empty source closes the form before any grid setup.
        If _TablaAyuda.Rows.Count = 0 Then
            MessageBox.Show("No se encontraron Elementos en la Lista.", "EVRERA", Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Dispose()
            Exit Sub
        End If

        'Pasando lo encontrado a otro DataTable evito que al pulsar F4 nuevamente despues de
        'aceptar y seleccionar una fila dispare el evento oldValueChanged del datagrid.
        _TablaAyudaTrabajo = _TablaAyuda.Clone

        ' A changed Text raises TextChanged, so FiltraDatos may already run here; the filter
        ' further down repeats that work.
        txtFiltro.Text = _PalabraFiltro

        tabla.MappingName = _TablaAyudaTrabajo.TableName

        tabla.AlternatingBackColor = Color.GhostWhite
        tabla.BackColor = Color.GhostWhite
        tabla.ForeColor = Color.MidnightBlue
        tabla.GridLineColor = Color.RoyalBlue
        tabla.HeaderBackColor = Color.MidnightBlue
        tabla.HeaderFont = New Font("Tahoma", 8, FontStyle.Bold)
        tabla.HeaderForeColor = Color.Lavender
        tabla.LinkColor = Color.Teal
        tabla.SelectionBackColor = Color.MediumSlateBlue
        tabla.SelectionForeColor = Color.White

        grdDatos.DataSource = _TablaAyudaTrabajo

        ' Each call appends its style in this order, so grid indexes 0 and 1 are the first and
        ' second shown columns, which AceptarAyuda relies on.
        AutoSize(_Columna1, _TituloColumna1)
        AutoSize(_Columna2, _TituloColumna2)
        AutoSize(_Columna3, _TituloColumna3)
        ' The 85 added is fixed padding. Example: widths totalling 300 give a form 385 wide;
        ' totalling 150 give 235, below 320, so the form is held at 320 and the last named column
        ' takes the spare grid width.
        If _AnchoMaximo + 24 + 6 + 34 + 21 < 320 Then
            Me.Width = 320
            If _Columna3 <> String.Empty Then
                tabla.GridColumnStyles(_Columna3).Width = grdDatos.Width - _AnchoMaximo + tabla.GridColumnStyles(_Columna3).Width - 34 - 23
            ElseIf _Columna2 <> String.Empty Then
                tabla.GridColumnStyles(_Columna2).Width = grdDatos.Width - _AnchoMaximo + tabla.GridColumnStyles(_Columna2).Width - 34 - 23
            Else
                tabla.GridColumnStyles(_Columna1).Width = grdDatos.Width - _AnchoMaximo + tabla.GridColumnStyles(_Columna1).Width - 34 - 23
            End If
        Else
            Me.Width = _AnchoMaximo + 24 + 6 + 34 + 21
        End If


        'Añadiendo las demas columnas no visibles
        For Each dataColumn In _TablaAyudaTrabajo.Columns
            ' Unchosen columns get zero-width, header-less styles appended after the shown ones,
            ' so they take no space and leave indexes 0 to 2 unchanged.
            If dataColumn.ColumnName <> _Columna1 And dataColumn.ColumnName <> _Columna2 And dataColumn.ColumnName <> _Columna3 Then
                column = New DataGridTextBoxColumn
                column.MappingName = dataColumn.ColumnName
                column.Width = 0
                column.NullText = String.Empty
                column.HeaderText = String.Empty
                tabla.GridColumnStyles.Add(column)
            End If
        Next

        grdDatos.TableStyles.Add(tabla)

        Dim rows As DataRow()
        ' Si es numerica no se usa LIKE
        If _TablaAyuda.Columns(_Columna1).DataType.Equals(Type.GetType("System.Decimal")) Then
            Try
                rows = _TablaAyuda.Select(_Columna1 & " = '" & _PalabraFiltro & "'")
            Catch
                rows = _TablaAyuda.Select(_Columna1 & " is null")
            End Try
        ElseIf _TablaAyuda.Columns(_Columna1).DataType.Equals(Type.GetType("System.DateTime")) Then
            Try
                ' CDate only validates; on failure the text and stored filter are cleared and only
                ' null-date rows are listed.
                Dim fechaver As Date = CDate(_PalabraFiltro)
                rows = _TablaAyuda.Select(_Columna1 & " = #" & _PalabraFiltro & "#")
            Catch
                rows = _TablaAyuda.Select(_Columna1 & " is null")
                txtFiltro.Text = String.Empty
                _PalabraFiltro = String.Empty
            End Try
        Else
            If _PalabraFiltro <> String.Empty Then
                rows = _TablaAyuda.Select(_Columna1 & " like '%" & _PalabraFiltro & "%'")
            Else
                ' With no text, every row whose first column has a value is listed.
                rows = _TablaAyuda.Select(_Columna1 & " is not null")
            End If
        End If

        ' ImportRow adds copies, so the source table is untouched by this refill.
        _TablaAyudaTrabajo.Rows.Clear()
        Dim i As Integer
        For i = 0 To rows.Length - 1
            _TablaAyudaTrabajo.ImportRow(rows(i))
        Next

    End Sub

    ''' <summary>
    ''' Measures the caption and every source cell of the named column in the grid font and appends
    ''' a style of that width. A name matching no column, such as an empty slot, adds nothing.
    ''' Example: caption 40 wide, longest cell 120, gives 127; 500 or more is capped at 500.
    ''' </summary>
    Public Sub AutoSize(ByVal Columna As String, ByVal Header As String)
        Dim g As Graphics = Graphics.FromHwnd(grdDatos.Handle)
        Dim sf As StringFormat = New StringFormat(StringFormat.GenericTypographic)
        Dim myf As SizeF
        For Each dC As DataColumn In _TablaAyudaTrabajo.Columns
            If dC.ColumnName = Columna Then
                myf = g.MeasureString(dC.Caption, grdDatos.Font, 500, sf)
                For Each dr As DataRow In _TablaAyuda.Rows
                    ' This writes into the caller's table, not the working copy. Null cells of a
                    ' shown text column become empty strings there; other null cells are skipped.
                    If dr(Columna).Equals(DBNull.Value) Then
                        If Not dC.DataType.Equals(Type.GetType("System.String")) Then Continue For
                        dr(Columna) = String.Empty
                    End If
                    ' The untrimmed width decides whether a cell is wider, but the trimmed width
                    ' is kept, so trailing spaces don't widen the column.
                    If g.MeasureString(CStr(dr(Columna)), grdDatos.Font, 500, sf).Width > myf.Width Then
                        myf = g.MeasureString(CStr(dr(Columna)).TrimEnd, grdDatos.Font, 500, sf)
                    End If
                Next
                Dim myTC As New Components.txtEnterEvent
                myTC.MappingName = dC.ColumnName
                If myf.Width >= 500 Then
                    myTC.Width = 500
                Else
                    myTC.Width = myf.Width + 7
                End If
                _AnchoMaximo += myTC.Width
                myTC.NullText = String.Empty
                myTC.HeaderText = Header

                ' The style's EnterDown event reruns the filter with the current text box value.
                AddHandler myTC.EnterDown, AddressOf FiltraDatos

                tabla.GridColumnStyles.Add(myTC)
                Exit For
            End If
        Next
        sf.Dispose()
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Same rules as the filter in Load, driven by the live text box; runs whenever its text
    ''' changes.
    ''' </summary>
    Private Sub FiltraDatos(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFiltro.TextChanged
        Dim rows As DataRow()
        ' Si es numerica no se usa LIKE
        'ES UNA COINCIDENCIA DECIRLE Q LA PRIMERA COLUMNA ES EL FILTRO
        If _TablaAyuda.Columns(_Columna1).DataType.Equals(Type.GetType("System.Decimal")) Then
            Try
                rows = _TablaAyuda.Select(_Columna1 & " = '" & txtFiltro.Text & "'")
            Catch
                rows = _TablaAyuda.Select(_Columna1 & " is null")
            End Try
        ElseIf _TablaAyuda.Columns(_Columna1).DataType.Equals(Type.GetType("System.DateTime")) Then
            Try
                Dim fechaver As Date = CDate(txtFiltro.Text)
                rows = _TablaAyuda.Select(_Columna1 & " = #" & txtFiltro.Text & "#")
            Catch
                rows = _TablaAyuda.Select(_Columna1 & " is null")
                ' Clearing the text raises TextChanged, so this handler runs again with empty
                ' text.
                txtFiltro.Text = String.Empty
            End Try
        Else
            If txtFiltro.Text <> String.Empty Then
                rows = _TablaAyuda.Select(_Columna1 & " like '%" & txtFiltro.Text & "%'")
            Else
                rows = _TablaAyuda.Select(_Columna1 & " is not null")
            End If
        End If

        _TablaAyudaTrabajo.Rows.Clear()
        Dim i As Integer
        For i = 0 To rows.Length - 1
            _TablaAyudaTrabajo.ImportRow(rows(i))
        Next
    End Sub

    ''' <summary>
    ''' Looks up the grid's current row in the working table by the values in grid columns 0 and 1
    ''' and keeps the first match.
    ''' </summary>
    Private Sub AceptarAyuda(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAceptar.Click
        Dim rows As DataRow()
        If _TablaAyudaTrabajo.Rows.Count = 0 Then
            Me.Dispose()
            Exit Sub
        End If

        If _TablaAyuda.Columns(_Columna1).DataType.Equals(Type.GetType("System.Decimal")) Or _
            _TablaAyuda.Columns(_Columna1).DataType.Equals(Type.GetType("System.DateTime")) Then
            ' Dates need # delimiters; decimals are reformatted with the invariant culture so the
            ' expression always gets a dot separator, e.g. 12,5 becomes 12.5.
            Dim Valor1 As String = "#" & grdDatos(grdDatos.CurrentRowIndex, 0) & "#"
            If _TablaAyuda.Columns(_Columna1).DataType.Equals(Type.GetType("System.Decimal")) Then Valor1 = CDec(grdDatos(grdDatos.CurrentRowIndex, 0)).ToString(System.Globalization.CultureInfo.InvariantCulture)

            'Si la primera columna es numerica entonces chequeamos la columna 2
            If _Columna2 <> String.Empty Then

                'Si la segunda columna esta definida entonces chequeamos si es numerica
                If _TablaAyuda.Columns(_Columna2).DataType.Equals(Type.GetType("System.Decimal")) Or _
                     _TablaAyuda.Columns(_Columna2).DataType.Equals(Type.GetType("System.DateTime")) Then

                    'Si las primeras 2 columnas son numericas los comparamos para filtrar
                    rows = _TablaAyudaTrabajo.Select(_Columna1 & " = " & Valor1 & " and " & _Columna2 & " = #" & grdDatos(grdDatos.CurrentRowIndex, 1) & "#")
                Else

                    ' Si la primera es numerica y la segunda no se filtra de forma mixta
                    rows = _TablaAyudaTrabajo.Select(_Columna1 & " = " & Valor1 & " and " & _Columna2 & " like '%" & grdDatos(grdDatos.CurrentRowIndex, 1) & "%'")
                End If
            Else

                ' Si solo utilizamos la primera columna
                rows = _TablaAyudaTrabajo.Select(_Columna1 & " = " & Valor1)
            End If


        Else
            If _Columna2 <> String.Empty Then
                If _TablaAyuda.Columns(_Columna2).DataType.Equals(Type.GetType("System.Decimal")) Or _
                _TablaAyuda.Columns(_Columna2).DataType.Equals(Type.GetType("System.DateTime")) Then
                    rows = _TablaAyudaTrabajo.Select(_Columna1 & " like '%" & grdDatos(grdDatos.CurrentRowIndex, 0) & "%' and " & _Columna2 & " = #" & grdDatos(grdDatos.CurrentRowIndex, 1) & "#")
                Else
                    rows = _TablaAyudaTrabajo.Select(_Columna1 & " like '%" & grdDatos(grdDatos.CurrentRowIndex, 0) & "%' and " & _Columna2 & " like '%" & grdDatos(grdDatos.CurrentRowIndex, 1) & "%'")
                End If
            Else
                rows = _TablaAyudaTrabajo.Select(_Columna1 & " like '%" & grdDatos(grdDatos.CurrentRowIndex, 0) & "%'")
            End If
        End If
        ' With several matches the first wins; with none RowSelected stays unset.
        If rows.Length <> 0 Then RowSelected = rows(0)
        Me.Dispose()
    End Sub

    Private Sub Salir(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSalir.Click
        Me.Dispose()

    End Sub

    Private Sub txtBusqueda_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles txtFiltro.KeyDown

        If e.KeyCode = Keys.Enter Then
            ' The sender passed is unused by AceptarAyuda.
            AceptarAyuda(MouseButtons, EventArgs.Empty)
        End If

    End Sub

    Private Sub dgrResultado_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles grdDatos.DoubleClick

        AceptarAyuda(MouseButtons, EventArgs.Empty)

    End Sub

    Private Sub dgrResultado_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdDatos.KeyDown
        If e.KeyCode = Keys.Enter Then
            AceptarAyuda(MouseButtons, EventArgs.Empty)
        End If
    End Sub

    Private Sub AceptarAyuda()
        AceptarAyuda(MouseButtons, EventArgs.Empty)
    End Sub

End Class
End Namespace
