' Shared xBook helpers that reach into late-bound objects through CallByName, with member names
' and some keys fetched from StringLookup.dc. ValidateBookingForm reads a print type from the
' document and two flags from an object held by the controller. It shows Spanish notices and may
' clear flags and return False to stop the caller. DuracionEvento scans every sheet's cells for
' tagged date pickers and writes the whole-day span into a tagged day cell. The smaller helpers
' set, copy or increment one control's value, and every error is shown in a message box rather
' than rethrown.
Imports System.Windows.Forms

Partial Public Class xBook

#Region "Merge2Pdf - Actividades"

    ''' <summary>
    ''' Returns True to let the flow go on and False when a flag combination is rejected. Functions
    ''' here that end in a Catch with no Return fall off the end and yield the Boolean default,
    ''' False.
    ''' </summary>
    Private Shared Function ValidateBookingForm(ByVal document As Object, ByVal controller As Object) As Boolean
        Try
            ' Only when this nested holder on the document exists does any check run; otherwise
            ' control goes straight to Return True.
            If CallByName(CallByName(document, StringLookup.dc(1078668695), CallType.Get), StringLookup.dc(1078660334), CallType.Get) IsNot Nothing Then
                ' The print type is an indexed Get with a key argument. If that entry is Nothing,
                ' ToString throws, the Catch shows the error, and the function yields False.
                Dim StrTipoImpresion As String = CallByName(CallByName(CallByName(document, StringLookup.dc(1078668695), CallType.Get), StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078717708)).ToString.Trim
                ' The same looked-up property name is read twice in a chain to reach the flag
                ' holder.
                Dim objMF As Object = CallByName(CallByName(controller, StringLookup.dc(1078717754), CallType.Get), StringLookup.dc(1078717754), CallType.Get)

                If objMF IsNot Nothing Then
                    If Not String.IsNullOrEmpty(StrTipoImpresion) Then
                        ' VB's string = treats Nothing and "" alike, so the = "" tests below also
                        ' match a flag that CStr turned into Nothing.
                        Dim StrGenerarBookMF As String = CStr(CallByName(CallByName(objMF, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078717743)))
                        Dim StrGenerarReporteMF As String = CStr(CallByName(CallByName(objMF, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078717661)))
                        ' Cases are tried in order and the first match wins. A print type matching
                        ' none of the three falls through to Return True with no message.
                        Select Case StrTipoImpresion
                            Case "MF_CORRECTO"
                                ' Book flag "TRUE" plus this report value is rejected: the user is
                                ' told one PDF is made, the report key is passed with String.Empty
                                ' to a method on the holder, and False is returned.
                                If StrGenerarBookMF = "TRUE" And StrGenerarReporteMF = StringLookup.dc(1078717595) Then
                                    MessageBox.Show("Se generará un documento 'PDF' con el nombre asignado la carpeta del Libro.", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    CallByName(CallByName(objMF, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078717661), String.Empty)
                                    Return False
                                ElseIf StrGenerarBookMF = "TRUE" And StrGenerarReporteMF = StringLookup.dc(1078717560) Then
                                    MessageBox.Show("Se generarán 2 documentos 'PDF'. El documento 'ReporteActividades.pdf' junto a los archivos fuentes y el Libro con el nombre asignado a la carpeta del Libro.", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    CallByName(CallByName(objMF, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078717661), String.Empty)
                                    Return False
                                ElseIf StrGenerarBookMF = "" And StrGenerarReporteMF = StringLookup.dc(1078717595) Then
                                    ' This branch only warns; execution continues to Return True.
                                    Dim BookMF_Actividades As System.Data.DataTable = CallByName(CallByName(objMF, StringLookup.dc(1078660189), CallType.Get), StringLookup.dc(1078718412), CallType.Get)
                                    If BookMF_Actividades IsNot Nothing Then
                                        ' DataTable.Select returns an empty array, not Nothing,
                                        ' when no row has status '2'. The Length test therefore
                                        ' decides whether the 'CANCELADO' notice appears.
                                        Dim selectCanceladas() As DataRow = BookMF_Actividades.Select("col_estado_campo = '2'")
                                        If selectCanceladas IsNot Nothing Then
                                            If selectCanceladas.Length > 0 Then
                                                MessageBox.Show("Existe 1 ó más actividades que están 'Canceladas'" & vbCrLf & "Se generará el documento ReporteActividades.PDF con la marca de agua 'CANCELADO'", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                            End If
                                        End If
                                    End If
                                End If

                            ' In this case an empty book flag is rejected (report key cleared,
                            ' False returned), while book flag "TRUE" only warns about rows with
                            ' status '5'.
                            Case StringLookup.dc(1078717695)
                                If StrGenerarBookMF = "" And StrGenerarReporteMF = StringLookup.dc(1078717595) Then
                                    MessageBox.Show(StringLookup.dc(1078718228), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    CallByName(CallByName(objMF, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078717661), String.Empty)
                                    Return False
                                End If
                                ' Reached only when the rejection above did not fire, because that
                                ' branch returns.
                                If StrGenerarBookMF = "TRUE" And StrGenerarReporteMF = StringLookup.dc(1078717595) Then
                                    Dim BookMF_Actividades As System.Data.DataTable = CallByName(CallByName(objMF, StringLookup.dc(1078660189), CallType.Get), StringLookup.dc(1078718412), CallType.Get)
                                    If BookMF_Actividades IsNot Nothing Then
                                        Dim selectActual() As DataRow = BookMF_Actividades.Select("col_estado_campo = '5'")
                                        If selectActual IsNot Nothing Then
                                            If selectActual.Length > 0 Then
                                                MessageBox.Show("Existe 1 ó más actividades que están 'En Proceso'" & vbCrLf & "Se generará el documento ReporteActividades.PDF con la marca de agua 'PARCIAL'", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                            End If
                                        End If
                                    End If
                                End If

                            ' This case checks the same report value under both book-flag states.
                            ' Since the two tests differ only on the book flag, at most one of the
                            ' two notices is shown.
                            Case StringLookup.dc(1078717684)
                                If StrGenerarBookMF = "" And StrGenerarReporteMF = StringLookup.dc(1078717595) Then
                                    Dim BookMF_Actividades As System.Data.DataTable = CallByName(CallByName(objMF, StringLookup.dc(1078660189), CallType.Get), StringLookup.dc(1078718412), CallType.Get)
                                    If BookMF_Actividades IsNot Nothing Then
                                        Dim selectCanceladas() As DataRow = BookMF_Actividades.Select("col_estado_campo = '2'")
                                        If selectCanceladas IsNot Nothing Then
                                            If selectCanceladas.Length > 0 Then
                                                MessageBox.Show("Existe 1 ó más actividades que están 'Canceladas'" & vbCrLf & "Se generará el documento ReporteActividades.PDF con la marca de agua 'CANCELADO'", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                            End If
                                        End If
                                    End If
                                End If
                                If StrGenerarBookMF = "TRUE" And StrGenerarReporteMF = StringLookup.dc(1078717595) Then
                                    Dim BookMF_Actividades As System.Data.DataTable = CallByName(CallByName(objMF, StringLookup.dc(1078660189), CallType.Get), StringLookup.dc(1078718412), CallType.Get)
                                    If BookMF_Actividades IsNot Nothing Then
                                        Dim selectActual() As DataRow = BookMF_Actividades.Select("col_estado_campo = '5'")
                                        If selectActual IsNot Nothing Then
                                            If selectActual.Length > 0 Then
                                                MessageBox.Show("Existe 1 ó más actividades que están 'En Proceso'" & vbCrLf & "Se generará el documento ReporteActividades.PDF con la marca de agua 'PARCIAL'", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                            End If
                                        End If
                                    End If
                                End If

                        End Select
                    Else
                        ' An empty print type resets both the book key and the report key with
                        ' String.Empty. Execution then still reaches Return True.
                        MessageBox.Show(StringLookup.dc(1078717975), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        CallByName(CallByName(objMF, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078717743), String.Empty)
                        CallByName(CallByName(objMF, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078717661), String.Empty)
                    End If
                End If
            End If
            ' Also reached when the holder, objMF or the print type's case is absent, so missing
            ' pieces never block the caller.
            Return True
        Catch ex As Exception
            ' No Return follows, so an exception anywhere above makes the function yield False.
            MessageBox.Show(String.Format("Error al realizar el Calculo del Libro 'Merge2Pdf': {0}.", ex.Message))
        End Try
    End Function

#End Region


    ''' <summary>
    ''' Shows a fixed message box and returns True unconditionally.
    ''' </summary>
    Private Shared Function ShowWelcomeMessage() As Boolean

        MsgBox("ENTRO MERGE2PDF")

        Return True

    End Function

    ''' <summary>
    ''' Shows a looked-up message, then assigns a fixed looked-up string to the property of the
    ''' object returned by the control's property. It yields False if either step throws.
    ''' </summary>
    Private Shared Function InitializeControl(ByVal control As Object) As Boolean
        Try
            MsgBox(StringLookup.dc(1078714752))
            CallByName(CallByName(control, StringLookup.dc(1078664996), CallType.Get), StringLookup.dc(1078660789), CallType.Let, StringLookup.dc(1078714716))
            Return True
        Catch ex As Exception
            MessageBox.Show(StringLookup.dc(1078714704) & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reads a sub-property of the control's current value and writes it back into that same value
    ''' property. A Nothing control is skipped and still returns True.
    ''' </summary>
    Private Shared Function SetControlText(ByVal control As Object) As Boolean
        Try
            If control IsNot Nothing Then
                CallByName(CallByName(control, StringLookup.dc(1078664996), CallType.Get), StringLookup.dc(1078660789), CallType.Let, CallByName(CallByName(CallByName(control, StringLookup.dc(1078664996), CallType.Get), StringLookup.dc(1078660789), CallType.Get), StringLookup.dc(1078714739), CallType.Get))
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show(StringLookup.dc(1078714725) & ex.Message)
        End Try
    End Function

#Region "Calculo de IndiceProductividad"

    ''' <summary>
    ''' Increments the control's value by one hundredth and stores it back as text; the document
    ''' argument is not read.
    ''' </summary>
    Private Shared Function AddRoundedAmount(ByVal document As Object, ByVal control As Object) As Boolean
        Try
            If control IsNot Nothing Then
                ' Convert.ToDecimal parses with the current culture, so an empty or non-numeric
                ' value throws and the function yields False. Decimal.Round uses banker's
                ' rounding: 0.115 becomes 0.125, which rounds to 0.12.
                Dim decIndiceProductividad As Decimal = Decimal.Round(Convert.ToDecimal(CallByName(CallByName(control, StringLookup.dc(1078664996), CallType.Get), StringLookup.dc(1078660789), CallType.Get)) + 0.01D, 2)
                CallByName(CallByName(control, StringLookup.dc(1078664996), CallType.Get), StringLookup.dc(1078660789), CallType.Let, decIndiceProductividad.ToString)
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show("Error al Generar el Calculo para el Índice de Productividad " & ex.Message)
        End Try
    End Function

#End Region

    Private Shared Sub ReservedPlaceholder(ByVal value As String)
    End Sub

#Region "DuracionEvento - Actividades"
    ''' <summary>
    ''' Makes one pass over all sheets and cells, remembering the start date, end date and day-count
    ''' cell by their formula tag. It then computes the span in days and writes it into the day
    ''' cell.
    ''' </summary>
    Public Shared Function DuracionEvento(ByVal Book As Object, ByVal sender As Object) As Boolean
        Dim obj As Object = Nothing
        Dim FechaInicial As DateTime
        Dim FechaFinal As DateTime
        Dim ObjDia As Object = Nothing
        Try
            Dim Formulas As Object
            If Book IsNot Nothing Then


                ' The sheet collection comes from two chained properties of Book; each sheet's
                ' cells come from one further property.
                For Each Sheets As Object In CallByName(CallByName(Book, StringLookup.dc(1078714657), CallType.Get), StringLookup.dc(1078714573), CallType.Get)
                    For Each obj In CallByName(Sheets, StringLookup.dc(1078664990), CallType.Get)
                        ' Matching is on the name of the immediate base type only. A cell class
                        ' deriving from CellPointer through an intermediate class is skipped.
                        If obj.GetType.BaseType.Name.ToString.Trim = "CellPointer" Then

                            ' The tag is read through four chained properties and compared
                            ' late-bound with the string literals below. If several cells share a
                            ' tag, the last one visited wins.
                            Formulas = CallByName(CallByName(CallByName(CallByName(obj, StringLookup.dc(1078714604), CallType.Get), StringLookup.dc(1078714592), CallType.Get), StringLookup.dc(1078657253), CallType.Get), StringLookup.dc(1078695501), CallType.Get)
                            If Formulas = "SPC_FECHA_INICIAL" Then
                                Try
                                    ' If the cell's Control is not a DateTimePicker, the cast
                                    ' throws and the local Catch reports it. FechaInicial keeps
                                    ' DateTime.MinValue, and the loop continues.
                                    FechaInicial = CType(obj.Control, DateTimePicker).Value

                                Catch ex As Exception
                                    MessageBox.Show("Error al Capturar la Fecha Inicial del Evento" & ex.Message)
                                End Try

                            ElseIf Formulas = "SPC_FECHA_FINAL" Then
                                Try
                                    FechaFinal = CType(obj.Control, DateTimePicker).Value
                                Catch ex As Exception
                                    MessageBox.Show("Error al Capturar la Fecha Final del Evento" & ex.Message)
                                End Try

                            ElseIf Formulas = "SPC_DIAS" Then
                                Try
                                    ObjDia = obj
                                Catch ex As Exception
                                    MessageBox.Show("Error al Capturar el objeto de dias del Evento" & ex.Message)
                                End Try

                            End If

                        End If
                    Next
                Next

            End If


            ' An end earlier than the start is treated as crossing midnight. For example, a start
            ' at 22:00 and an end at 06:00 on the same date moves the end to 06:00 the next day.
            If FechaInicial > FechaFinal Then
                FechaFinal = DateAdd(DateInterval.Day, 1, FechaFinal)
            End If
            ' DateDiff with "d" counts calendar-day boundaries and ignores time of day, so the
            ' overnight example gives 1. If neither picker is found, both dates are MinValue and
            ' the result is 0.
            Dim longitud As Integer = DateDiff("d", FechaInicial, FechaFinal)
            If Not IsNothing(ObjDia) Then
                ' The Integer count is assigned to the day cell's value property. Without a tagged
                ' day cell the count is computed but discarded.
                CallByName(CallByName(ObjDia, StringLookup.dc(1078664996), CallType.Get), StringLookup.dc(1078660789), CallType.Let, longitud)
            End If


            Return True
        Catch err As Exception
            ' Unlike the other helpers, this one returns False explicitly and includes the stack
            ' trace in the message.
            MessageBox.Show("Error al Calcular las las Fechas Erroneas del Documento: " & err.Message() & vbCrLf & " En la Pila: " & err.StackTrace)
            Return False
        End Try

    End Function
#End Region


End Class
