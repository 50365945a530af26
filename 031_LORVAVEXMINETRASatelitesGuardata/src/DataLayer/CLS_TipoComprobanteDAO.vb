' Reads and writes voucher-type records kept in the eBook book named eFact_OperType. Each method
' first asks CLS_MAESTRA for the header table that the book maps to, then queries that table.
' Every returned row goes through GetTipoComprobante(DataRow), the one place where columns become
' a CLS_TipoComprobanteInfo. Insert and Update pass field lists to the eBook Functions helpers,
' while the report-layout columns are written by direct parameterized SQL. VerifyDefaultCFDTypes
' and VerifyReciboNEtCFDTypes seed standard types: they load the current list once and insert only
' those that no existing entry matches through the info object's FindBy. Every SELECT here filters
' num_doc>0, so rows with a zero or negative key are never returned.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL


Namespace DataLayer

''' <summary>
''' Uses the ConnectionString and ExecuteNonQuery it inherits. Most methods read
''' Me.ConnectionString, but the two key-based GetTipoComprobante overloads take the system
''' connection string from CONFIG instead, so they can read a different database than the rest of
''' the class.
''' </summary>
Public Class CLS_TipoComprobanteDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' The book name given to CLS_MAESTRA.GetHeaderTableName and to the eBook insert and update
    ''' helpers. Changing it points every method of the class at another table.
    ''' </summary>
    Public Const m_BookNamePrefix As String = "eFact_OperType"
    ''' <summary>
    ''' Returns the same constant. FindBy resolves the table through this property, while the other
    ''' methods use the constant directly.
    ''' </summary>
    Public Shared ReadOnly Property BookName() As String
        Get
            Return m_BookNamePrefix
        End Get
    End Property
    ''' <summary>
    ''' Does nothing itself, so ConnectionString stays as the base class leaves it until a caller
    ''' sets it.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Returns the value of InsertinBook unchanged. VerifyDefaultCFDTypes treats that value as the
    ''' new row's num_doc and later uses it as the attachment key and as the target of
    ''' InsertReportLayout.
    ''' </summary>
    Public Function Insert(ByVal TipoInfo As CLS_TipoComprobanteInfo) As Integer
        Try
            Dim _fields As New List(Of CLS_FieldValues)
            _fields.Add(New CLS_FieldValues("TypeDescription", TipoInfo.Descripcion))
            ' Each value except the description is turned into a string and marked Numeric, so the
            ' eBook helper writes it as a number rather than as quoted text.
            _fields.Add(New CLS_FieldValues("CfdType", CStr(TipoInfo.TipoCfd), ModEnums.FieldType.Numeric))
            _fields.Add(New CLS_FieldValues("CFDDirection", CStr(TipoInfo.CFDDirection), ModEnums.FieldType.Numeric))
            _fields.Add(New CLS_FieldValues("EsRetencion", CStr(TipoInfo.IsRetencion), ModEnums.FieldType.Numeric))
            ' The enum is cast to Integer before CStr, so the stored text is the enum's numeric
            ' value.
            _fields.Add(New CLS_FieldValues("TipoOperacion", CStr(CType(TipoInfo.TipoOperacion, Integer)), ModEnums.FieldType.Numeric))
            Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(m_BookNamePrefix, _fields, Nothing, Me.ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Writes the same five columns as Insert to the row whose key is TipoInfo.Id. ReportName,
    ''' Report and ReportType are not part of this list and change only through InsertReportLayout.
    ''' </summary>
    Public Function Update(ByVal TipoInfo As CLS_TipoComprobanteInfo) As Integer
        Try
            Dim _fields As New List(Of CLS_FieldValues)
            _fields.Add(New CLS_FieldValues("TypeDescription", TipoInfo.Descripcion))
            _fields.Add(New CLS_FieldValues("CfdType", CStr(TipoInfo.TipoCfd), ModEnums.FieldType.Numeric))
            _fields.Add(New CLS_FieldValues("CFDDirection", CStr(TipoInfo.CFDDirection), ModEnums.FieldType.Numeric))
            _fields.Add(New CLS_FieldValues("EsRetencion", CStr(TipoInfo.IsRetencion), ModEnums.FieldType.Numeric))
            _fields.Add(New CLS_FieldValues("TipoOperacion", CStr(CType(TipoInfo.TipoOperacion, Integer)), ModEnums.FieldType.Numeric))
            Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookNamePrefix, _fields, Nothing, TipoInfo.Id, Me.ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Updates an existing row and adds none: it sets the three report columns on the row whose
    ''' num_doc equals TipoInfo.Id, so an Id with no row changes nothing. The result is whatever the
    ''' inherited ExecuteNonQuery returns.
    ''' </summary>
    Public Function InsertReportLayout(ByVal TipoInfo As CLS_TipoComprobanteInfo, ByVal StreamReport As String) As Integer
        Try
            Dim _key As Integer
            Dim _query As String
            Dim _maestra As New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
            Dim _TableName As String = _maestra.GetHeaderTableName(m_BookNamePrefix)
            ' The table name is formatted into the text because SQL cannot take an identifier as a
            ' parameter. All four values go in as parameters, so StreamReport needs no escaping.
            _query = String.Format("update {0} set ReportName=@ReportName,Report=@Report,ReportType=@ReportType where(num_doc=@num_doc)", _TableName)
            Dim _ParamNames() As String = {"@ReportName", "@Report", "@ReportType", "@num_doc"}
            Dim _ParamValues() As Object = {TipoInfo.ReportName, StreamReport,
                                            TipoInfo.ReportType, TipoInfo.Id}
            _key = ExecuteNonQuery(_query, _ParamNames, _ParamValues)
            Return _key
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Looks up one type by num_doc: the argument is compared with num_doc, not with the
    ''' TipoOperacion column. Because the key is an Integer, formatting it into the SQL can add only
    ''' digits and a sign. Returns Nothing when the key is zero or negative, since num_doc&gt;0
    ''' excludes it, or when no row matches.
    ''' </summary>
    Public Function GetTipoComprobante(ByVal TipoOperacion As Integer) As CLS_TipoComprobanteInfo
        Dim _TipoComprobante As CLS_TipoComprobanteInfo = Nothing
        Try
            Dim _tableName As String
            Dim _Query As String
            Dim _Row As DataRow
            Dim _key As Integer = TipoOperacion
            Dim _Table As DataTable
            Dim _maestra As New CLS_MAESTRA() With {.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString.ToString}
            _tableName = _maestra.GetHeaderTableName(m_BookNamePrefix)
            _Query = String.Format("select * from {0} where (num_doc>0)and(num_doc={1})", _tableName, _key)
            _Table = SqlHelper.ExecuteDatatable(_Query, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString.ToString)
            If _Table IsNot Nothing AndAlso _Table.Rows.Count > 0 Then
                _Row = _Table.Rows(0)
                _TipoComprobante = GetTipoComprobante(_Row)
            End If
            Return _TipoComprobante
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Runs the same lookup through the given transaction wrapper and casts what its ExecuteScalar
    ''' returns to a DataTable. The table name is still resolved through a separate CLS_MAESTRA on
    ''' the system connection, outside that transaction.
    ''' </summary>
    Public Function GetTipoComprobante(ByVal TipoOperacion As Integer, ByVal Transaction As CLS_SqlCommandWithTransaction) As CLS_TipoComprobanteInfo
        Dim _TipoComprobante As CLS_TipoComprobanteInfo = Nothing
        Try
            Dim _tableName As String
            Dim _Query As String
            Dim _Row As DataRow
            Dim _key As Integer = TipoOperacion
            Dim _Table As DataTable
            Dim _maestra As New CLS_MAESTRA() With {.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString.ToString}
            _tableName = _maestra.GetHeaderTableName(m_BookNamePrefix)
            _Query = String.Format("select * from {0} where (num_doc>0)and(num_doc={1})", _tableName, _key)
            _Table = CType(Transaction.ExecuteScalar(_Query), DataTable)
            If _Table IsNot Nothing AndAlso _Table.Rows.Count > 0 Then
                _Row = _Table.Rows(0)
                _TipoComprobante = GetTipoComprobante(_Row)
            End If
            Return _TipoComprobante
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Apostrophes in Description are doubled so the value stays one string literal. For example,
    ''' O'NEIL becomes 'O''NEIL'. With duplicate descriptions, top 1 has no order by, so the server
    ''' decides which row comes back. Returns Nothing when none match.
    ''' </summary>
    Public Function GetTipoComprobanteByDescription(ByVal Description As String) As CLS_TipoComprobanteInfo
        Try
            Dim _TipoComprobante As CLS_TipoComprobanteInfo = Nothing
            Dim _maestra As New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
            Dim _TableName As String = _maestra.GetHeaderTableName(m_BookNamePrefix)
            Dim _Query As String = String.Format("select top 1 * from {0} where (num_doc>0)and({1}='{2}')", _TableName, "TypeDescription", Replace(Description, "'", "''"))
            Dim _Table As DataTable = SqlHelper.ExecuteDatatable(_Query, Me.ConnectionString)
            If _Table IsNot Nothing AndAlso _Table.Rows.Count > 0 Then
                Dim _Row As DataRow = _Table.Rows(0)
                _TipoComprobante = GetTipoComprobante(_Row)
            End If
            Return _TipoComprobante
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Loads every row of the table and filters it in memory with DataTable.Select rather than in
    ''' the SQL.
    ''' </summary>
    Public Function GetReciboNetTipoComprobante() As CLS_TipoComprobanteInfo
        Dim _TipoComprobante As CLS_TipoComprobanteInfo = Nothing
        Dim _Query As String
        Dim _Table As DataTable
        Dim _maestra As CLS_MAESTRA
        Dim _TableName As String
        Try


            _maestra = New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
            _TableName = _maestra.GetHeaderTableName(m_BookNamePrefix)
            _Query = String.Format("select * from {0} where (num_doc>0)", _TableName)
            _Table = SqlHelper.ExecuteDatatable(_Query, Me.ConnectionString)
            If _Table IsNot Nothing AndAlso _Table.Rows.Count > 0 Then
                ' The description must match the one written by VerifyReciboNEtCFDTypes. If rows
                ' exist but none matches, Nothing is returned.
                Dim rowArray As DataRow() = _Table.Select("TypeDescription = 'RECIBOS DE NOMINA'")
                If rowArray.Length > 0 Then
                    Dim drInstallmentType As DataRow = rowArray(0)
                    _TipoComprobante = GetTipoComprobante(drInstallmentType)
                End If
            End If
            Return _TipoComprobante
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' The shared row mapper used by every reader in this class. Columns checked with IsDBNull keep
    ''' the defaults of a new CLS_TipoComprobanteInfo when null. The text columns call ToString on
    ''' DBNull, so a null there becomes an empty string. A missing column throws, and the error is
    ''' rethrown as a new Exception whose message carries only the method name and the original
    ''' message.
    ''' </summary>
    Public Function GetTipoComprobante(ByVal Row As DataRow) As CLS_TipoComprobanteInfo
        Dim _TipoComprobante As CLS_TipoComprobanteInfo = Nothing
        Try
            Dim _BookTipoComprobante As New CLS_TipoComprobanteInfo
            With _BookTipoComprobante
                If Not IsDBNull(Row("NUM_DOC")) Then
                    .Id = CType(Row("NUM_DOC"), Integer)
                End If
                If Not IsDBNull(Row("TipoOperacion")) Then
                    .TipoOperacion = CType(Row("TipoOperacion"), TipoOperacion)
                End If
                .Descripcion = Row("TypeDescription").ToString().Trim
                If Not IsDBNull(Row("CFDType")) Then
                    .TipoCfd = CType(Row("CFDType"), TypeCFD)
                End If
                If Not IsDBNull(Row("CFDDirection")) Then
                    .CFDDirection = CType(Row("CFDDirection"), CLS_ComprobanteInfo.eCFDDirection)
                End If
                .ReportName = Row("ReportName").ToString().Trim
                .Report = Row("Report").ToString().Trim
                .ReportType = Row("ReportType").ToString().Trim
                If Not IsDBNull(Row("EsRetencion")) Then
                    ' Convert.ToBoolean takes a bit or a number, and any nonzero value gives True.
                    .IsRetencion = Convert.ToBoolean(Row("EsRetencion"))
                End If
            End With
            _TipoComprobante = _BookTipoComprobante
        Catch ex As Exception
            Dim _Message As String = String.Format("CLS_TipoComprobanteDAO.GetTipoComprobante: {0}", ex.Message)
            System.Console.WriteLine(_Message)
            Throw New Exception(_Message)
        End Try
        Return _TipoComprobante
    End Function
    ''' <summary>
    ''' Gives an empty list, not Nothing, when the table has no rows. A row that fails to map stops
    ''' the loop and propagates the wrapped exception.
    ''' </summary>
    Public Function GetTiposComprobante() As List(Of CLS_TipoComprobanteInfo)
        Dim _TiposComprobante As List(Of CLS_TipoComprobanteInfo)
        Try
            _TiposComprobante = New List(Of CLS_TipoComprobanteInfo)
            Dim _table As DataTable = GetTiposComprobanteTable()
            Dim _TipoComprobante As CLS_TipoComprobanteInfo
            If _table IsNot Nothing AndAlso _table.Rows.Count > 0 Then
                For Each _Row As DataRow In _table.Rows
                    _TipoComprobante = GetTipoComprobante(_Row)
                    _TiposComprobante.Add(_TipoComprobante)
                Next
            End If
            Return _TiposComprobante
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Keeps only rows whose stored CFDDirection equals 0. The filter runs in memory on the full
    ''' table, and CurrentRows excludes deleted rows. Returns an empty list when nothing matches.
    ''' </summary>
    Public Function GetTiposComprobanteParaEmision() As List(Of CLS_TipoComprobanteInfo)
        Try
            Dim _TiposComprobante As New List(Of CLS_TipoComprobanteInfo)
            Dim _table As DataTable = GetTiposComprobanteTable()
            If _table IsNot Nothing AndAlso _table.Rows.Count > 0 Then
                Dim rows As DataRow() = _table.Select(String.Format("{0} = {1}", "CFDDirection", 0), "", DataViewRowState.CurrentRows)
                For Each _Row As DataRow In rows
                    _TiposComprobante.Add(GetTipoComprobante(_Row))
                Next
            End If
            Return _TiposComprobante
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns the raw table with all columns, so callers that bind to it see column names exactly
    ''' as the database stores them.
    ''' </summary>
    Public Function GetTiposComprobanteTable() As DataTable
        Try
            Dim _Query As String
            Dim _TableName As String
            Dim _maestra As New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
            _TableName = _maestra.GetHeaderTableName(m_BookNamePrefix)
            _Query = String.Format("select * from {0} where (num_doc>0)", _TableName)
            Return SqlHelper.ExecuteDatatable(_Query, Me.ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Left-joins the attachment table on IdSec = num_doc and ProgramSec 'eFact', the same keys
    ''' VerifyDefaultCFDTypes uses when it saves a layout. A type with no attachment still appears,
    ''' with null attachment columns, and a type with several attachments appears once per
    ''' attachment.
    ''' </summary>
    Public Function GetTiposComprobanteTableWhitReport() As DataTable
        Try
            Dim _Query As String
            Dim _TableName As String
            Dim _maestra As New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
            _TableName = _maestra.GetHeaderTableName(m_BookNamePrefix)
            _Query = "select e.*, fa.* from " & _TableName & " e left join dbFilesAttach fa on (e.num_doc=fa.IdSec)and(fa.ProgramSec='eFact') where (num_doc>0)"
            Return SqlHelper.ExecuteDatatable(_Query, Me.ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Ensures eight standard types exist: FACTURAS, NOTAS DE CRÉDITO, FACTURAS RECIBIDAS,
    ''' RETENCIONES, TRASLADOS, PAGOS, PAGOS RECIBIDOS and ANTICIPOS. Each type is built, checked
    ''' against the list loaded at the start and inserted only when absent. For PAGOS it also
    ''' ensures a layout attachment and records the report name on the row. Reads and inserts go
    ''' through a second DAO instance, while the attachment step and InsertReportLayout use this
    ''' instance.
    ''' </summary>
    Public Sub VerifyDefaultCFDTypes()
        Try
            Dim _KeyTipoComprobante As Integer
            Dim TipoComprobanteDAO As New CLS_TipoComprobanteDAO
            ' Loaded once. Types inserted later in this same call are not added to the list, so
            ' each check sees only what existed before the call.
            Dim TiposComprobanteList As List(Of CLS_TipoComprobanteInfo) = TipoComprobanteDAO.GetTiposComprobante()
            Dim _TipoComprobante As New CLS_TipoComprobanteInfo
            _TipoComprobante.TipoCfd = TypeCFD.Ingreso
            _TipoComprobante.TipoOperacion = TipoOperacion.Factura
            _TipoComprobante.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
            _TipoComprobante.Descripcion = "FACTURAS"
            _TipoComprobante.IsRetencion = False
            ' Whether a type counts as existing is decided by the info object's FindBy predicate.
            ' Only when it finds nothing is the type inserted.
            Dim _tipoCPI = TiposComprobanteList.Find(AddressOf _TipoComprobante.FindBy)
            ' Reset so that, for this type, a nonzero key means it was just inserted.
            _KeyTipoComprobante = 0
            If _tipoCPI Is Nothing Then
                _KeyTipoComprobante = TipoComprobanteDAO.Insert(_TipoComprobante)
            End If
            _TipoComprobante = New CLS_TipoComprobanteInfo
            _TipoComprobante.TipoCfd = TypeCFD.Egreso
            _TipoComprobante.TipoOperacion = TipoOperacion.NotaCredito
            _TipoComprobante.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
            _TipoComprobante.Descripcion = "NOTAS DE CRÉDITO"
            _TipoComprobante.IsRetencion = False
            _tipoCPI = TiposComprobanteList.Find(AddressOf _TipoComprobante.FindBy)
            If _tipoCPI Is Nothing Then
                TipoComprobanteDAO.Insert(_TipoComprobante)
            End If

            ' This type and RETENCIONES set no TipoOperacion, so they keep the default value of a
            ' fresh CLS_TipoComprobanteInfo. They differ by description and by IsRetencion.
            _TipoComprobante = New CLS_TipoComprobanteInfo
            _TipoComprobante.TipoCfd = TypeCFD.Ingreso
            _TipoComprobante.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
            _TipoComprobante.Descripcion = "FACTURAS RECIBIDAS"
            _TipoComprobante.IsRetencion = False
            _tipoCPI = TiposComprobanteList.Find(AddressOf _TipoComprobante.FindBy)
            If _tipoCPI Is Nothing Then
                _KeyTipoComprobante = TipoComprobanteDAO.Insert(_TipoComprobante)
            End If
            _TipoComprobante = New CLS_TipoComprobanteInfo
            _TipoComprobante.TipoCfd = TypeCFD.Ingreso
            _TipoComprobante.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
            _TipoComprobante.Descripcion = "RETENCIONES"
            _TipoComprobante.IsRetencion = True
            _tipoCPI = TiposComprobanteList.Find(AddressOf _TipoComprobante.FindBy)
            If _tipoCPI Is Nothing Then
                TipoComprobanteDAO.Insert(_TipoComprobante)
            End If

            _TipoComprobante = New CLS_TipoComprobanteInfo
            _TipoComprobante.TipoCfd = TypeCFD.Traslado
            _TipoComprobante.TipoOperacion = TipoOperacion.Traslado
            _TipoComprobante.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
            _TipoComprobante.Descripcion = "TRASLADOS"
            _TipoComprobante.IsRetencion = False
            _tipoCPI = TiposComprobanteList.Find(AddressOf _TipoComprobante.FindBy)
            If _tipoCPI Is Nothing Then
                TipoComprobanteDAO.Insert(_TipoComprobante)
            End If
            _TipoComprobante = New CLS_TipoComprobanteInfo
            _TipoComprobante.TipoCfd = TypeCFD.Pago
            _TipoComprobante.TipoOperacion = TipoOperacion.Pago
            _TipoComprobante.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
            _TipoComprobante.Descripcion = "PAGOS"
            _TipoComprobante.IsRetencion = False
            _tipoCPI = TiposComprobanteList.Find(AddressOf _TipoComprobante.FindBy)
            ' Reset before the PAGOS check, because the key decides below whether to take the Id
            ' of an existing entry.
            _KeyTipoComprobante = 0
            If _tipoCPI Is Nothing Then
                _KeyTipoComprobante = TipoComprobanteDAO.Insert(_TipoComprobante)
            End If
            ' The layout file comes from the program's embedded resources. It is stored as an
            ' attachment, not in the type's Report column.
            Dim _ReportBytes As Byte() = My.Resources.RPT_FacturakPagos_11
            Dim FileAttachBL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
            Dim _FileAttachInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
            ' The key is either the new num_doc from Insert or, when PAGOS already existed, the Id
            ' of the matched entry. For example, if the existing PAGOS entry has Id 6, the key
            ' stays 0 and becomes 6.
            If _KeyTipoComprobante = 0 Then _KeyTipoComprobante = _tipoCPI.Id
            With _FileAttachInfo
                .ProgramSec = "eFact"
                .IdSec = _KeyTipoComprobante
                .AttachDate = Now
                .FileName = "RPT_FacturakPagos_11.rpt"
                .FileData = _ReportBytes
            End With
            ' The attachment is looked up by ProgramSec and IdSec, and saved only when the
            ' returned object has no FileData. An existing layout for this type is therefore never
            ' replaced by the embedded one.
            Dim _CurrentFileAttachInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo = FileAttachBL.GetFileAttach(_FileAttachInfo.ProgramSec, _FileAttachInfo.IdSec, True)
            If _CurrentFileAttachInfo.FileData Is Nothing Then
                FileAttachBL.Save(_FileAttachInfo)
            End If
            If _KeyTipoComprobante = 0 Then _KeyTipoComprobante = _tipoCPI.Id
            _TipoComprobante.ReportName = _FileAttachInfo.FileName
            _TipoComprobante.ReportType = "Rpt"
            ' Points InsertReportLayout at the PAGOS row found or created above.
            _TipoComprobante.Id = _KeyTipoComprobante
            ' Runs on every call, whether PAGOS was new or not. It rewrites ReportName and
            ' ReportType and sets the Report column to an empty string, because the layout bytes
            ' live in the attachment.
            InsertReportLayout(_TipoComprobante, "")

            ' PAGOS RECIBIDOS uses the same TipoCfd and TipoOperacion as PAGOS but the received
            ' direction. It gets no layout attachment.
            _TipoComprobante = New CLS_TipoComprobanteInfo
            _TipoComprobante.TipoCfd = TypeCFD.Pago
            _TipoComprobante.TipoOperacion = TipoOperacion.Pago
            _TipoComprobante.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
            _TipoComprobante.Descripcion = "PAGOS RECIBIDOS"
            _TipoComprobante.IsRetencion = False
            _tipoCPI = TiposComprobanteList.Find(AddressOf _TipoComprobante.FindBy)
            If _tipoCPI Is Nothing Then
                _KeyTipoComprobante = TipoComprobanteDAO.Insert(_TipoComprobante)
            End If

            ' ANTICIPOS is the last seeded type. Its key is recorded but not used after this
            ' point.
            _TipoComprobante = New CLS_TipoComprobanteInfo
            _TipoComprobante.TipoCfd = TypeCFD.Ingreso
            _TipoComprobante.TipoOperacion = TipoOperacion.Anticipos
            _TipoComprobante.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
            _TipoComprobante.Descripcion = "ANTICIPOS"
            _TipoComprobante.IsRetencion = False
            _tipoCPI = TiposComprobanteList.Find(AddressOf _TipoComprobante.FindBy)
            If _tipoCPI Is Nothing Then
                _KeyTipoComprobante = TipoComprobanteDAO.Insert(_TipoComprobante)
            End If

        Catch ex As Exception
            ' The message carries only the method name and the original message. Any failure stops
            ' the remaining types from being checked.
            Dim _Message As String = String.Format("CLS_TipoComprobanteDAO.VerifyDefaultCFDTypes(): {0}", ex.Message)
            System.Console.WriteLine(_Message)
            Throw New Exception(_Message)
        End Try
    End Sub
    ''' <summary>
    ''' Seeds the single payroll-receipt type. TipoOperacion and IsRetencion keep their defaults.
    ''' The description must stay identical to the literal that GetReciboNetTipoComprobante filters
    ''' on, or that lookup returns Nothing.
    ''' </summary>
    Public Sub VerifyReciboNEtCFDTypes()

        Try
            Dim _TipoComprobanteDAO As New CLS_TipoComprobanteDAO
            Dim TiposComprobanteList As List(Of CLS_TipoComprobanteInfo) = _TipoComprobanteDAO.GetTiposComprobante()
            Dim _TipoComprobante As New CLS_TipoComprobanteInfo
            _TipoComprobante.TipoCfd = TypeCFD.Egreso
            _TipoComprobante.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.RecibosEmitidos
            _TipoComprobante.Descripcion = "RECIBOS DE NOMINA"
            ' The same existence check as in VerifyDefaultCFDTypes, against a list loaded just
            ' before it.
            Dim _tipoCPI = TiposComprobanteList.Find(AddressOf _TipoComprobante.FindBy)
            If _tipoCPI Is Nothing Then
                _TipoComprobanteDAO.Insert(_TipoComprobante)
            End If

        Catch ex As Exception
            Dim _Message As String = String.Format("CLS_TipoComprobanteDAO.VerifyDefaultCFDTypes(): {0}", ex.Message)
            System.Console.WriteLine(_Message)
            Throw New Exception(_Message)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a WHERE clause from the fields of the sample that differ from a fresh
    ''' CLS_TipoComprobanteInfo and returns the matching rows. Returns Nothing, not an empty list,
    ''' when no row matches or the table name is empty. A Nothing argument raises an exception that
    ''' the Catch below wraps again.
    ''' </summary>
    Public Function FindBy(ByVal TipoComprobante As CLS_TipoComprobanteInfo) As List(Of CLS_TipoComprobanteInfo)
        Dim list As List(Of CLS_TipoComprobanteInfo) = Nothing
        Try
            If TipoComprobante IsNot Nothing Then
                Dim defaultTipoComprobante As New CLS_TipoComprobanteInfo
                ' The base condition num_doc > 0 means the clause is always valid, even when no
                ' field adds a filter. In that case every row is returned.
                Dim sql As New StringBuilder("num_doc > 0 ")
                With TipoComprobante
                    ' Only fields that differ from a fresh CLS_TipoComprobanteInfo become filters,
                    ' so a field set to its default value cannot be searched on. The direction is
                    ' filtered by its enum value, as Insert stores it. For example, FacturasRecibidas
                    ' with Descripcion "PAGOS" gives "num_doc > 0  and CFDDirection = n and
                    ' TypeDescription = 'PAGOS'", where n is the enum value.
                    If .CFDDirection <> defaultTipoComprobante.CFDDirection Then
                        sql.Append(String.Format(" and {0} = {1}", "CFDDirection", Convert.ToInt32(.CFDDirection)))
                    End If
                    ' Text fields are compared with their defaults case-insensitively after
                    ' trimming. Apostrophes are doubled before the value is quoted into the SQL.
                    If String.Compare(.Descripcion.Trim, defaultTipoComprobante.Descripcion.Trim, True) <> 0 Then sql.Append(String.Format(" and {0} = '{1}'", "TypeDescription", .Descripcion.Replace("'", "''")))

                    If .Id <> defaultTipoComprobante.Id Then
                        sql.Append(String.Format(" and {0} = {1}", "NUM_DOC", .Id))
                    End If
                    If String.Compare(.ReportName.Trim, defaultTipoComprobante.ReportName.Trim, True) <> 0 Then sql.Append(String.Format(" and {0} = '{1}'", "ReportName", .ReportName.Replace("'", "''")))
                    If String.Compare(.ReportType.Trim, defaultTipoComprobante.ReportType.Trim, True) <> 0 Then sql.Append(String.Format(" and {0} = '{1}'", "ReportType", .ReportType.Replace("'", "''")))
                    If .TipoCfd <> defaultTipoComprobante.TipoCfd Then
                        ' CStr on an enum gives its numeric value, matching how Insert stores
                        ' CfdType.
                        Dim _tipoCfd As String = CStr(.TipoCfd)
                        sql.Append(String.Format(" and {0} = {1}", "CFDType", _tipoCfd))
                    End If
                    If .TipoOperacion <> defaultTipoComprobante.TipoOperacion Then
                        sql.Append(String.Format(" and {0} = {1}", "TipoOperacion", Convert.ToInt32(.TipoOperacion)))
                    End If

                End With
                Dim maestra As New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
                Dim tableName As String = maestra.GetHeaderTableName(BookName)
                ' If the book has no header table, no query runs and the result stays Nothing.
                If Not String.IsNullOrEmpty(tableName) Then
                    ' Ordering by num_doc makes the lowest key the first element when several rows
                    ' match.
                    Dim Query As String = String.Format("select * from {0} where {1} order by num_doc", tableName, sql.ToString())
                    Dim table As DataTable = SqlHelper.ExecuteDatatable(Query, Me.ConnectionString)
                    If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                        Dim tempList As New List(Of CLS_TipoComprobanteInfo)
                        For Each row As DataRow In table.Rows
                            tempList.Add(GetTipoComprobante(row))
                        Next
                        list = tempList
                    End If
                End If
            Else
                Throw New Exception("No recibí el parámetros necesario para ejecutar esta función.")
            End If
        Catch ex As Exception
            Dim _Message As String = String.Format("CLS_TipoComprobanteDAO.FindBy: {0}", ex.Message)
            System.Console.WriteLine(_Message)
            Throw New Exception(_Message)
        End Try
        Return list
    End Function
    ''' <summary>
    ''' Changes the Report column to text only when INFORMATION_SCHEMA reports its type as nvarchar.
    ''' Any other type, or a missing column, makes the IF false, so running it again does nothing.
    ''' </summary>
    Public Sub AlterTableFieldReport()
        Try
            Dim _maestra As New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
            Dim _TableName As String = _maestra.GetHeaderTableName(m_BookNamePrefix)
            ' The table and column names are formatted into both the schema lookup and the ALTER,
            ' because neither statement accepts them as parameters.
            Dim _query As String = String.Format("if ((select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{0}')and(column_name='{1}'))='nvarchar') begin " &
                     "     ALTER TABLE {0} ALTER COLUMN {1} text end", _TableName, "Report")

            SqlHelper.ExecuteNonQuery(_query, Me.ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
End Class
End Namespace
