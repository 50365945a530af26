' Reads and writes the general-data header records of one book, mapping each table row to a
' CLS_DatosGenerales_Info entity and back. The constructor sets the connection string and the
' physical header table from global configuration, and every query method depends on those two
' values. Reads select from HeaderTableName and treat only rows with a positive NUM_DOC as live;
' Delete hides a row by negating its NUM_DOC rather than removing it. Writes build an ordered list
' of column, value and type triples and hand it, with BookName, to the eBOOK InsertinBook and
' UpdateinBook functions. The column mapping appears three times, in the row reader, Insert and
' Update, and the three must stay in step.
Namespace DataLayer.DIOT
Public Class CLS_DatosGenerales_DAL

    ''' <summary>
    ''' Logical book name: passed as-is to InsertinBook and UpdateinBook, and used as the key when
    ''' the constructor looks up the physical header table.
    ''' </summary>
    Public Const BookName As String = "gAduana_DatosGenerales"
    ''' <summary>
    ''' Table that the reads and Delete query. The initializer runs before the constructor body, so
    ''' this holds BookName unless the constructor replaces it with the name returned by
    ''' GetHeaderTableName.
    ''' </summary>
    Public HeaderTableName As String = BookName

    Private m_ConnectionString As String
    ''' <summary>
    ''' Nothing until the constructor finds a configured connection string; callers may also set it
    ''' afterwards, and every query method passes it straight to SqlHelper or the eBOOK functions.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return m_ConnectionString
        End Get
        Set(ByVal value As String)
            Me.m_ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Constructor de la clase
    ''' </summary>
    Sub New()
        ' Both values are filled only when global configuration exists and carries a non-empty
        ' connection string; otherwise ConnectionString stays Nothing and HeaderTableName stays
        ' BookName, and the query methods run with those values.
        If (LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)) Then
            Me.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString

            ' The physical header table is resolved from BookName, so HeaderTableName may differ
            ' from the book name that Insert and Update pass on.
            Dim tmpCLS_MAESTRA As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            Me.HeaderTableName = tmpCLS_MAESTRA.GetHeaderTableName(BookName)
        End If
    End Sub

    ''' <summary>
    ''' Returns every live header row as a DataTable, or Nothing when the query yields no table or
    ''' no rows, so callers must test for Nothing rather than for an empty table.
    ''' </summary>
    Public Function GetEntityObject() As DataTable

        Try
            ' The NUM_DOC > 0 condition leaves out rows whose NUM_DOC Delete has negated.
            Dim Sql As String = String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0", Me.HeaderTableName)
            Dim Dt As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Sql, Me.ConnectionString)
            If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
                Return Dt
            End If

            Return Nothing
        Catch ex As Exception
            ' Any failure is rethrown as a plain Exception whose message is prefixed with the
            ' class and method name; only the message text is carried into the new exception.
            Dim resulterror As String = String.Format("CLS_DatosGenerales_DAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(resulterror)
            Throw New Exception(resulterror)
        End Try

    End Function

    ''' <summary>
    ''' Copies one DataRow into a new entity. Each column is copied only when it is not DBNull, so a
    ''' null column leaves the entity property at its default value. The assignments from Object to
    ''' typed properties rely on implicit conversion, so a value that cannot convert raises an
    ''' exception, which the Catch below rewraps with the method prefix.
    ''' </summary>
    Public Function GetEntityObject(ByVal Row As System.Data.DataRow) As EntityObjects.DIOT.CLS_DatosGenerales_Info

        Try

            ' A missing row is rejected up front; the message that reaches the caller is this text
            ' prefixed by the Catch below.
            If Row Is Nothing Then
                Throw New Exception("No recibí los datos para llenar el objeto entidad.")
            End If

            Dim tmpEntidad As New EntityObjects.DIOT.CLS_DatosGenerales_Info

            If Row IsNot Nothing Then

                With tmpEntidad

                    ' Row.Item by column name throws when the column is absent, so every column
                    ' read here, except NUM_DOC, must exist in the row's table.
                    If Not IsDBNull(Row.Item("Clave")) Then
                        .Clave = Row.Item("Clave")
                    End If
                    If Not IsDBNull(Row.Item("PatenteAduanal")) Then
                        .PatenteAduanal = Row.Item("PatenteAduanal")
                    End If
                    If Not IsDBNull(Row.Item("NumeroPedimento")) Then
                        .NumeroPedimento = Row.Item("NumeroPedimento")
                    End If
                    If Not IsDBNull(Row.Item("SeccionAduanera")) Then
                        .SeccionAduanera = Row.Item("SeccionAduanera")
                    End If
                    If Not IsDBNull(Row.Item("ClaveTipoOperacion")) Then
                        .ClaveTipoOperacion = Row.Item("ClaveTipoOperacion")
                    End If
                    If Not IsDBNull(Row.Item("ClaveDocumento")) Then
                        .ClaveDocumento = Row.Item("ClaveDocumento")
                    End If
                    If Not IsDBNull(Row.Item("SecciónAduaneraEntrada")) Then
                        .SecciónAduaneraEntrada = Row.Item("SecciónAduaneraEntrada")
                    End If
                    If Not IsDBNull(Row.Item("CURPContribuyente")) Then
                        .CURPContribuyente = Row.Item("CURPContribuyente")
                    End If
                    If Not IsDBNull(Row.Item("RFC")) Then
                        .RFC = Row.Item("RFC")
                    End If
                    If Not IsDBNull(Row.Item("CURPAgenteAduanal")) Then
                        .CURPAgenteAduanal = Row.Item("CURPAgenteAduanal")
                    End If
                    If Not IsDBNull(Row.Item("TipoCambio")) Then
                        .TipoCambio = Row.Item("TipoCambio")
                    End If
                    If Not IsDBNull(Row.Item("TotalFletes")) Then
                        .TotalFletes = Row.Item("TotalFletes")
                    End If
                    If Not IsDBNull(Row.Item("TotalSeguros")) Then
                        .TotalSeguros = Row.Item("TotalSeguros")
                    End If
                    If Not IsDBNull(Row.Item("TotalEmbalajes")) Then
                        .TotalEmbalajes = Row.Item("TotalEmbalajes")
                    End If
                    If Not IsDBNull(Row.Item("TotalOtrosIncrementales")) Then
                        .TotalOtrosIncrementales = Row.Item("TotalOtrosIncrementales")
                    End If
                    If Not IsDBNull(Row.Item("TotalOtrosDeducibles")) Then
                        .TotalOtrosDeducibles = Row.Item("TotalOtrosDeducibles")
                    End If
                    If Not IsDBNull(Row.Item("PesoBrutoMercancia")) Then
                        .PesoBrutoMercancia = Row.Item("PesoBrutoMercancia")
                    End If
                    If Not IsDBNull(Row.Item("ClaveMedioTransporteSalida")) Then
                        .ClaveMedioTransporteSalida = Row.Item("ClaveMedioTransporteSalida")
                    End If
                    ' This column name, like MunicipioCiudadContribuyente below, is spelled with a
                    ' trailing space, and Insert and Update use the same spelling; all three
                    ' places have to match the table's column name exactly.
                    If Not IsDBNull(Row.Item("ClaveMedioTransporteArribo ")) Then
                        .ClaveMedioTransporteArribo = Row.Item("ClaveMedioTransporteArribo ")
                    End If
                    If Not IsDBNull(Row.Item("ClaveMedioTransporteEntradaSalidaPaís")) Then
                        .ClaveMedioTransporteEntradaSalidaPaís = Row.Item("ClaveMedioTransporteEntradaSalidaPaís")
                    End If
                    If Not IsDBNull(Row.Item("ClaveDestinoMercancía")) Then
                        .ClaveDestinoMercancía = Row.Item("ClaveDestinoMercancía")
                    End If
                    If Not IsDBNull(Row.Item("NombreContribuyente")) Then
                        .NombreContribuyente = Row.Item("NombreContribuyente")
                    End If
                    If Not IsDBNull(Row.Item("CalleDomicilioContribuyente")) Then
                        .CalleDomicilioContribuyente = Row.Item("CalleDomicilioContribuyente")
                    End If
                    If Not IsDBNull(Row.Item("NoInteriorDomicilioContribuyente")) Then
                        .NoInteriorDomicilioContribuyente = Row.Item("NoInteriorDomicilioContribuyente")
                    End If
                    If Not IsDBNull(Row.Item("NoExteriorDomicilioContribuyente")) Then
                        .NoExteriorDomicilioContribuyente = Row.Item("NoExteriorDomicilioContribuyente")
                    End If
                    If Not IsDBNull(Row.Item("CódigoPostalContribuyente")) Then
                        .CódigoPostalContribuyente = Row.Item("CódigoPostalContribuyente")
                    End If
                    If Not IsDBNull(Row.Item("MunicipioCiudadContribuyente ")) Then
                        .MunicipioCiudadContribuyente = Row.Item("MunicipioCiudadContribuyente ")
                    End If
                    If Not IsDBNull(Row.Item("ClaveEntidadFederativaContribuyente")) Then
                        .ClaveEntidadFederativaContribuyente = Row.Item("ClaveEntidadFederativaContribuyente")
                    End If
                    If Not IsDBNull(Row.Item("ClavePaísContribuyente")) Then
                        .ClavePaísContribuyente = Row.Item("ClavePaísContribuyente")
                    End If
                    If Not IsDBNull(Row.Item("ClaveTipoPedimento")) Then
                        .ClaveTipoPedimento = Row.Item("ClaveTipoPedimento")
                    End If
                    ' Date columns follow the same DBNull rule: a null date leaves the entity's
                    ' date property at its default.
                    If Not IsDBNull(Row.Item("FechaRecepcionPedimento")) Then
                        .FechaRecepcionPedimento = Row.Item("FechaRecepcionPedimento")
                    End If
                    If Not IsDBNull(Row.Item("FechaPagoReal")) Then
                        .FechaPagoReal = Row.Item("FechaPagoReal")
                    End If
                    ' NUM_DOC is the only column checked for presence before it is read, so rows
                    ' from tables that lack it still map.
                    If Row.Table.Columns.Contains("NUM_DOC") AndAlso Not IsDBNull(Row.Item("NUM_DOC")) Then
                        .Id = Row.Item("NUM_DOC")
                    End If


                End With

            End If

            ' The entity's Id is taken from NUM_DOC in the mapping above when the row holds it; a
            ' row read from an import file has no NUM_DOC and leaves Id at 0.
            Return tmpEntidad

        Catch ex As Exception
            ' Argument and conversion failures end up here. The prefix names GetEntityObject for
            ' all three overloads, so the message does not say which overload failed.
            Dim resulterror As String = String.Format("CLS_DatosGenerales_DAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(resulterror)
            Throw New Exception(resulterror)

        End Try

    End Function

    ''' <summary>
    ''' Loads one live record by its NUM_DOC. Unlike the parameterless overload, a miss returns a
    ''' new, empty entity rather than Nothing.
    ''' </summary>
    Public Function GetEntityObject(ByVal Id As Integer) As EntityObjects.DIOT.CLS_DatosGenerales_Info

        Try

            ' With the extra NUM_DOC > 0 condition, an Id of zero or below never matches: Id 42
            ' finds the row whose NUM_DOC is 42, while -42 finds nothing even when a deleted row
            ' now holds -42.
            Dim SQL As String = String.Format("SELECT * FROM {0} WHERE NUM_DOC = {1} AND NUM_DOC > 0", Me.HeaderTableName, Id)
            Dim Dt As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString)

            ' Default result for a miss; it is replaced by the mapped row when the query finds
            ' one.
            Dim Res As New EntityObjects.DIOT.CLS_DatosGenerales_Info

            If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
                ' Only the first row is mapped; the method relies on NUM_DOC identifying at most
                ' one live row.
                Res = Me.GetEntityObject(Dt.Rows(0))
            End If

            Return Res

        Catch ex As Exception
            Dim resulterror As String = String.Format("CLS_DatosGenerales_DAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(resulterror)
            Throw New Exception(resulterror)
        End Try

    End Function

    ''' <returns>Id del Registro Insertado</returns>
    Public Function Insert(ByVal DatosGeneralesInfo As EntityObjects.DIOT.CLS_DatosGenerales_Info) As Integer
        Try

            If DatosGeneralesInfo IsNot Nothing Then
                With DatosGeneralesInfo
                    ' Each entry pairs a column name with the entity value and a FieldType tag for
                    ' the eBOOK layer. The same order and tags are repeated in Update.
                    Dim Fields As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

                    With DatosGeneralesInfo
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Clave", .Clave, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PatenteAduanal", .PatenteAduanal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroPedimento", .NumeroPedimento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SeccionAduanera", .SeccionAduanera, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveTipoOperacion", .ClaveTipoOperacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                        ' Some columns, such as ClaveDocumento, the CURP and RFC fields and the
                        ' address fields, are tagged NONE rather than STRING. When changing a tag,
                        ' change it in Update as well.
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveDocumento", .ClaveDocumento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NONE))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SecciónAduaneraEntrada", .SecciónAduaneraEntrada, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CURPContribuyente", .CURPContribuyente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NONE))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RFC", .RFC, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NONE))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CURPAgenteAduanal", .CURPAgenteAduanal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NONE))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoCambio", .TipoCambio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalFletes", .TotalFletes, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalSeguros", .TotalSeguros, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalEmbalajes", .TotalEmbalajes, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalOtrosIncrementales", .TotalOtrosIncrementales, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalOtrosDeducibles", .TotalOtrosDeducibles, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PesoBrutoMercancia", .PesoBrutoMercancia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveMedioTransporteSalida", .ClaveMedioTransporteSalida, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveMedioTransporteArribo ", .ClaveMedioTransporteArribo, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveMedioTransporteEntradaSalidaPaís", .ClaveMedioTransporteEntradaSalidaPaís, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveDestinoMercancía", .ClaveDestinoMercancía, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NombreContribuyente", .NombreContribuyente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NONE))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CalleDomicilioContribuyente", .CalleDomicilioContribuyente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NONE))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoInteriorDomicilioContribuyente", .NoInteriorDomicilioContribuyente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NONE))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoExteriorDomicilioContribuyente", .NoExteriorDomicilioContribuyente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NONE))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CódigoPostalContribuyente", .CódigoPostalContribuyente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NONE))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MunicipioCiudadContribuyente ", .MunicipioCiudadContribuyente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NONE))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveEntidadFederativaContribuyente", .ClaveEntidadFederativaContribuyente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NONE))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClavePaísContribuyente", .ClavePaísContribuyente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NONE))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveTipoPedimento", .ClaveTipoPedimento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NONE))
                        ' The two date columns are the only ones tagged DATETIME.
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaRecepcionPedimento", .FechaRecepcionPedimento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DATETIME))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaPagoReal", .FechaPagoReal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DATETIME))

                    End With
                    ' BookName, not the resolved HeaderTableName, is handed to InsertinBook,
                    ' together with the field list, Nothing as the third argument and the
                    ' connection string.
                    Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, Fields, Nothing, Me.ConnectionString)
                End With
            Else
                ' Reached only for a Nothing entity; the Catch below wraps this message like any
                ' other failure.
                Throw New Exception("No recibí el parámetro correcto.")
            End If

        Catch ex As Exception
            Dim resulterror As String = String.Format("CLS_DatosGenerales_DAL.Insert: {0}", ex.Message)
            Console.WriteLine(resulterror)
            Throw New Exception(resulterror)
        End Try
    End Function

    ''' <summary>
    ''' Writes every mapped column of an existing record identified by the entity's Id, returning
    ''' the value UpdateinBook returns. The Id must be the record's NUM_DOC as set by the row
    ''' reader; an entity mapped from a row without NUM_DOC carries Id 0.
    ''' </summary>
    Public Function Update(ByVal DatosGeneralesInfo As EntityObjects.DIOT.CLS_DatosGenerales_Info) As Integer
        Try

            If DatosGeneralesInfo IsNot Nothing Then
                With DatosGeneralesInfo
                    ' Same column list, order and FieldType tags as Insert. A column added to one
                    ' must be added to the other and to the row reader.
                    Dim Fields As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

                    With DatosGeneralesInfo
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Clave", .Clave, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PatenteAduanal", .PatenteAduanal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroPedimento", .NumeroPedimento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SeccionAduanera", .SeccionAduanera, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.STRING))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveTipoOperacion", .ClaveTipoOperacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveDocumento", .ClaveDocumento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NONE))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SecciónAduaneraEntrada", .SecciónAduaneraEntrada, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CURPContribuyente", .CURPContribuyente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NONE))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RFC", .RFC, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NONE))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CURPAgenteAduanal", .CURPAgenteAduanal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NONE))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoCambio", .TipoCambio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalFletes", .TotalFletes, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalSeguros", .TotalSeguros, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalEmbalajes", .TotalEmbalajes, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalOtrosIncrementales", .TotalOtrosIncrementales, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalOtrosDeducibles", .TotalOtrosDeducibles, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PesoBrutoMercancia", .PesoBrutoMercancia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveMedioTransporteSalida", .ClaveMedioTransporteSalida, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveMedioTransporteArribo ", .ClaveMedioTransporteArribo, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveMedioTransporteEntradaSalidaPaís", .ClaveMedioTransporteEntradaSalidaPaís, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveDestinoMercancía", .ClaveDestinoMercancía, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NombreContribuyente", .NombreContribuyente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NONE))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CalleDomicilioContribuyente", .CalleDomicilioContribuyente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NONE))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoInteriorDomicilioContribuyente", .NoInteriorDomicilioContribuyente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NONE))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoExteriorDomicilioContribuyente", .NoExteriorDomicilioContribuyente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NONE))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CódigoPostalContribuyente", .CódigoPostalContribuyente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NONE))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MunicipioCiudadContribuyente ", .MunicipioCiudadContribuyente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NONE))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveEntidadFederativaContribuyente", .ClaveEntidadFederativaContribuyente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NONE))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClavePaísContribuyente", .ClavePaísContribuyente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NONE))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveTipoPedimento", .ClaveTipoPedimento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NONE))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaRecepcionPedimento", .FechaRecepcionPedimento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DATETIME))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaPagoReal", .FechaPagoReal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DATETIME))

                    End With
                    ' DatosGeneralesInfo.Id selects the record to update; it is passed alongside
                    ' BookName, the field list and the connection string.
                    Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, Fields, Nothing, DatosGeneralesInfo.Id, Me.ConnectionString)
                End With
            Else
                Throw New Exception("No recibí el parámetro correcto.")
            End If

        Catch ex As Exception
            Dim resulterror As String = String.Format("CLS_DatosGenerales_DAL.Update: {0}", ex.Message)
            Console.WriteLine(resulterror)
            Throw New Exception(resulterror)
        End Try
    End Function

    ''' <summary>
    ''' Hides a record instead of removing it: NUM_DOC is multiplied by -1, which takes the row out
    ''' of every read that filters on NUM_DOC &gt; 0. Unlike the other methods it has no Try block,
    ''' so database errors reach the caller unwrapped.
    ''' </summary>
    Public Function Delete(ByVal Id As Integer) As Integer

        ' Worked example: Delete(42) turns NUM_DOC 42 into -42, and @@RowCount reports 1. A second
        ' Delete(42) matches nothing and reports 0. Delete(-42) matches the negated row and sets
        ' it back to 42.
        Dim Sql As String = String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount ",
                                          Me.HeaderTableName,
                                          Id)
        ' ExecuteScalar yields the @@RowCount value as an Object, which is converted implicitly to
        ' the Integer return value; it counts the rows the UPDATE changed.
        Return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(Sql, Me.ConnectionString)

    End Function

End Class
End Namespace
