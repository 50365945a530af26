' Builds two invoice complement entities for one operation from stored per-operation data.
' GetComplementoNotarios reads five books in a fixed sequence, each filtered by the operation id:
' property descriptions, operation data, notary data, buyers and sellers. It copies non-null
' columns into a NotariosPublicosEntity, and if any of those books yields no rows the whole result
' is Nothing. GetComplementoVentaVehiculos asks a vehicle-sale DAO for one record and maps its
' fields one to one. Both methods hand the instance's ConnectionString to the object they create,
' and both return Nothing for an operation id of zero or less.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports XMLService.EntityObjects
Imports CFDLib.Entities.CFDI.Schemas
Imports CoreFoundation
Imports System.Data.SqlClient
Imports CoreFoundation.DataAccess
Imports CFDLib.Entities.Complementos
Imports CFDLib.Entities
Imports System.Web.Services.Protocols
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Partial Public Class CLS_OperacionBAL
    ''' <summary>
    ''' Returns a fully populated notary complement or Nothing; there is no partially filled result.
    ''' The only existence check made up front is for the property-description book; the other four
    ''' books are simply queried, and an empty result from any of them aborts the build.
    ''' </summary>
    Public Function GetComplementoNotarios(OperationId As Integer) As CFDLib.Entities.NotariosPublicosEntity.NotariosPublicosEntity

        ' Zero and negative ids skip every lookup and fall through to the final Return Nothing at
        ' the end of the method.
        If OperationId > 0 Then

            Dim book As New CLS_Book
            ' The book helper needs the instance connection string before ChkifBookExists can
            ' query for the book name.
            book.ConnectionString = Me.ConnectionString

            ' m_BookName is read from a throwaway CLS_DescInmueblesBAL instance, and the same name
            ' is queried again just below. Every book in this method is located the same way,
            ' through a new BAL object of its section.
            If book.ChkifBookExists(New CLS_DescInmueblesBAL().m_BookName) Then

                Dim _Notario As New CFDLib.Entities.NotariosPublicosEntity.NotariosPublicosEntity
                With _Notario
                    ' The version string is fixed here and does not come from any book.
                    .Version = "1.0"
                    'colonia calle codigoPostal estado localidad municipio no_exterior no_interior pais referencia tipoInmueble
                    Dim bookData As New CLS_BookDataset(New CLS_DescInmueblesBAL().m_BookName, "OperationId = " & OperationId & "")
                    ' The same three-part guard recurs for every book: a null dataset, a null
                    ' header table or zero rows each return Nothing at once, discarding sections
                    ' already filled in, so the order of the reads does not change the outcome.
                    If Not bookData Is Nothing AndAlso Not bookData.HeaderTable Is Nothing AndAlso bookData.HeaderTable.Rows.Count > 0 Then
                        .DescInmuebles = New System.Collections.Generic.List(Of CFDLib.Entities.NotariosPublicosEntity.DescInmueble)
                        ' Every row becomes one DescInmueble in table order; for example, three
                        ' rows for an operation give a three-entry list.
                        For Each row As DataRow In bookData.HeaderTable.Rows
                            Dim nuevo As New CFDLib.Entities.NotariosPublicosEntity.DescInmueble
                            With nuevo
                                ' Each column is copied only when it is not DBNull, so a null
                                ' leaves the property at its default. A column absent from the
                                ' table makes the DataRow indexer throw instead of being skipped.
                                ' Row values are Object and are converted to the property type at
                                ' run time, so a value that cannot convert raises an exception
                                ' here.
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
                            ' Refers to the outer With block, so each finished DescInmueble is
                            ' appended to the entity's list.
                            .DescInmuebles.Add(nuevo)
                        Next
                    Else
                        Return Nothing
                    End If

                    'fechaInstNotarial iva montoOperacion numInstrumentoNotarial subtotal
                    bookData = New CLS_BookDataset(New CLS_DatosOperacionBAL().m_BookName, "OperationId = " & OperationId & "")
                    ' Operation data is treated as one record: only row 0 is read, and any extra
                    ' rows for the same operation are silently ignored.
                    If Not bookData Is Nothing AndAlso Not bookData.HeaderTable Is Nothing AndAlso bookData.HeaderTable.Rows.Count > 0 Then
                        .DatosOeracion = New CFDLib.Entities.NotariosPublicosEntity.DatosOperacion

                        ' Null-checked copies of the first row, following the same rule as the
                        ' property columns; a null date or amount keeps the property default.
                        If Not IsDBNull(bookData.HeaderTable.Rows(0).Item("FechaInstNotarial")) Then
                            .DatosOeracion.FechaInstNotarial = bookData.HeaderTable.Rows(0).Item("FechaInstNotarial")
                        End If
                        If Not IsDBNull(bookData.HeaderTable.Rows(0).Item("IVA")) Then
                            .DatosOeracion.IVA = bookData.HeaderTable.Rows(0).Item("IVA")
                        End If
                        If Not IsDBNull(bookData.HeaderTable.Rows(0).Item("MontoOperacion")) Then
                            .DatosOeracion.MontoOperacion = bookData.HeaderTable.Rows(0).Item("MontoOperacion")
                        End If
                        If Not IsDBNull(bookData.HeaderTable.Rows(0).Item("NumInstrumentoNotarial")) Then
                            .DatosOeracion.NumInstrumentoNotarial = bookData.HeaderTable.Rows(0).Item("NumInstrumentoNotarial")
                        End If
                        If Not IsDBNull(bookData.HeaderTable.Rows(0).Item("Subtotal")) Then
                            .DatosOeracion.Subtotal = bookData.HeaderTable.Rows(0).Item("Subtotal")
                        End If
                    Else
                        Return Nothing
                    End If

                    ' Notary data is likewise a single-record section taken from row 0 of its
                    ' book.
                    bookData = New CLS_BookDataset(New CLS_DatosNotarioBAL().m_BookName, "OperationId = " & OperationId & "")
                    If Not bookData Is Nothing AndAlso Not bookData.HeaderTable Is Nothing AndAlso bookData.HeaderTable.Rows.Count > 0 Then
                        .DatosNotario = New CFDLib.Entities.NotariosPublicosEntity.DatosNotario

                        ' Only these four columns are mapped; any other columns in the notary book
                        ' are not read.
                        If Not IsDBNull(bookData.HeaderTable.Rows(0).Item("Adscripcion")) Then
                            .DatosNotario.Adscripcion = bookData.HeaderTable.Rows(0).Item("Adscripcion")
                        End If
                        If Not IsDBNull(bookData.HeaderTable.Rows(0).Item("CURP")) Then
                            .DatosNotario.CURP = bookData.HeaderTable.Rows(0).Item("CURP")
                        End If
                        If Not IsDBNull(bookData.HeaderTable.Rows(0).Item("EntidadFederativa")) Then
                            .DatosNotario.EntidadFederativa = bookData.HeaderTable.Rows(0).Item("EntidadFederativa")
                        End If
                        If Not IsDBNull(bookData.HeaderTable.Rows(0).Item("NumNotaria")) Then
                            .DatosNotario.NumNotaria = bookData.HeaderTable.Rows(0).Item("NumNotaria")
                        End If
                    Else
                        Return Nothing
                    End If

                    bookData = New CLS_BookDataset(New CLS_DatosAdquirientesBAL().m_BookName, "operationId = " & OperationId & "")
                    ' A non-empty buyer book always creates DatosAdquiriente. Which nested part
                    ' gets filled depends on the number of rows, as checked below.
                    If Not bookData Is Nothing AndAlso Not bookData.HeaderTable Is Nothing AndAlso bookData.HeaderTable.Rows.Count > 0 Then
                        .DatosAdquiriente = New CFDLib.Entities.NotariosPublicosEntity.DatosAdquirientee

                        ' CoproSocConyugalE is taken from the first row only, even when several
                        ' buyers are present, so the other rows' values for it are never read.
                        If Not IsDBNull(bookData.HeaderTable.Rows(0).Item("CoproSocConyugalE")) Then
                            .DatosAdquiriente.CoproSocConyugalE = bookData.HeaderTable.Rows(0).Item("CoproSocConyugalE")
                        End If
                        ' Row count selects the shape. Two or more rows fill the co-ownership list
                        ' from every row, including row 0, and each entry carries Porcentaje.
                        ' Exactly one row fills DatosUnAdquiriente instead, with no Porcentaje.
                        ' For two rows the list holds two entries and DatosUnAdquiriente stays
                        ' unset.
                        If bookData.HeaderTable.Rows.Count > 1 Then
                            .DatosAdquiriente.DatosAdquirientesCopSC = New System.Collections.Generic.List(Of CFDLib.Entities.NotariosPublicosEntity.DatosAdquirientesCopSC)
                            For Each row As DataRow In bookData.HeaderTable.Rows
                                Dim nuevo As New CFDLib.Entities.NotariosPublicosEntity.DatosAdquirientesCopSC
                                With nuevo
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
                                    ' Percentages are copied row by row as stored; nothing here
                                    ' checks that they add up to any total.
                                    If Not IsDBNull(row("Porcentaje")) Then
                                        .Porcentaje = row("Porcentaje")
                                    End If
                                    If Not IsDBNull(row("RFC")) Then
                                        .RFC = row("RFC")
                                    End If
                                End With
                                .DatosAdquiriente.DatosAdquirientesCopSC.Add(nuevo)
                            Next
                        ElseIf bookData.HeaderTable.Rows.Count = 1 Then
                            ' Single-buyer case: the same columns as the list entries except
                            ' Porcentaje, all read from row 0.
                            .DatosAdquiriente.DatosUnAdquiriente = New CFDLib.Entities.NotariosPublicosEntity.DatosUnAdquiriente
                            If Not IsDBNull(bookData.HeaderTable.Rows(0).Item("ApellidoMaterno")) Then
                                .DatosAdquiriente.DatosUnAdquiriente.ApellidoMaterno = bookData.HeaderTable.Rows(0).Item("ApellidoMaterno")
                            End If
                            If Not IsDBNull(bookData.HeaderTable.Rows(0).Item("ApellidoPaterno")) Then
                                .DatosAdquiriente.DatosUnAdquiriente.ApellidoPaterno = bookData.HeaderTable.Rows(0).Item("ApellidoPaterno")
                            End If
                            If Not IsDBNull(bookData.HeaderTable.Rows(0).Item("CURP")) Then
                                .DatosAdquiriente.DatosUnAdquiriente.CURP = bookData.HeaderTable.Rows(0).Item("CURP")
                            End If
                            If Not IsDBNull(bookData.HeaderTable.Rows(0).Item("Nombre")) Then
                                .DatosAdquiriente.DatosUnAdquiriente.Nombre = bookData.HeaderTable.Rows(0).Item("Nombre")
                            End If
                            If Not IsDBNull(bookData.HeaderTable.Rows(0).Item("RFC")) Then
                                .DatosAdquiriente.DatosUnAdquiriente.RFC = bookData.HeaderTable.Rows(0).Item("RFC")
                            End If
                        End If

                    Else
                        Return Nothing
                    End If


                    ' The seller book follows exactly the buyer logic, with the same columns and
                    ' the same row-count switch, so a change to one branch usually needs a
                    ' matching change in the other.
                    bookData = New CLS_BookDataset(New CLS_DatosEnajenantesBAL().m_BookName, "operationId = " & OperationId & "")
                    If Not bookData Is Nothing AndAlso Not bookData.HeaderTable Is Nothing AndAlso bookData.HeaderTable.Rows.Count > 0 Then
                        .DatosEnajenante = New CFDLib.Entities.NotariosPublicosEntity.DatosEnajenante

                        ' As with buyers, the co-ownership flag comes from the first seller row
                        ' alone.
                        If Not IsDBNull(bookData.HeaderTable.Rows(0).Item("CoproSocConyugalE")) Then
                            .DatosEnajenante.CoproSocConyugalE = bookData.HeaderTable.Rows(0).Item("CoproSocConyugalE")
                        End If
                        ' Two or more seller rows produce DatosEnajenanteCopSC entries from all
                        ' rows. One row produces DatosUnEnajenante. Zero rows never get here
                        ' because of the guard above.
                        If bookData.HeaderTable.Rows.Count > 1 Then
                            .DatosEnajenante.DatosEnajenanteCopSC = New System.Collections.Generic.List(Of CFDLib.Entities.NotariosPublicosEntity.DatosEnajenanteCopSC)
                            For Each row As DataRow In bookData.HeaderTable.Rows
                                Dim nuevo As New CFDLib.Entities.NotariosPublicosEntity.DatosEnajenanteCopSC
                                With nuevo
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
                                .DatosEnajenante.DatosEnajenanteCopSC.Add(nuevo)
                            Next
                        ElseIf bookData.HeaderTable.Rows.Count = 1 Then
                            ' Single-seller case mirrors the single-buyer mapping, without
                            ' Porcentaje.
                            .DatosEnajenante.DatosUnEnajenante = New CFDLib.Entities.NotariosPublicosEntity.DatosUnEnajenante
                            If Not IsDBNull(bookData.HeaderTable.Rows(0).Item("ApellidoMaterno")) Then
                                .DatosEnajenante.DatosUnEnajenante.ApellidoMaterno = bookData.HeaderTable.Rows(0).Item("ApellidoMaterno")
                            End If
                            If Not IsDBNull(bookData.HeaderTable.Rows(0).Item("ApellidoPaterno")) Then
                                .DatosEnajenante.DatosUnEnajenante.ApellidoPaterno = bookData.HeaderTable.Rows(0).Item("ApellidoPaterno")
                            End If
                            If Not IsDBNull(bookData.HeaderTable.Rows(0).Item("CURP")) Then
                                .DatosEnajenante.DatosUnEnajenante.CURP = bookData.HeaderTable.Rows(0).Item("CURP")
                            End If
                            If Not IsDBNull(bookData.HeaderTable.Rows(0).Item("Nombre")) Then
                                .DatosEnajenante.DatosUnEnajenante.Nombre = bookData.HeaderTable.Rows(0).Item("Nombre")
                            End If
                            If Not IsDBNull(bookData.HeaderTable.Rows(0).Item("RFC")) Then
                                .DatosEnajenante.DatosUnEnajenante.RFC = bookData.HeaderTable.Rows(0).Item("RFC")
                            End If
                        End If

                    Else
                        Return Nothing
                    End If
                End With
                ' Reached only when all five books returned at least one row for the operation.
                Return _Notario
            End If
        End If
        ' Covers a non-positive id or a missing property-description book.
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps one stored vehicle-sale record to a VentaVehiculosEntity. It returns Nothing when
    ''' OperationId is not positive or when the DAO returns no record. OperationBookId is not
    ''' range-checked here and is passed through as given.
    ''' </summary>
    Public Function GetComplementoVentaVehiculos(OperationId As Integer, OperationBookId As Integer) As VentaVehiculosEntity
        Try
            If OperationId > 0 Then
                Dim dao As New DataLayer.Complementos.CLS_VentaVehiculosDAO
                dao.ConnectionString = ConnectionString
                ' The DAO takes the book id first and the operation id second, the reverse of this
                ' method's parameter order.
                Dim info As EntityObjects.Complementos.CLS_VentaVehiculosInfo = dao.GetComplementoByOperationId(OperationBookId, OperationId)
                If info IsNot Nothing Then
                    ' The six fields are copied as they are, with no null handling or conversion
                    ' in this method.
                    Dim complemento As New VentaVehiculosEntity
                    With complemento
                        .Version = info.Version
                        .ClaveVehicular = info.ClaveVehicular
                        .NIV = info.NIV
                        .AduanaNumero = info.AduanaNumero
                        .AduanaFecha = info.AduanaFecha
                        .Aduana = info.Aduana
                    End With
                    Return complemento
                End If
            End If
            Return Nothing
        Catch ex As Exception
            ' Any failure, from the DAO or the mapping, is rethrown as a plain Exception whose
            ' message is the original message prefixed with the method name. The original
            ' exception is not attached as InnerException, so its type and stack trace do not
            ' reach the caller.
            Throw New Exception("GetComplementoVentaVehiculos: " & ex.Message)
        End Try
    End Function


End Class
