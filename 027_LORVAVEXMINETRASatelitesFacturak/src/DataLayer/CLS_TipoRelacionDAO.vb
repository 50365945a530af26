' Reads and writes the catalog of relation types in the eFact_TipoRelacion book, mapping Code,
' Description and Note to obj_type_key, obj_type_short_desc and obj_type_long_desc. Writes go
' through Functions.InsertinBook and UpdateinBook by book name. Reads first resolve the physical
' table with CLS_MAESTRA.GetHeaderTableName and then run SQL through SqlHelper. Every row read,
' from the full list or from a FindBy search, becomes an object through GetTipoRelacion.
' VerifyDefault combines GetTiposRelacion and Insert to add the fixed codes 01 to 07 when they are
' not already present.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Namespace DataLayer
    Public Class CLS_TipoRelacionDAO
        Inherits CLS_BaseDataObject
        Public Const m_BookNamePrefix As String = "eFact_TipoRelacion"
        Public Const BindingName As String = "Binding-" & m_BookNamePrefix
        ''' <summary>
        ''' Returns the same text as m_BookNamePrefix. FindBy uses this property while the other
        ''' methods repeat the literal, so renaming the book means changing all of them.
        ''' </summary>
        Public Shared ReadOnly Property BookName As String
            Get
                Return "eFact_TipoRelacion"
            End Get
        End Property
        ''' <summary>
        ''' Maps the three fields to book columns, with Code sent as INTEGER, and adds a new record.
        ''' No Id is sent, and the Integer returned is whatever InsertinBook gives back.
        ''' </summary>
        Public Function Insert(ByVal TipoInfo As CLS_TipoRelacionInfo) As Integer
            Try
                Dim lstFields As New List(Of CLS_FieldValues)
                lstFields.Add(New CLS_FieldValues("obj_type_key", TipoInfo.Code, ModEnums.FieldType.INTEGER))
                lstFields.Add(New CLS_FieldValues("obj_type_short_desc", TipoInfo.Description, ModEnums.FieldType.STRING))
                lstFields.Add(New CLS_FieldValues("obj_type_long_desc", TipoInfo.Note, ModEnums.FieldType.STRING))
                Return Functions.InsertinBook("eFact_TipoRelacion", lstFields, Nothing, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Sends the same three columns as Insert but overwrites the record keyed by TipoInfo.Id.
        ''' GetTipoRelacion fills that Id from the REVISION column, so Id must hold the REVISION of
        ''' an existing row.
        ''' </summary>
        Public Function Update(ByVal TipoInfo As CLS_TipoRelacionInfo) As Integer
            Try
                Dim lstFields As New List(Of CLS_FieldValues)
                lstFields.Add(New CLS_FieldValues("obj_type_key", TipoInfo.Code, ModEnums.FieldType.INTEGER))
                lstFields.Add(New CLS_FieldValues("obj_type_short_desc", TipoInfo.Description, ModEnums.FieldType.STRING))
                lstFields.Add(New CLS_FieldValues("obj_type_long_desc", TipoInfo.Note, ModEnums.FieldType.STRING))
                Return Functions.UpdateinBook("eFact_TipoRelacion", lstFields, Nothing, TipoInfo.Id, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        Public Function GetTiposRelacionesTable() As DataTable
            Try
                Dim m_Maestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim _TableName As String = m_Maestra.GetHeaderTableName("eFact_TipoRelacion")
                Return SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0}", _TableName), Me.ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Campos and filtro are pasted into the statement as written, so the caller passes a
        ''' column list and a condition without the WHERE keyword. For example, Campos
        ''' "obj_type_key" and filtro "obj_type_key=2" give SELECT obj_type_key FROM &lt;table&gt;
        ''' WHERE obj_type_key=2.
        ''' </summary>
        Public Function GetTiposRelacionesTable(ByVal Campos As String, ByVal filtro As String) As DataTable
            Try
                Dim m_Maestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim _TableName As String = m_Maestra.GetHeaderTableName("eFact_TipoRelacion")
                Return SqlHelper.ExecuteDatatable(String.Format("SELECT {1} FROM {0} WHERE {2}", _TableName, Campos, filtro), Me.ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Each column is copied only when it is not DBNull, so a null column leaves the property
        ''' at the value a new CLS_TipoRelacionInfo has. The row must come from a query that selects
        ''' all four columns, REVISION included, or the lookup fails.
        ''' </summary>
        Public Function GetTipoRelacion(ByVal Row As DataRow) As CLS_TipoRelacionInfo
            Try
                Dim __ItemTipo As New CLS_TipoRelacionInfo
                With __ItemTipo
                    If Not IsDBNull(Row("REVISION")) Then
                        .Id = CInt(Row("REVISION"))
                    End If
                    If Not IsDBNull(Row("obj_type_key")) Then
                        .Code = CStr(Row("obj_type_key"))
                    End If
                    If Not IsDBNull(Row("obj_type_short_desc")) Then
                        .Description = CStr(Row("obj_type_short_desc"))
                    End If
                    If Not IsDBNull(Row("obj_type_long_desc")) Then
                        .Note = CStr(Row("obj_type_long_desc"))
                    End If
                End With
                Return __ItemTipo
            Catch ex As Exception
                ' Any failure, such as a missing column or a REVISION that CInt cannot convert, is
                ' written to the console and rethrown as a new Exception whose message carries
                ' this prefix.
                Dim errMsg As String = String.Format("TipoRelacionDAO::GetTipoRelacion::ERROR:{0}", ex.Message)
                Console.WriteLine(errMsg)
                Throw New Exception(errMsg)
            End Try
        End Function
        ''' <summary>
        ''' Returns an empty list, never Nothing, when the table has no rows. Each row passes
        ''' through GetTipoRelacion in table order.
        ''' </summary>
        Public Function GetTiposRelacion() As List(Of CLS_TipoRelacionInfo)
            Try
                Dim TiposRelacion As New List(Of CLS_TipoRelacionInfo)
                Dim DtResultados As DataTable = GetTiposRelacionesTable()
                If DtResultados IsNot Nothing Then
                    If DtResultados.Rows.Count > 0 Then
                        For Each Row As DataRow In DtResultados.Rows
                            Dim __tpInfo As CLS_TipoRelacionInfo = GetTipoRelacion(Row)
                            TiposRelacion.Add(__tpInfo)
                        Next
                    End If
                End If
                Return TiposRelacion
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Works as query by example. Each field of the pattern is trimmed and compared, ignoring
        ''' case, with the same field of a freshly constructed CLS_TipoRelacionInfo, and only the
        ''' fields that differ from those defaults become AND conditions after WHERE 1=1. If no
        ''' field differs, every row is returned.
        ''' </summary>
        Public Function FindBy(ByVal TipoRelacion As CLS_TipoRelacionInfo) As List(Of CLS_TipoRelacionInfo)
            Try
                If TipoRelacion IsNot Nothing Then
                    Dim __TargetPattern As New CLS_TipoRelacionInfo
                    Dim Sentencia As New Text.StringBuilder("")
                    With TipoRelacion
                        If String.Compare(.Code.Trim(), __TargetPattern.Code.Trim(), True) <> 0 Then
                            Dim __CodeValue As Long
                            ' Code must parse as a whole number under the invariant culture and is
                            ' written as that number, so "02" becomes " AND obj_type_key=2". A
                            ' non-numeric code throws, and the outer Catch rewraps it as
                            ' "TipoRelacionDAO::FindBy::ERROR:TipoRelacionDAO::FindBy::Code is not
                            ' numeric!!!".
                            If Not Long.TryParse(.Code.Trim(), Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, __CodeValue) Then
                                Throw New Exception("TipoRelacionDAO::FindBy::Code is not numeric!!!")
                            End If
                            Sentencia.Append(String.Format(" AND {0}={1}", "obj_type_key", __CodeValue.ToString(Globalization.CultureInfo.InvariantCulture)))
                        End If
                        If String.Compare(.Description.Trim(), __TargetPattern.Description.Trim(), True) <> 0 Then
                            ' Text values are quoted with embedded apostrophes doubled, so Don't
                            ' is sent as 'Don''t'.
                            Sentencia.Append(String.Format(" AND {0}='{1}'", "obj_type_short_desc", Replace(.Description, "'", "''")))
                        End If
                        If String.Compare(.Note.Trim(), __TargetPattern.Note.Trim(), True) <> 0 Then
                            Sentencia.Append(String.Format(" AND {0}='{1}'", "obj_type_long_desc", Replace(.Note, "'", "''")))
                        End If
                    End With
                    Dim Tbl As CLS_MAESTRA = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                    Dim TableName As String = Tbl.GetHeaderTableName(BookName)
                    ' When the book has no table name, or the query returns no rows, execution
                    ' falls through to Return Nothing, so callers get Nothing rather than an empty
                    ' list.
                    If Not String.IsNullOrEmpty(TableName) Then
                        Dim Dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE 1=1 {1} ", TableName, Sentencia.ToString), Me.ConnectionString)
                        If Dt IsNot Nothing Then
                            If Dt.Rows.Count > 0 Then
                                Dim __Result As New List(Of CLS_TipoRelacionInfo)
                                For Each Row As DataRow In Dt.Rows
                                    __Result.Add(GetTipoRelacion(Row))
                                Next
                                Return __Result
                            End If
                        End If
                    End If
                Else
                    Throw New Exception("TipoRelacionDAO::FindBy::TipoRelacion is NULL!!!")
                End If
            Catch ex As Exception
                Dim ErrMsg As String = String.Format("TipoRelacionDAO::FindBy::ERROR:{0}", ex.Message)
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Seeds the catalog with codes 01 to 07. The existing rows are read once up front, and
        ''' each candidate is inserted only when no existing row matches it. All work goes through a
        ''' newly constructed CLS_TipoRelacionDAO, whose ConnectionString is not copied from Me.
        ''' </summary>
        Public Sub VerifyDefault()
            Try
                Dim __obj As New CLS_TipoRelacionDAO
                Dim __items As List(Of CLS_TipoRelacionInfo) = __obj.GetTiposRelacion
                Dim __item As CLS_TipoRelacionInfo = New CLS_TipoRelacionInfo
                '02	169	Reemplazo de CFDI previos
                __item.Code = "02"
                __item.Description = "Reemplazo de CFDI previos"
                __item.Note = "Reemplazo de CFDI previos"
                ' Find returns the first element accepted by the candidate's own FindBy predicate,
                ' or Nothing when none is accepted, and only Nothing triggers an insert. The list
                ' is not refreshed after inserts, so each check sees only the rows that existed
                ' before the call.
                If __items.Find(AddressOf __item.FindBy) Is Nothing Then
                    __obj.Insert(__item)
                End If
                '01	171	Notas de crédito de los documentos relacionados
                __item = New CLS_TipoRelacionInfo
                __item.Code = "01"
                __item.Description = "Notas de crédito de los documentos relacionados"
                __item.Note = "Notas de crédito de los documentos relacionados"
                If __items.Find(AddressOf __item.FindBy) Is Nothing Then
                    __obj.Insert(__item)
                End If
                '03	172	Devolución de mercancía sobre facturas o traslados previos
                __item = New CLS_TipoRelacionInfo
                __item.Code = "03"
                __item.Description = "Devolución de mercancía sobre facturas o traslados previos"
                __item.Note = "Devolución de mercancía sobre facturas o traslados previos."
                If __items.Find(AddressOf __item.FindBy) Is Nothing Then
                    __obj.Insert(__item)
                End If
                '04	173	Sustitución de los CFDI por vencimiento del plazo (vigencia)
                __item = New CLS_TipoRelacionInfo
                __item.Code = "04"
                __item.Description = "Sustitución de los CFDI por vencimiento del plazo (vigencia)"
                __item.Note = "Sustitución de los CFDI por vencimiento del plazo"
                If __items.Find(AddressOf __item.FindBy) Is Nothing Then
                    __obj.Insert(__item)
                End If
                '05	174	Aplicación de saldos a favor por compensación
                __item = New CLS_TipoRelacionInfo
                __item.Code = "05"
                __item.Description = "Aplicación de saldos a favor por compensación"
                __item.Note = "Aplicación de saldos a favor por compensación"
                If __items.Find(AddressOf __item.FindBy) Is Nothing Then
                    __obj.Insert(__item)
                End If
                '06	175	Relación de anticipos
                __item = New CLS_TipoRelacionInfo
                __item.Code = "06"
                __item.Description = "Relación de anticipos"
                __item.Note = "Relación de anticipos"
                If __items.Find(AddressOf __item.FindBy) Is Nothing Then
                    __obj.Insert(__item)
                End If
                '07	499	CFDI por aplicación de anticipo
                __item = New CLS_TipoRelacionInfo
                __item.Code = "07"
                __item.Description = "CFDI por aplicación de anticipo"
                __item.Note = "CFDI por aplicación de anticipo"
                If __items.Find(AddressOf __item.FindBy) Is Nothing Then
                    __obj.Insert(__item)
                End If
            Catch ex As Exception
                ' A failure on any code stops the seeding at that point. Codes inserted before it
                ' stay inserted, and the error is written to the console and rethrown with this
                ' prefix.
                Dim ErrMsg = String.Format("TipoRelacionDAO::VerifyDefault::ERROR:{0}", ex.Message)
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            End Try
        End Sub
    End Class
End Namespace
