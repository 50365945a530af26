' Builds two invoice complement entities from stored operation data. GetComplementoNotarios first
' confirms that the property-description book exists. It then reads five books filtered by the
' operation id, in fixed order: property descriptions, operation data, notary data, acquirers and
' sellers. If any lookup comes back null or with no rows, the method returns Nothing, so a
' complement only ever comes back with all five parts filled. GetComplementoVentaVehiculos fetches
' a single record through a DAO and copies its fields onto the vehicle-sale entity, wrapping any
' failure in a new exception; the class's ConnectionString is handed to the book check and to that
' DAO.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.ValueObject
Imports CFDLib.Entities.NotariosPublicosEntity

Partial Public Class CLS_OperacionBAL

    ''' <summary>
    ''' Result is all-or-nothing: Nothing comes back when OperationId is zero or negative, when the
    ''' property-description book does not exist, or when any of the five book lookups is null or
    ''' empty; a partially filled entity is never returned.
    ''' </summary>
    Public Function GetComplementoNotarios(ByVal OperationId As Integer) As NotariosPublicosEntity
        If OperationId > 0 Then
            Dim ComNotPublic As New CLS_Book With {
                .ConnectionString = ConnectionString
            }

            ' Existence is checked only for the property-description book; the operation, notary,
            ' acquirer and seller books are queried below without a matching check.
            If ComNotPublic.ChkifBookExists(New CLS_DescInmueblesBAL().m_BookName) Then

                Dim ComplNotario As New NotariosPublicosEntity
                With ComplNotario
                    ' The version is fixed here and is not read from any stored row.
                    .Version = "1.0"
                    ' The filter is built by string concatenation of the integer id, so
                    ' OperationId 42 gives the filter "IdMovtoBook =42"; the same column name is
                    ' used for the operation and notary books.
                    Dim desinmu As New CLS_BookDataset(New CLS_DescInmueblesBAL().m_BookName, "IdMovtoBook =" & OperationId & "")
                    If desinmu IsNot Nothing Then
                        If desinmu.HeaderTable IsNot Nothing AndAlso desinmu.HeaderTable.Rows.Count > 0 Then
                            ' Each header row becomes one DescInmueble, appended in the order the
                            ' table returns the rows, so several properties can be attached to one
                            ' operation.
                            ComplNotario.DescInmuebles = New List(Of DescInmueble)
                            For Each row As DataRow In desinmu.HeaderTable.Rows
                                Dim dm As New DescInmueble
                                With dm
                                    ' Columns holding DBNull are skipped and the property keeps
                                    ' its default value; any conversion failure on assignment is
                                    ' not caught in this method and propagates to the caller.
                                    If Not IsDBNull(row("Calle")) Then
                                        .Calle = row("Calle")
                                    End If
                                    If Not IsDBNull(row("CodigoPostal")) Then
                                        .CodigoPostal = row("CodigoPostal")
                                    End If
                                    If Not IsDBNull(row("Colonia")) Then
                                        .Colonia = row("Colonia")
                                    End If
                                    If Not IsDBNull(row("Estado")) Then
                                        .Estado = row("Estado")
                                    End If
                                    If Not IsDBNull(row("Localidad")) Then
                                        .Localidad = row("Localidad")
                                    End If
                                    If Not IsDBNull(row("Municipio")) Then
                                        .Municipio = row("Municipio")
                                    End If
                                    If Not IsDBNull(row("NoExterior")) Then
                                        .NoExterior = row("NoExterior")
                                    End If
                                    If Not IsDBNull(row("NoInterior")) Then
                                        .NoInterior = row("NoInterior")
                                    End If
                                    If Not IsDBNull(row("Pais")) Then
                                        .Pais = row("Pais")
                                    End If
                                    If Not IsDBNull(row("Referencia")) Then
                                        .Referencia = row("Referencia")
                                    End If
                                    If Not IsDBNull(row("TipoInmueble")) Then
                                        .TipoInmueble = row("TipoInmueble")
                                    End If
                                End With
                                ComplNotario.DescInmuebles.Add(dm)
                            Next
                        Else
                            ' Having no property rows discards everything built so far; the later
                            ' books are not read at all.
                            Return Nothing
                        End If
                    Else
                        Return Nothing
                    End If

                    ' Only the first row of the operation-data book is used; any further rows for
                    ' the same id are ignored.
                    Dim datosOper As New CLS_BookDataset(New CLS_DatosOperacionBAL().m_BookName, "IdMovtoBook =" & OperationId & "")
                    If datosOper IsNot Nothing Then
                        If datosOper.HeaderTable IsNot Nothing AndAlso datosOper.HeaderTable.Rows.Count > 0 Then
                            ' A new DatosOperacion is created only after rows are confirmed, so
                            ' the property stays unset on the Nothing paths.
                            ComplNotario.DatosOeracion = New DatosOperacion
                            If Not IsDBNull(datosOper.HeaderTable.Rows(0)("FechaInstNotarial")) Then
                                ComplNotario.DatosOeracion.FechaInstNotarial = datosOper.HeaderTable.Rows(0)("FechaInstNotarial")
                            End If
                            If Not IsDBNull(datosOper.HeaderTable.Rows(0)("IVA")) Then
                                ComplNotario.DatosOeracion.IVA = datosOper.HeaderTable.Rows(0)("IVA")
                            End If
                            If Not IsDBNull(datosOper.HeaderTable.Rows(0)("MontoOperacion")) Then
                                ComplNotario.DatosOeracion.MontoOperacion = datosOper.HeaderTable.Rows(0)("MontoOperacion")
                            End If
                            If Not IsDBNull(datosOper.HeaderTable.Rows(0)("NumInstrumentoNotarial")) Then
                                ComplNotario.DatosOeracion.NumInstrumentoNotarial = datosOper.HeaderTable.Rows(0)("NumInstrumentoNotarial")
                            End If
                            If Not IsDBNull(datosOper.HeaderTable.Rows(0)("Subtotal")) Then
                                ComplNotario.DatosOeracion.Subtotal = datosOper.HeaderTable.Rows(0)("Subtotal")
                            End If
                        Else
                            ' An operation with property rows but no operation-data rows still
                            ' yields Nothing for the whole complement.
                            Return Nothing
                        End If
                    Else
                        Return Nothing
                    End If

                    ' Notary data is read the same way, first row only, so a second notary row for
                    ' the id has no effect.
                    Dim datosNot As New CLS_BookDataset(New CLS_DatosNotarioBAL().m_BookName, "IdMovtoBook =" & OperationId & "")
                    If datosNot IsNot Nothing Then
                        If datosNot.HeaderTable IsNot Nothing AndAlso datosNot.HeaderTable.Rows.Count > 0 Then
                            ComplNotario.DatosNotario = New DatosNotario
                            If Not IsDBNull(datosNot.HeaderTable.Rows(0)("Adscripcion")) Then
                                ComplNotario.DatosNotario.Adscripcion = datosNot.HeaderTable.Rows(0)("Adscripcion")
                            End If
                            If Not IsDBNull(datosNot.HeaderTable.Rows(0)("CURP")) Then
                                ComplNotario.DatosNotario.CURP = datosNot.HeaderTable.Rows(0)("CURP")
                            End If
                            If Not IsDBNull(datosNot.HeaderTable.Rows(0)("EntidadFederativa")) Then
                                ComplNotario.DatosNotario.EntidadFederativa = datosNot.HeaderTable.Rows(0)("EntidadFederativa")
                            End If
                            If Not IsDBNull(datosNot.HeaderTable.Rows(0)("NumNotaria")) Then
                                ComplNotario.DatosNotario.NumNotaria = datosNot.HeaderTable.Rows(0)("NumNotaria")
                            End If
                        Else
                            ' Missing notary data also aborts the whole complement, even though
                            ' property and operation data were already filled.
                            Return Nothing
                        End If
                    Else
                        Return Nothing
                    End If

                    ' Acquirers and sellers are filtered on IdMovto rather than IdMovtoBook, so
                    ' these two books are keyed by a different column name than the three above.
                    Dim datosadqui As New CLS_BookDataset(New CLS_DatosAdquirientesBAL().m_BookName, "IdMovto =" & OperationId & "")
                    If datosadqui IsNot Nothing Then
                        If datosadqui.HeaderTable IsNot Nothing AndAlso datosadqui.HeaderTable.Rows.Count > 0 Then
                            ' The co-ownership value is taken from the first row only, even when
                            ' several acquirer rows exist.
                            ComplNotario.DatosAdquiriente = New DatosAdquirientee
                            If Not IsDBNull(datosadqui.HeaderTable.Rows(0)("CoproSocConyugal")) Then
                                ComplNotario.DatosAdquiriente.CoproSocConyugalE = datosadqui.HeaderTable.Rows(0)("CoproSocConyugal")
                            End If
                            ' The row count selects the shape: two or more rows fill the co-owner
                            ' list with one entry per row, including Porcentaje; exactly one row
                            ' fills DatosUnAdquiriente instead. For example, three rows give a
                            ' list of three and leave DatosUnAdquiriente unset, while one row
                            ' leaves the list unset.
                            If datosadqui.HeaderTable.Rows.Count > 1 Then
                                ComplNotario.DatosAdquiriente.DatosAdquirientesCopSC = New List(Of DatosAdquirientesCopSC)
                                ' Every row, including the first, is added to the list, so the
                                ' list length equals the row count.
                                For Each row As DataRow In datosadqui.HeaderTable.Rows
                                    Dim copSC As New DatosAdquirientesCopSC
                                    With copSC
                                        If Not IsDBNull(row("ApellidoMaterno")) Then
                                            .ApellidoMaterno = row("ApellidoMaterno")
                                        End If
                                        If Not IsDBNull(row("ApellidoPaterno")) Then
                                            .ApellidoPaterno = row("ApellidoPaterno")
                                        End If
                                        If Not IsDBNull(row("CURP")) Then
                                            .CURP = row("CURP")
                                        End If
                                        If Not IsDBNull(row("Nombre")) Then
                                            .Nombre = row("Nombre")
                                        End If
                                        If Not IsDBNull(row("Porcentaje")) Then
                                            .Porcentaje = row("Porcentaje")
                                        End If
                                        If Not IsDBNull(row("RFC")) Then
                                            .RFC = row("RFC")
                                        End If
                                    End With
                                    ComplNotario.DatosAdquiriente.DatosAdquirientesCopSC.Add(copSC)
                                Next
                            ElseIf datosadqui.HeaderTable.Rows.Count = 1 Then
                                ' The single-acquirer form reads no Porcentaje column, so a
                                ' percentage stored on a lone row is not carried over.
                                ComplNotario.DatosAdquiriente.DatosUnAdquiriente = New DatosUnAdquiriente
                                If Not IsDBNull(datosadqui.HeaderTable.Rows(0)("ApellidoMaterno")) Then
                                    ComplNotario.DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno = datosadqui.HeaderTable.Rows(0)("ApellidoMaterno")
                                End If
                                If Not IsDBNull(datosadqui.HeaderTable.Rows(0)("ApellidoPaterno")) Then
                                    ComplNotario.DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno = datosadqui.HeaderTable.Rows(0)("ApellidoPaterno")
                                End If
                                If Not IsDBNull(datosadqui.HeaderTable.Rows(0)("CURP")) Then
                                    ComplNotario.DatosAdquiriente.DatosUnAdquiriente.CURP = datosadqui.HeaderTable.Rows(0)("CURP")
                                End If
                                If Not IsDBNull(datosadqui.HeaderTable.Rows(0)("Nombre")) Then
                                    ComplNotario.DatosAdquiriente.DatosUnAdquiriente.Nombre = datosadqui.HeaderTable.Rows(0)("Nombre")
                                End If
                                If Not IsDBNull(datosadqui.HeaderTable.Rows(0)("RFC")) Then
                                    ComplNotario.DatosAdquiriente.DatosUnAdquiriente.RFC = datosadqui.HeaderTable.Rows(0)("RFC")
                                End If
                            End If
                        Else
                            Return Nothing
                        End If
                    Else
                        Return Nothing
                    End If

                    ' Sellers follow the acquirer pattern: same filter column, co-ownership from
                    ' the first row, and the same count-based choice between list and single form.
                    Dim datosAjen As New CLS_BookDataset(New CLS_DatosEnajenantesBAL().m_BookName, "IdMovto =" & OperationId & "")
                    If datosAjen IsNot Nothing Then
                        If datosAjen.HeaderTable IsNot Nothing AndAlso datosAjen.HeaderTable.Rows.Count > 0 Then
                            ComplNotario.DatosEnajenante = New DatosEnajenante
                            If Not IsDBNull(datosAjen.HeaderTable.Rows(0)("CoproSocConyugal")) Then
                                ComplNotario.DatosEnajenante.CoproSocConyugalE = datosAjen.HeaderTable.Rows(0)("CoproSocConyugal")
                            End If
                            ' Two or more seller rows fill DatosEnajenanteCopSC with Porcentaje
                            ' per row; exactly one row fills DatosUnEnajenante without a
                            ' percentage.
                            If datosAjen.HeaderTable.Rows.Count > 1 Then
                                ComplNotario.DatosEnajenante.DatosEnajenanteCopSC = New List(Of DatosEnajenanteCopSC)
                                For Each row As DataRow In datosAjen.HeaderTable.Rows
                                    Dim copSC As New DatosEnajenanteCopSC
                                    With copSC
                                        If Not IsDBNull(row("ApellidoMaterno")) Then
                                            .ApellidoMaterno = row("ApellidoMaterno")
                                        End If
                                        If Not IsDBNull(row("ApellidoPaterno")) Then
                                            .ApellidoPaterno = row("ApellidoPaterno")
                                        End If
                                        If Not IsDBNull(row("CURP")) Then
                                            .CURP = row("CURP")
                                        End If
                                        If Not IsDBNull(row("Nombre")) Then
                                            .Nombre = row("Nombre")
                                        End If
                                        If Not IsDBNull(row("Porcentaje")) Then
                                            .Porcentaje = row("Porcentaje")
                                        End If
                                        If Not IsDBNull(row("RFC")) Then
                                            .RFC = row("RFC")
                                        End If
                                    End With
                                    ComplNotario.DatosEnajenante.DatosEnajenanteCopSC.Add(copSC)
                                Next
                            ElseIf datosAjen.HeaderTable.Rows.Count = 1 Then
                                ' Only reached with exactly one seller row, so Rows(0) is the lone
                                ' seller.
                                ComplNotario.DatosEnajenante.DatosUnEnajenante = New DatosUnEnajenante
                                If Not IsDBNull(datosAjen.HeaderTable.Rows(0)("ApellidoMaterno")) Then
                                    ComplNotario.DatosEnajenante.DatosUnEnajenante.ApellidoMaterno = datosAjen.HeaderTable.Rows(0)("ApellidoMaterno")
                                End If
                                If Not IsDBNull(datosAjen.HeaderTable.Rows(0)("ApellidoPaterno")) Then
                                    ComplNotario.DatosEnajenante.DatosUnEnajenante.ApellidoPaterno = datosAjen.HeaderTable.Rows(0)("ApellidoPaterno")
                                End If
                                If Not IsDBNull(datosAjen.HeaderTable.Rows(0)("CURP")) Then
                                    ComplNotario.DatosEnajenante.DatosUnEnajenante.CURP = datosAjen.HeaderTable.Rows(0)("CURP")
                                End If
                                If Not IsDBNull(datosAjen.HeaderTable.Rows(0)("Nombre")) Then
                                    ComplNotario.DatosEnajenante.DatosUnEnajenante.Nombre = datosAjen.HeaderTable.Rows(0)("Nombre")
                                End If
                                If Not IsDBNull(datosAjen.HeaderTable.Rows(0)("RFC")) Then
                                    ComplNotario.DatosEnajenante.DatosUnEnajenante.RFC = datosAjen.HeaderTable.Rows(0)("RFC")
                                End If
                            End If
                        Else
                            ' A missing seller book result is the last abort point; no seller rows
                            ' means no complement even with every other part present.
                            Return Nothing
                        End If
                    Else
                        Return Nothing
                    End If
                End With
                ' Reached only after all five books supplied rows, so DescInmuebles,
                ' DatosOeracion, DatosNotario, DatosAdquiriente and DatosEnajenante are all set
                ' here.
                Return ComplNotario
            End If
        End If
        ' Covers both a non-positive OperationId and a missing property-description book.
        Return Nothing
    End Function

    ''' <summary>
    ''' Both ids are forwarded to the DAO lookup; OperationId alone gates the call, and
    ''' OperationBookId is not range-checked here.
    ''' </summary>
    Public Function GetComplementoVentaVehiculos(ByVal OperationId As Integer, ByVal OperationBookId As Integer) As CFDLib.Entities.Complementos.VentaVehiculosEntity
        Try
            ' A zero or negative OperationId returns Nothing without touching the database; this
            ' path sits inside the Try but cannot raise.
            If OperationId > 0 Then
                ' The DAO is given this class's ConnectionString and is called with
                ' OperationBookId first and OperationId second.
                Dim ventaInfo As EntityObjects.Complementos.CLS_VentaVehiculosInfo = (New DataLayer.Complementos.CLS_VentaVehiculosDAO() With {
                                                                                     .ConnectionString = ConnectionString
                                                                                     }).GetComplementoByOperationId(OperationBookId, OperationId)
                ' No matching record from the DAO yields Nothing rather than an empty entity.
                If ventaInfo IsNot Nothing Then
                    Dim ventaVehiculos As New CFDLib.Entities.Complementos.VentaVehiculosEntity
                    With ventaVehiculos
                        ' Fields are copied one to one with no conversion, defaulting or
                        ' validation, so null or empty values in the stored record pass straight
                        ' through to the entity.
                        .Version = ventaInfo.Version
                        .ClaveVehicular = ventaInfo.ClaveVehicular
                        .NIV = ventaInfo.NIV
                        .AduanaNumero = ventaInfo.AduanaNumero
                        .AduanaFecha = ventaInfo.AduanaFecha
                        .Aduana = ventaInfo.Aduana
                    End With
                    Return ventaVehiculos
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If

        Catch ex As Exception
            ' Any exception from the DAO or the copying is replaced by a new Exception whose
            ' message is the Spanish prefix followed by the original message; only the message
            ' text is carried over, and the original exception object is not attached.
            Throw New Exception("Ocurrió un error al consultar el Complemento de Venta de vehículos: " & ex.Message)
        End Try
    End Function

End Class
