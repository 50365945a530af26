' Shared handlers on the partial xBook class, each taking a late-bound Book and the sender of the
' triggering event. Each reads values from the book's active table, a grid row or the active cell,
' and writes a derived value back. Amounts are turned into Spanish text, an identifier toggles the
' NOFACTURAR field, and a grid cell is filled from a database lookup. An event length in days is
' computed from two date pickers. Most handlers first check Book.TablaActiva for Nothing, and they
' show any exception in a message box instead of rethrowing it.
Option Explicit On

Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports LORVAVEX.EVRERA.[GLOBAL].FUNCTIONS
Imports LORVAVEX.EVRERA.[GLOBAL].CONFIG
Imports LORVAVEX.EVRERA.GRID
Imports LORVAVEX.MINETRA

Partial Public Class xBook

    ''' <summary>
    ''' Reads IDENTIFICADOR from the active table. A blank value leaves NOFACTURAR untouched, and
    ''' "0" passes False to Buscaregistro. Any other value passes True and also calls disableControl
    ''' on the same field.
    ''' </summary>
    Public Shared Function Aldevia_NoFacturar(ByVal Book As Object, ByVal sender As Object) As Boolean
        Try
            If Book.TablaActiva IsNot Nothing Then
                If Not String.IsNullOrEmpty(Book.TablaActiva.Item("IDENTIFICADOR").ToString.Trim) Then
                    If Book.TablaActiva.Item("IDENTIFICADOR").ToString.Trim.ToUpper = "0" Then
                        Book.TablaActiva.Buscaregistro("NOFACTURAR", False)
                    Else
                        Book.TablaActiva.Buscaregistro("NOFACTURAR", True)
                        Book.TablaActiva.disableControl("NOFACTURAR", 1)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        End Try
    End Function

    Private Shared Function RefreshGridCellFromQuery(ByVal Book As Object, ByVal sender As Object) As Boolean
        Try
            If Book.TablaActiva IsNot Nothing Then
                ' The sender must be a DataGridView whose current row has a TnoEvento column;
                ' otherwise the cast or the cell lookup throws and the catch below shows the
                ' message.
                Dim gridView As DataGridView = DirectCast(sender, DataGridView)
                Dim totalEvento As String = gridView.CurrentRow.Cells("TnoEvento").Value
                Dim nombreEvento As String = gridView.CurrentCell.Value
                Dim sb As New System.Text.StringBuilder
                If totalEvento IsNot Nothing Then
                    sb.Append("SELECT COALESCE(Nombre_OPORTENETV5,'') AS Nombre_OPORTENETV5 ")
                    sb.Append("FROM  PR_OPORTENET ")
                    sb.Append("WHERE ")
                    ' Single quotes in both values are doubled so each value stays inside its SQL
                    ' string literal.
                    sb.AppendFormat(" Registro = '{0}' AND cve_procoportunet = '{1}' ", Replace(totalEvento, "'", "''"), Replace(nombreEvento, "'", "''"))
                    Dim IDENTIFICADOR As String = SqlHelper.ExecuteScalar(sb.ToString, CONFIG.SystemConnectionString)
                    ' A lookup that finds no row returns Nothing, which is written to the cell as
                    ' an empty string.
                    gridView.CurrentRow.Cells("Tidentificador").Value = If(IDENTIFICADOR, String.Empty)
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))

        End Try
    End Function

    Public Shared Function TotalAPagarALetra(Book As Object, sender As Object) As Boolean
        Try
            If Book.TablaActiva IsNot Nothing Then
                Dim cantidad As Decimal
                ' For example, a TOTAL of 1234.5 rounds to 1234.50; a zero or negative total
                ' produces no text and nothing is written.
                cantidad = Math.Round(CDbl(Book.TablaActiva.Item("TOTAL")), 2)
                If cantidad > 0 Then
                    Dim cantidadChar As String
                    Dim longCantidad As Integer = Len(Format(cantidad, "0.00"))
                    ' Takes the last three characters of the formatted amount, which are the
                    ' decimal point and two digits: "1234.50" has length 7, so Mid from position 5
                    ' gives ".50".
                    cantidadChar = Mid(Format(cantidad, "0.00"), longCantidad - 2)
                    ' Subtracting ".50", implicitly converted to 0.5, leaves the whole part 1234
                    ' for Num2Text. Mid(".50", 2) supplies the "50" in "... PESOS CON 50/100
                    ' M.N.".
                    Dim letra As String = BusinessLayer.CLS_Numeric.Num2Text(Convert.ToDouble(cantidad) - cantidadChar) + " PESOS CON " + Mid(cantidadChar, Len(cantidadChar) - 1) + "/100 M.N."
                    If Not letra.Trim = String.Empty Then
                        Book.TablaActiva.disableControl(sender.ActiveCell.Value, letra)
                        Return True
                    End If
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Error al convertir el monto en letra: {0}", ex.Message))
        End Try

    End Function
    ''' <summary>
    ''' Covertir el monto seleccionado en letra para insertarlo en la seleccionada cuando un clic
    ''' </summary>
    ''' <param name="Sender">evento del click</param>
    Public Shared Function NumeroALetra(ByVal Book As Object, ByVal Sender As Object) As Boolean
        Try
            ' Only the text before the first comma of the active cell's formula is used as the
            ' amount.
            Dim selectedValues() As String = Sender.ActiveCell.Formula.Split(",")
            If selectedValues Is Nothing OrElse selectedValues.Count <= 0 OrElse String.IsNullOrEmpty(selectedValues(0)) Then
                MessageBox.Show("Seleccione una celda con un Monto para convertir en letra ")
                Return False
            End If
            Dim cantidad As String
            cantidad = selectedValues(0)

            ' Every period and dollar sign is removed, so a formula of "$1.234,56" ends up as
            ' "1234" after the split.
            cantidad = cantidad.Replace(".", String.Empty).Replace("$", String.Empty)

            If Book.TablaActiva IsNot Nothing Then
                Book.TablaActiva.AsignarLetra(Sender.ActiveCell.Value, cantidad)
                Return True
            End If


        Catch ex As Exception
            MessageBox.Show(String.Format("Error al convertir el monto en letra: {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Duracion del Evento
    ''' </summary>
    Public Shared Function EventoDuracPrecio(ByVal Book As Object, ByVal sender As Object) As Boolean
        ' Runs the three steps in this fixed order and ignores their results.
        Call DuracionEvento(Book, sender)
        Call RentaSalon(Book, sender)
        Call Totales(Book, sender)

    End Function

    Public Shared Function TecmDuracionEvento(ByVal Book As Object, ByVal sender As Object) As Boolean
        Try
            Dim item As Object
            Dim fechaMin As Date
            Dim fechainicio As Date
            Dim TECMTAB As Object = Nothing
            If Not Book Is Nothing Then

                ' Scans every concentrated item of every table. Only items whose base type is
                ' WS_TABLE are matched by field name, and a later match for the same name
                ' overwrites an earlier one.
                For Each x In Book.Tablas.Values
                    For Each item In x.concentrados
                        If item.GetType.BaseType.Name.ToString.Trim = "WS_TABLE" Then
                            Select Case item.Control.Tag.Campo.Nombre
                                Case "FECHAMINIMA"
                                    Try
                                        fechaMin = CType(item.Control, DateTimePicker).Value
                                    Catch ex As Exception
                                        MessageBox.Show("TecmDuracionEvento-Try_01" + ex.Message)
                                    End Try

                                Case "FECHAEVENTO"
                                    Try
                                        fechainicio = CType(item.Control, DateTimePicker).Value 'Es la fecha en la que inician las gestiones...
                                    Catch ex As Exception
                                        MessageBox.Show("TecmDuracionEvento-Try_02" + ex.Message)
                                    End Try

                                Case "STARTIME"
                                    Try
                                        TECMTAB = item
                                    Catch ex As Exception
                                        MessageBox.Show("TecmDuracionEvento-Try_03" + ex.Message)
                                    End Try

                            End Select
                        End If
                    Next

                Next
            End If
            ' A date whose picker is never found keeps Date's default value. When the minimum date
            ' is after the start date, the start moves forward one day: a minimum on day 10 and a
            ' start on day 8 makes the start day 9, so the count below is -1.
            If fechaMin > fechainicio Then
                fechainicio = DateAdd(DateInterval.Day, 1, fechainicio)
            End If
            Dim dias As Integer
            dias = DateDiff("d", fechaMin, fechainicio)

            If Not IsNothing(TECMTAB) Then
                ' Stores the day count in the CVE_EVENTNET value of the STARTIME item. If that
                ' item is missing, the count is dropped but True is still returned.
                TECMTAB.CVE_EVENTNET.Value = dias
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show("TecmDuracionEvento" + ex.Message + ", " + ex.StackTrace)
            Return False
        End Try

    End Function

End Class
