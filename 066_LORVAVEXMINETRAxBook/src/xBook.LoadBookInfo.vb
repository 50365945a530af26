' These shared handlers fill, lock and compute fields on a working control reached late-bound
' through sender or e. LoadBookInfo resolves two book definitions through one CLS_Book instance,
' queries each book's header table, and copies promise, sequence, date, output and
' shipment-promise values onto the control. SyncSelectionFlags locks or unlocks the range-from and
' range-to fields according to the selection field. CalculateAmount derives a grid row's NETO from
' its pending quantity and either a capacity row found in the grid's data source or the row's
' applied percentage. Each handler reports any exception in a message box and returns False, the
' Boolean default.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL

Partial Public Class xBook

    ''' <summary>
    ''' Runs in two stages: the matrix book supplies values shared by all records, then the ficha
    ''' book supplies the shipment promise for the current module and sequence.
    ''' </summary>
    Private Shared Function LoadBookInfo(ByVal sender As Object,
                                         ByVal e As Object) As Boolean

        Try

            'Valores Default 
            If sender.WorkingControl IsNot Nothing Then

                Dim moduleID As String = sender.WorkingControl.GetFieldValue(FIELD_MODULO_ID).ToString.Trim
                Dim secuencia As String = sender.WorkingControl.GetFieldValue(FIELD_SECUENCIA).ToString.Trim

                ' Only the module ID is required; an empty sequence still reaches the ficha query
                ' and simply matches rows whose Secuencia is blank.
                If Not String.IsNullOrEmpty(moduleID) Then

                    ' These Date locals start at DateTime.MinValue, so for modules other than 1
                    ' that minimum date is what gets written to the date fields.
                    Dim fechaPreliminar As DateTime
                    Dim fechaPromesaDefinitiva As DateTime

                    Dim key As String = String.Empty
                    Dim bookFormulario As CLS_BookInfo
                    Dim dtMatriz As DataTable
                    Dim dtFicha As DataTable

                    'Obtener el Formulario
                    key = BOOK_MATRIZ_TRANSACTION
                    Dim bookTransaction As New CLS_Book
                    bookFormulario = bookTransaction.GetBook(key)

                    If bookFormulario IsNot Nothing Then

                        ' Only rows with a filled RANGO_DESDE are read, and only the first
                        ' returned row is used below.
                        dtMatriz = SqlHelper.ExecuteDatatable("SELECT * FROM " & bookFormulario.HeaderTableName & " WHERE RANGO_DESDE IS NOT NULL AND RANGO_DESDE <> ''", CONFIG.SystemConnectionString)

                        If dtMatriz IsNot Nothing AndAlso dtMatriz.Rows.Count > 0 Then

                            Dim promesaPreliminar As String = String.Empty
                            Dim secuenciaMatriz As String = String.Empty
                            Dim promesaDefinitiva As String = String.Empty
                            Dim outputPromesaPreliminar As String = String.Empty
                            Dim outputPromesaDefinitiva As String = String.Empty

                            ' CDbl makes "1" and "1.0" both select this branch; a non-numeric ID
                            ' throws and lands in the Catch, so no field is set.
                            If CDbl(moduleID) = 1 Then

                                promesaPreliminar = dtMatriz.Rows(0).Item(DB_COLUMN_promesaPreliminar).ToString.Trim
                                secuenciaMatriz = dtMatriz.Rows(0).Item(FIELD_SECUENCIA).ToString.Trim
                                promesaDefinitiva = dtMatriz.Rows(0).Item(DB_COLUMN_promesaDefinitiva).ToString.Trim

                                'Fecha
                                fechaPreliminar = CDate(dtMatriz.Rows(0).Item(DB_COLUMN_fechaPreliminar).ToString.Trim)
                                fechaPromesaDefinitiva = CDate(dtMatriz.Rows(0).Item(DB_COLUMN_fechaPromesaDefinitiva).ToString.Trim)

                                'Obtener  la direccion preliminar 
                                outputPromesaPreliminar = dtMatriz.Rows(0).Item(DB_COLUMN_outputPromesaPreliminar).ToString.Trim
                                outputPromesaDefinitiva = dtMatriz.Rows(0).Item(DB_COLUMN_outputPromesaDefinitiva).ToString.Trim

                            End If

                            ' These writes run for any module once the matrix has rows; for
                            ' modules other than 1 they clear the fields to empty strings and the
                            ' minimum date.
                            sender.WorkingControl.SetFieldValue(FIELD_PROMESA_PRELIMINAR, promesaPreliminar)
                            sender.WorkingControl.SetFieldValue(FIELD_SECUENCIA_MATRIZ, secuenciaMatriz)
                            sender.WorkingControl.SetFieldValue(FIELD_PROMESA_DEFINITIVA, promesaDefinitiva)

                            'Asignar la fecha Preliminar
                            sender.WorkingControl.SetFieldValue(DB_COLUMN_fechaPreliminar, fechaPreliminar)
                            sender.WorkingControl.SetFieldValue(DB_COLUMN_fechaPromesaDefinitiva, fechaPromesaDefinitiva)
                            sender.WorkingControl.SetFieldValue(DB_COLUMN_outputPromesaPreliminar, outputPromesaPreliminar)
                            sender.WorkingControl.SetFieldValue(DB_COLUMN_outputPromesaDefinitiva, outputPromesaDefinitiva)

                        End If

                    Else

                        ' A missing matrix book ends the handler through Exit Try, so the ficha
                        ' lookup is skipped too.
                        MessageBox.Show("El Libro: '" & key & "' no esta definido en el sistema.", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Try

                    End If

                    bookFormulario = Nothing
                    key = BOOK_FICHA_TRANSACTION

                    ' The same CLS_Book instance serves both lookups.
                    bookFormulario = bookTransaction.GetBook(key)

                    If bookFormulario IsNot Nothing Then

                        Dim mySql As String = "SELECT * FROM " & bookFormulario.HeaderTableName

                        ' Doubling single quotes keeps values inside the SQL literals; an ID of
                        ' O'X becomes 'O''X'.
                        mySql &= " WHERE ModuloId = '" & moduleID.Replace("'", "''") & "' AND Secuencia = '" & secuencia.Replace("'", "''") & "' "

                        dtFicha = SqlHelper.ExecuteDatatable(mySql, CONFIG.SystemConnectionString)

                        If dtFicha IsNot Nothing AndAlso dtFicha.Rows.Count > 0 Then

                            ' Only the first matching ficha row is used; no match leaves the
                            ' shipment-promise field as it was.
                            Dim fechaPromesaEmbarque1 As String = dtFicha.Rows(0).Item(DB_COLUMN_fechaPromesaEmbarque1).ToString.Trim

                            sender.WorkingControl.SetFieldValue(FIELD_FECHA_PROMESA_EMBARQUE1, fechaPromesaEmbarque1)

                        End If

                    End If

                End If
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("Ha ocurrido el siguiente error al obtener la fecha de la promesa desde la ficha del proveedor: {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Unlike LoadBookInfo, this reaches the working control through sender.Owner.
    ''' </summary>
    Private Shared Function SyncSelectionFlags(ByVal sender As Object,
                                               ByVal e As Object) As Boolean

        Try

            If sender.Owner.WorkingControl IsNot Nothing Then

                Dim seleccion As String = sender.Owner.WorkingControl.GetFieldValue(FIELD_SELECCION).ToString.Trim

                ' An empty selection changes nothing, leaving the range fields in whatever state
                ' they already had.
                If Not String.IsNullOrEmpty(seleccion) Then

                    ' Selecting disables, locks and clears both range bounds; deselecting only
                    ' unlocks them and does not restore the cleared values.
                    If seleccion = TYPE_TRUE Then

                        sender.Owner.WorkingControl.SetFieldEnabled(FIELD_RANGO_DESDE, False)
                        sender.Owner.WorkingControl.SetFieldEnabled(FIELD_RANGO_HASTA, False)
                        sender.Owner.WorkingControl.SetFieldReadOnly(FIELD_RANGO_DESDE, True)
                        sender.Owner.WorkingControl.SetFieldReadOnly(FIELD_RANGO_HASTA, True)
                        sender.Owner.WorkingControl.SetFieldValue(FIELD_RANGO_DESDE, String.Empty)
                        sender.Owner.WorkingControl.SetFieldValue(FIELD_RANGO_HASTA, String.Empty)

                    Else

                        sender.Owner.WorkingControl.SetFieldEnabled(FIELD_RANGO_DESDE, True)
                        sender.Owner.WorkingControl.SetFieldEnabled(FIELD_RANGO_HASTA, True)
                        sender.Owner.WorkingControl.SetFieldReadOnly(FIELD_RANGO_DESDE, False)
                        sender.Owner.WorkingControl.SetFieldReadOnly(FIELD_RANGO_HASTA, False)

                    End If

                End If

            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("Ha ocurrido el siguiente error al actualizar la seleccion: {0}", ex.Message))
        End Try

    End Function

#Region " Módulo de calculo en el Libro de Transacciones "

    ''' <summary>
    ''' Realizar el calculo de la columna NETO
    ''' </summary>
    ''' <param name="sender">Controlador de datos</param>
    ''' <param name="e">Celda editada</param>
    ''' <returns>Boolean</returns>
    Private Shared Function CalculateAmount(ByVal sender As Object,
                                            ByVal e As Object) As Boolean

        Try

            ' The edited cell's grandparent is taken as the row object that exposes WorkingControl
            ' and Grid.
            Dim rowValue As Object = e.Parent.Parent

            If rowValue IsNot Nothing Then

                ' A blank cell counts as 0; any other text goes through CDbl, and text that is not
                ' a number throws into the Catch.
                Dim cantidadPendiente As Double = CDbl(IIf((rowValue.WorkingControl.GetFieldValue(FIELD_ITEM_CANTIDAD_PENDIENTE).ToString.Trim = String.Empty), 0, rowValue.WorkingControl.GetFieldValue(FIELD_ITEM_CANTIDAD_PENDIENTE)))
                Dim porcientoAplicadoPrepaid As Double = CDbl(IIf((rowValue.WorkingControl.GetFieldValue(FIELD_RECEPTION_NOTES_PORCIENTO_APLICADO_PREPAID).ToString.Trim = String.Empty), 0, rowValue.WorkingControl.GetFieldValue(FIELD_RECEPTION_NOTES_PORCIENTO_APLICADO_PREPAID)))
                Dim neto As Double = 0.0
                Dim conversionType As String = CStr(rowValue.WorkingControl.GetFieldValue(FIELD_ITEM_CONVERSION_TYPE))
                Dim medidaPendiente As String = CStr(rowValue.WorkingControl.GetFieldValue(FIELD_ITEM_UNIDAD_MEDIDA_PENDIENTE))
                Dim tipoCalculo As String = CStr(rowValue.WorkingControl.GetFieldValue(FIELD_RECEPTION_NOTES_TIPO_CALCULO))

                ' With no calculation type the handler changes no field, so NETO keeps its
                ' previous value.
                If tipoCalculo <> String.Empty Then

                    If tipoCalculo = TIPO_CALCULO_PORCENTAJE Then

                        ' Percentage mode locks the applied percentage and zeroes it, so NETO
                        ' stays 0 unless the divide and kilogram case below replaces it.
                        rowValue.WorkingControl.SetFieldEnabled(FIELD_RECEPTION_NOTES_PORCIENTO_APLICADO_PREPAID, False)
                        rowValue.WorkingControl.SetFieldReadOnly(FIELD_RECEPTION_NOTES_PORCIENTO_APLICADO_PREPAID, True)
                        rowValue.WorkingControl.SetFieldValue(FIELD_RECEPTION_NOTES_PORCIENTO_APLICADO_PREPAID, 0)

                        ' And evaluates both comparisons; both must match for the capacity lookup
                        ' to run.
                        If conversionType = CONVERSION_TYPE_DIVIDE And medidaPendiente = MEDIDA_KILOGRAMO Then

                            Dim valorCapacidad As Double = 0.0
                            Dim row As DataRow() = Nothing
                            Dim dtItem As DataTable = rowValue.Grid.DataSource

                            If dtItem IsNot Nothing Then

                                ' The first row matching FILTER_ITEM_CAPACIDAD supplies its NETO
                                ' column as the capacity; with no match the capacity stays 0.
                                row = dtItem.Select(FILTER_ITEM_CAPACIDAD)

                                If row IsNot Nothing AndAlso row.Length > 0 Then
                                    valorCapacidad = CDbl(row(0).Item(FIELD_RECEPTION_NOTES_NETO))
                                End If

                                ' The capacity is shown in the applied percentage field, replacing
                                ' the 0 written above.
                                rowValue.WorkingControl.SetFieldValue(FIELD_RECEPTION_NOTES_PORCIENTO_APLICADO_PREPAID, valorCapacidad)

                                ' The capacity is treated as a percentage: 250 pending at capacity
                                ' 40 gives 250 * 40 / 100 = 100.
                                neto = cantidadPendiente * valorCapacidad / 100

                            End If

                        End If

                    Else

                        rowValue.WorkingControl.SetFieldEnabled(FIELD_RECEPTION_NOTES_PORCIENTO_APLICADO_PREPAID, True)
                        rowValue.WorkingControl.SetFieldReadOnly(FIELD_RECEPTION_NOTES_PORCIENTO_APLICADO_PREPAID, False)

                        ' Here the applied value multiplies directly without dividing by 100: 10
                        ' pending at 2.5 gives 25.
                        neto = cantidadPendiente * porcientoAplicadoPrepaid

                    End If

                    ' Both branches end here, so NETO is always overwritten and left read-only
                    ' once a calculation type is set.
                    rowValue.WorkingControl.SetFieldValue(FIELD_RECEPTION_NOTES_NETO, neto)
                    rowValue.WorkingControl.SetFieldReadOnly(FIELD_RECEPTION_NOTES_NETO, True)

                End If

            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("Ha ocurrido el siguiente error al realizar el calculo del netoLiberacionDePendientes: {0}", ex.Message))
        End Try

        ' Nothing converts to False for a Boolean return.
        Return Nothing

    End Function

#End Region

End Class
