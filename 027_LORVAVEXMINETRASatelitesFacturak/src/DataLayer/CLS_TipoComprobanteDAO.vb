' Reads and writes the voucher-type rows of the eFact_OperType book, mapping each row to a
' CLS_TipoComprobanteInfo and back. Every query first resolves the book's physical header table
' through CLS_MAESTRA.GetHeaderTableName. It then either builds SQL text against that table or
' hands a field list to the base class's book helpers. CheckFields is the setup path: it adds
' missing columns and template entries, then calls VerifyDefaultCFDTypes, which seeds the default
' types and attaches the payment-receipt report. Every method that returns Info objects builds
' them through the DataRow overload of GetTipoComprobante, so a new column must be added there, in
' Insert, Update and CheckFields together.
Imports System.Data.SqlClient
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.SDKDefs.SDKDefs
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.CommonApp.CLS_ComercialDataObject
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
''' <summary>
''' Most queries use ConnectionString inherited from CLS_BaseDataObject; the two lookups by integer
''' num_doc resolve the table on the global system connection string instead.
''' </summary>
Public Class CLS_TipoComprobanteDAO
    Inherits CLS_BaseDataObject


    ''' <summary>
    ''' Holds the same text as BookName. Most methods here repeat the literal rather than using
    ''' either, so renaming the book means changing every occurrence.
    ''' </summary>
    Public Const m_BookNamePrefix = "eFact_OperType"

    ''' <summary>
    ''' FindBy resolves the header table through this property.
    ''' </summary>
    Public Shared ReadOnly Property BookName() As String
        Get
            Return "eFact_OperType"
        End Get
    End Property


    ''' <summary>
    ''' Builds the field list for a new book row and returns what InsertinBook returns;
    ''' VerifyDefaultCFDTypes uses that value as the new row's num_doc. Enum properties go in as
    ''' numeric text through CType, so a member whose value is 2 is stored as "2", which
    ''' GetTipoComprobante reads back with CInt.
    ''' </summary>
    Public Function Insert(ByVal TipoInfo As CLS_TipoComprobanteInfo) As Integer

        Try

            Dim Fields As New List(Of CLS_FieldValues)

            Fields.Add(New CLS_FieldValues("eFO_description", TipoInfo.Descripcion, 0))
            Fields.Add(New CLS_FieldValues("eFO_cfdType", CType(TipoInfo.TipoCfd, String), 3))
            Fields.Add(New CLS_FieldValues("eFO_Direction", CType(TipoInfo.CFDDirection, String), 3))
            ' IsRetencion is stored as "1" or "0". Convert.ToBoolean in GetTipoComprobante turns
            ' any nonzero value back into True.
            Fields.Add(New CLS_FieldValues("eFO_isretension", IIf(TipoInfo.IsRetencion, 1, 0).ToString, 4))
            Fields.Add(New CLS_FieldValues("eFO_operType", CType(TipoInfo.TipoOperacion, String), 3))

            Return InsertinBook("eFact_OperType", Fields, Nothing, ConnectionString)

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Writes the same five fields as Insert, in the same order, onto the row identified by
    ''' TipoInfo.Id. The report columns are not in the list, so in this class only
    ''' InsertReportLayout changes them.
    ''' </summary>
    Public Function Update(ByVal TipoInfo As CLS_TipoComprobanteInfo) As Integer

        Try

            Dim Fields As New List(Of CLS_FieldValues)

            Fields.Add(New CLS_FieldValues("eFO_description", TipoInfo.Descripcion, 0))
            Fields.Add(New CLS_FieldValues("eFO_cfdType", CType(TipoInfo.TipoCfd, String), 3))
            Fields.Add(New CLS_FieldValues("eFO_Direction", CType(TipoInfo.CFDDirection, String), 3))
            Fields.Add(New CLS_FieldValues("eFO_isretension", IIf(TipoInfo.IsRetencion, 1, 0).ToString, 4))
            Fields.Add(New CLS_FieldValues("eFO_operType", CType(TipoInfo.TipoOperacion, String), 3))

            Return UpdateinBook("eFact_OperType", Fields, Nothing, TipoInfo.Id, ConnectionString)

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' Updates the existing row whose num_doc equals TipoInfo.Id. No row is inserted, and an Id that
    ''' matches no row changes nothing.
    ''' </summary>
    Public Function InsertReportLayout(ByVal TipoInfo As CLS_TipoComprobanteInfo, ByVal StreamReport As String) As Integer

        Try

            ' The table is resolved on the instance connection. The values travel as parameters,
            ' so a report name containing quotes needs no escaping here.
            Dim HeadrTable As String = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName("eFact_OperType")

            Dim strSQL As String = String.Format("UPDATE {0} SET eFO_ReportName=@ReportName, eFO_Report=@StreamReport, eFO_ReportType=@ReportType  WHERE  num_doc=@TipoOperacion", HeadrTable)
            Dim strParams() As String = New String() {"@ReportName", "@StreamReport", "@ReportType", "@TipoOperacion"}
            ' Id fills @TipoOperacion, which is compared with num_doc; the parameter name has
            ' nothing to do with the TipoOperacion property.
            Dim ReportParams() As Object = New Object() {TipoInfo.ReportName, StreamReport, TipoInfo.ReportType, TipoInfo.Id}

            Return ExecuteNonQuery(strSQL, strParams, ReportParams)

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' Looks up one type by num_doc and returns Nothing when no row matches. Both the table lookup
    ''' and the query use the global system connection string, not this instance's ConnectionString,
    ''' so they follow that setting even when ConnectionString points elsewhere.
    ''' </summary>
    Public Function GetTipoComprobante(ByVal TipoOperacion As Integer) As CLS_TipoComprobanteInfo
        Dim Operacion As CLS_TipoComprobanteInfo = Nothing
        Try

            Dim HeadrTable As String = New CLS_MAESTRA() With {.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString.ToString()}.GetHeaderTableName("eFact_OperType")

            ' The Integer is formatted straight into the SQL text; as a number it cannot carry
            ' quotes.
            Dim tbCfdTypes As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE num_doc={1}", HeadrTable, TipoOperacion), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString.ToString)

            If tbCfdTypes IsNot Nothing AndAlso tbCfdTypes.Rows.Count > 0 Then
                Dim Row As DataRow = tbCfdTypes.Rows(0)
                Operacion = GetTipoComprobante(Row)
            End If

            Return Operacion

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same lookup as the overload above, but the SELECT runs through the caller's transaction
    ''' object and its result is cast to DataTable. The table name is still resolved outside the
    ''' transaction, on the system connection.
    ''' </summary>
    Public Function GetTipoComprobante(ByVal TipoOperacion As Integer, ByVal Transaction As CLS_SqlCommandWithTransaction) As CLS_TipoComprobanteInfo

        Dim Operacion As CLS_TipoComprobanteInfo = Nothing

        Try

            Dim HeadrTable As String = New CLS_MAESTRA() With {.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString.ToString()}.GetHeaderTableName("eFact_OperType")

            Dim strSQL As String = String.Format("SELECT * FROM {0} WHERE num_doc={1}", HeadrTable, TipoOperacion)
            Dim tbCfdTypes As DataTable = CType(Transaction.ExecuteScalar(strSQL), DataTable)

            If tbCfdTypes IsNot Nothing AndAlso tbCfdTypes.Rows.Count > 0 Then
                Dim Row As DataRow = tbCfdTypes.Rows(0)
                Operacion = GetTipoComprobante(Row)
            End If

            Return Operacion

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Matches eFO_description exactly as given, with no trimming. Single quotes are doubled, so
    ''' d'x becomes 'd''x' in the literal, and Nothing is searched as an empty string. When several
    ''' rows share the description, only the first returned is used.
    ''' </summary>
    Public Function GetTipoComprobanteByDescription(ByVal Description As String) As CLS_TipoComprobanteInfo

        Try

            Dim Operacion As CLS_TipoComprobanteInfo = Nothing

            Dim HeadrTable As String = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName("eFact_OperType")

            Dim tbCfdTypes As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE {1}='{2}'", HeadrTable, "eFO_description", If(Description, String.Empty).Replace("'", "''")), ConnectionString)

            If tbCfdTypes Is Nothing Then Return Operacion

            If tbCfdTypes.Rows.Count > 0 Then
                Dim Row As DataRow = tbCfdTypes.Rows(0)
                Operacion = GetTipoComprobante(Row)
            End If

            Return Operacion

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Loads the whole table, then filters in memory with DataTable.Select on eFO_cfdType=4.
    ''' Returns the first matching row mapped to an Info, or Nothing when the table is empty or
    ''' nothing matches.
    ''' </summary>
    Public Function GetReciboNetTipoComprobante() As CLS_TipoComprobanteInfo

        Try

            Dim Operacion As CLS_TipoComprobanteInfo = Nothing

            Dim HeadrTable As String = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName("eFact_OperType")

            Dim tbCfdTypes As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0}", HeadrTable), ConnectionString)

            If tbCfdTypes Is Nothing Then Return Operacion

            If tbCfdTypes.Rows.Count > 0 Then
                Dim Rows() As DataRow = tbCfdTypes.Select("eFO_cfdType=4")

                If Rows.Length > 0 Then Operacion = GetTipoComprobante(Rows(0))
            End If

            Return Operacion

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Maps one book row to an Info. Numeric and boolean columns are assigned only when not DBNull,
    ''' so they otherwise keep the constructor defaults. Text columns go through ToString, which
    ''' turns DBNull into an empty string, then Trim. The row must carry every column named here,
    ''' since Row.Item throws on a missing one. Any failure is rethrown as a new Exception whose
    ''' message embeds the original message, without the original as inner exception.
    ''' </summary>
    Public Function GetTipoComprobante(ByVal Row As DataRow) As CLS_TipoComprobanteInfo

        Dim Operacion As CLS_TipoComprobanteInfo = Nothing

        Try

            Operacion = New CLS_TipoComprobanteInfo

            With Operacion
                If Not IsDBNull(Row.Item("num_doc")) Then .Id = CInt(Row.Item("num_doc"))
                If Not IsDBNull(Row.Item("eFO_operType")) Then .TipoOperacion = CType(CInt(Row.Item("eFO_operType")), TipoOperacion)
                .Descripcion = Row.Item("eFO_description").ToString.Trim

                If Not IsDBNull(Row.Item("eFO_cfdType")) Then .TipoCfd = CType(CInt(Row.Item("eFO_cfdType")), TypeCFD)
                ' Unlike TipoOperacion and TipoCfd, the direction is converted from the raw column
                ' value with CType, with no CInt step.
                If Not IsDBNull(Row.Item("eFO_Direction")) Then .CFDDirection = CType(Row.Item("eFO_Direction"), CLS_ComprobanteInfo.eCFDDirection)
                .ReportName = Row.Item("eFO_ReportName").ToString.Trim
                .Report = Row.Item("eFO_Report").ToString.Trim
                .ReportType = Row.Item("eFO_ReportType").ToString.Trim
                If Not IsDBNull(Row.Item("eFO_isretension")) Then .IsRetencion = Convert.ToBoolean(Row.Item("eFO_isretension"))
            End With

            Return Operacion

        Catch ex As Exception
            Dim Message As String = String.Format("Ocurrio un error al carga los Tipos de Comprobante (Error:{0} )", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

    End Function
    ''' <summary>
    ''' Returns one Info per table row, in the order the SELECT returned them. A Nothing table and
    ''' an empty table both give an empty list, never Nothing.
    ''' </summary>
    Public Function GetTiposComprobante() As List(Of CLS_TipoComprobanteInfo)

        Try
            Dim ListaTipos As New List(Of CLS_TipoComprobanteInfo)
            Dim tbCfdTypes As DataTable = GetTiposComprobanteTable()
            If tbCfdTypes Is Nothing Then Return ListaTipos
            If tbCfdTypes.Rows.Count > 0 Then

                Dim cfdType As CLS_TipoComprobanteInfo

                For Each Row As DataRow In tbCfdTypes.Rows
                    cfdType = GetTipoComprobante(Row)
                    ListaTipos.Add(cfdType)
                Next

            End If

            Return ListaTipos

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetTiposComprobanteParaEmision() As List(Of CLS_TipoComprobanteInfo)

        Try
            Dim ListaTipos As New List(Of CLS_TipoComprobanteInfo)
            Dim tbCfdTypes As DataTable = GetTiposComprobanteTable()
            If tbCfdTypes Is Nothing Then Return ListaTipos
            If tbCfdTypes.Rows.Count > 0 Then

                ' Keeps only rows whose eFO_Direction is not 0, using a filter expression over
                ' current rows; the DataTable itself is not changed. Example: rows with directions
                ' 0, 1 and 2 give a list of two Infos, for 1 and 2.
                Dim dRows As DataRow() = tbCfdTypes.Select(String.Format("{0}<>{1}", "eFO_Direction", 0), String.Empty, DataViewRowState.CurrentRows)
                For i As Integer = 0 To dRows.Length - 1
                    ListaTipos.Add(GetTipoComprobante(dRows(i)))
                Next

            End If

            Return ListaTipos

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Returns the book rows unmapped, with every column, on the instance connection.
    ''' GetTiposComprobante and GetTiposComprobanteParaEmision build their lists from it.
    ''' </summary>
    Public Function GetTiposComprobanteTable() As DataTable

        Try

            Dim HeadrTable As String = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName("eFact_OperType")

            Return SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0}", HeadrTable), ConnectionString)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same as GetTiposComprobanteTable, limited to rows whose eFO_Report column is not NULL.
    ''' </summary>
    Public Function GetTiposComprobanteTableWhitReport() As DataTable

        Try

            Dim HeadrTable As String = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName("eFact_OperType")

            Return SqlHelper.ExecuteDatatable("SELECT * FROM " & HeadrTable & " WHERE eFO_Report IS NOT NULL", ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Brings the book up to date in one pass. For each of the eight expected fields it collects a
    ''' column definition if the header table lacks that column, and registers the field in the book
    ''' template at position cont. A single ALTER TABLE then adds all missing columns.
    ''' VerifyDefaultCFDTypes runs afterwards whether or not the column pass happened, and it reads
    ''' rows through GetTipoComprobante, which needs those columns.
    ''' </summary>
    Public Function CheckFields() As Integer

        Try

            Dim Obj As New CLS_BaseDataObject


            ' Schema of the physical header table; only its Columns collection is used, to see
            ' which fields already exist.
            Dim tbBook As DataTable = MOD_Funciones.GetHeaderTableSchema("eFact_OperType")

            Dim strSQL As String = String.Format(My.Resources.QRY_CheckXmlTemplate, "eFact_OperType")
            ' The book's template. CInt of Nothing gives 0: without a book, the column pass is
            ' skipped, but the default types are still verified at the end.
            Dim DocNum As Integer = CInt(Obj.ExecuteScalar(strSQL, Nothing, Nothing))

            Dim fieldsSQL As String = String.Empty




            ' Needs both the schema and a template number. If either is missing, no columns or
            ' template entries are touched.
            If tbBook IsNot Nothing AndAlso tbBook.Columns.Count > 0 AndAlso DocNum > 0 Then

                ' cont is the template position passed to CheckFieldinTemplate. It runs from 0 to
                ' 7 in the order the fields appear below, so inserting a field shifts every later
                ' position.
                Dim cont As Integer = 0


                Dim FieldName As String
                Dim TitleSQL As String
                Dim DefaultValue As String

                FieldName = "eFO_description"
                TitleSQL = FieldName & " NVARCHAR(50) NULL"
                DefaultValue = MODAPP.FieldsDescription

                If Not tbBook.Columns.Contains(FieldName) Then
                    ' Definitions are joined with commas, the first without one. Example: if only
                    ' eFO_ReportType and eFO_isretension are missing, fieldsSQL ends as
                    ' "eFO_ReportType NVARCHAR(50) NULL,eFO_isretension INT NULL".
                    fieldsSQL = fieldsSQL & IIf(fieldsSQL.Trim = String.Empty, TitleSQL, "," & TitleSQL)

                End If


                ' Called for every field, whether the column exists or not, so the template is
                ' checked independently of the table columns.
                MOD_Funciones.CheckFieldinTemplate(cont, FieldType.Texto, FieldName, DocNum, DefaultValue, 50)


                cont = cont + 1

                FieldName = "eFO_cfdType"
                TitleSQL = FieldName & " INT NULL"
                DefaultValue = MODAPP.Header_Field_eFO_cfdType

                If Not tbBook.Columns.Contains(FieldName) Then
                    fieldsSQL = fieldsSQL & IIf(fieldsSQL.Trim = String.Empty, TitleSQL, "," & TitleSQL)

                End If


                MOD_Funciones.CheckFieldinTemplate(cont, FieldType.Numero, FieldName, DocNum, DefaultValue, 0)

                cont = cont + 1

                FieldName = "eFO_ReportName"
                TitleSQL = FieldName & " NVARCHAR(50) NULL"
                DefaultValue = MODAPP.Header_Field_ReportName

                If Not tbBook.Columns.Contains(FieldName) Then
                    fieldsSQL = fieldsSQL & IIf(fieldsSQL.Trim = String.Empty, TitleSQL, "," & TitleSQL)

                End If


                MOD_Funciones.CheckFieldinTemplate(cont, FieldType.Texto, FieldName, DocNum, DefaultValue, 50)

                cont = cont + 1

                FieldName = "eFO_Report"
                ' eFO_Report is created as IMAGE; AlterTableFieldReport converts an existing
                ' column to the same type.
                TitleSQL = FieldName & " IMAGE NULL"
                DefaultValue = MODAPP.Header_Field_Report

                If Not tbBook.Columns.Contains(FieldName) Then
                    fieldsSQL = fieldsSQL & IIf(fieldsSQL.Trim = String.Empty, TitleSQL, "," & TitleSQL)

                End If


                MOD_Funciones.CheckFieldinTemplate(cont, FieldType.Texto, FieldName, DocNum, DefaultValue, 50)
                cont = cont + 1

                FieldName = "eFO_ReportType"
                TitleSQL = FieldName & " NVARCHAR(50) NULL"
                DefaultValue = "Nombre de Archivo Crystal"

                If Not tbBook.Columns.Contains(FieldName) Then
                    fieldsSQL = fieldsSQL & IIf(fieldsSQL.Trim = String.Empty, TitleSQL, "," & TitleSQL)

                End If


                MOD_Funciones.CheckFieldinTemplate(cont, FieldType.Clave, FieldName, DocNum, DefaultValue, 50)
                cont = cont + 1

                ' eFO_Direction
                FieldName = "eFO_Direction"
                TitleSQL = FieldName & " INT NULL"
                DefaultValue = "Dirección del Comprobante"

                If Not tbBook.Columns.Contains(FieldName) Then
                    fieldsSQL = fieldsSQL & IIf(fieldsSQL.Trim = String.Empty, TitleSQL, "," & TitleSQL)

                End If


                MOD_Funciones.CheckFieldinTemplate(cont, FieldType.Numero, FieldName, DocNum, DefaultValue, 50)
                cont = cont + 1

                'eFO_operType
                FieldName = "eFO_operType"
                TitleSQL = FieldName & " INT NULL"
                DefaultValue = "Tipo de Operación"

                If Not tbBook.Columns.Contains(FieldName) Then
                    fieldsSQL = fieldsSQL & IIf(fieldsSQL.Trim = String.Empty, TitleSQL, "," & TitleSQL)

                End If


                MOD_Funciones.CheckFieldinTemplate(cont, FieldType.Numero, FieldName, DocNum, DefaultValue, 0)
                cont = cont + 1

                ' Insert and Update write it, GetTipoComprobante reads it.
                FieldName = "eFO_isretension"
                TitleSQL = FieldName & " INT NULL"
                If Not tbBook.Columns.Contains(FieldName) Then
                    fieldsSQL = fieldsSQL & IIf(fieldsSQL.Trim = String.Empty, TitleSQL, "," & TitleSQL)
                End If
                ' This field passes its own name as the default value, where the other fields pass
                ' a caption.
                MOD_Funciones.CheckFieldinTemplate(cont, FieldType.Numero, FieldName, DocNum, FieldName, 0)


                ' An empty list means the table already has every column, so no ALTER runs.
                If fieldsSQL.Trim <> String.Empty Then

                    Dim HeadrTable As String = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName("eFact_OperType")

                    ' Continuing the example, this runs ALTER TABLE on the header table with ADD
                    ' eFO_ReportType NVARCHAR(50) NULL,eFO_isretension INT NULL, adding both
                    ' columns in one statement.
                    strSQL = String.Format("ALTER TABLE {0} ADD {1}", HeadrTable, fieldsSQL)
                    Obj.ExecuteNonQuery(strSQL, Nothing, Nothing)
                End If

            End If

            VerifyDefaultCFDTypes()

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Seeds the default voucher types on a DAO instance created here. Existing rows are read once
    ''' into ListTypes before any insert, and each candidate is checked against that snapshot with
    ''' the Info's FindBy predicate. A row added earlier in this same call is therefore not seen by
    ''' later checks. Only the Retencion entry is updated when found; the other types are left as
    ''' they are.
    ''' </summary>
    Public Sub VerifyDefaultCFDTypes()
        Try
            Dim TypeDAO As New CLS_TipoComprobanteDAO

            Dim ListTypes As List(Of CLS_TipoComprobanteInfo) = TypeDAO.GetTiposComprobante()
            Dim TipoComprobante As New CLS_TipoComprobanteInfo
            Dim finfo As CLS_TipoComprobanteInfo
            ' IdType starts at 0 and is overwritten by several inserts below. The report
            ' attachment for "Recibos de Pago" uses whatever value it holds at that point.
            Dim IdType As Integer = 0

            'Factura de Venta
            TipoComprobante.TipoCfd = TypeCFD.Ingreso
            TipoComprobante.TipoOperacion = TipoOperacion.Factura
            TipoComprobante.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
            TipoComprobante.Descripcion = "Factura"
            TipoComprobante.IsRetencion = False


            finfo = ListTypes.Find(AddressOf TipoComprobante.FindBy)

            If finfo Is Nothing Then
                Dim val As Integer = TypeDAO.Insert(TipoComprobante)
                IdType = val
            End If

            'Nota de Credito 
            TipoComprobante = New CLS_TipoComprobanteInfo
            TipoComprobante.TipoCfd = TypeCFD.Egreso
            TipoComprobante.TipoOperacion = TipoOperacion.NotaCredito
            TipoComprobante.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
            TipoComprobante.Descripcion = "Nota de Crédito"
            TipoComprobante.IsRetencion = False


            finfo = ListTypes.Find(AddressOf TipoComprobante.FindBy)

            If finfo Is Nothing Then
                TypeDAO.Insert(TipoComprobante)
            End If


            'Factura de Compra
            TipoComprobante = New CLS_TipoComprobanteInfo
            ' No TipoOperacion is set here or for Retencion, so both keep the constructor default.
            TipoComprobante.TipoCfd = TypeCFD.Ingreso
            TipoComprobante.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
            TipoComprobante.Descripcion = "Factura de Compra"
            TipoComprobante.IsRetencion = False


            finfo = ListTypes.Find(AddressOf TipoComprobante.FindBy)

            If finfo Is Nothing Then
                Dim val As Integer = TypeDAO.Insert(TipoComprobante)
                IdType = val
            End If

            TipoComprobante = New CLS_TipoComprobanteInfo
            TipoComprobante.TipoCfd = TypeCFD.Ingreso
            TipoComprobante.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
            TipoComprobante.Descripcion = "Retencion"
            TipoComprobante.IsRetencion = True


            finfo = ListTypes.Find(AddressOf TipoComprobante.FindBy)

            ' When Retencion already exists, its Id is copied onto the candidate and Update
            ' rewrites all five fields from it, so every run restores the stored row to these
            ' values.
            If finfo Is Nothing Then
                TypeDAO.Insert(TipoComprobante)
            Else
                TipoComprobante.Id = finfo.Id
                TypeDAO.Update(TipoComprobante)
            End If

            TipoComprobante = New CLS_TipoComprobanteInfo
            TipoComprobante.TipoCfd = TypeCFD.Traslado
            TipoComprobante.TipoOperacion = TipoOperacion.Traslado
            TipoComprobante.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
            TipoComprobante.Descripcion = "Documento de Traslado"
            TipoComprobante.IsRetencion = False

            finfo = ListTypes.Find(AddressOf TipoComprobante.FindBy)

            If finfo Is Nothing Then
                TypeDAO.Insert(TipoComprobante)
            End If

            TipoComprobante = New CLS_TipoComprobanteInfo
            TipoComprobante.TipoCfd = TypeCFD.Pago
            TipoComprobante.TipoOperacion = TipoOperacion.Pago
            TipoComprobante.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
            TipoComprobante.Descripcion = "Recibos de Pago"
            TipoComprobante.IsRetencion = False

            finfo = ListTypes.Find(AddressOf TipoComprobante.FindBy)

            If finfo Is Nothing Then
                ' IdType becomes the new row's num_doc only when "Recibos de Pago" is inserted
                ' here. Otherwise it keeps any value set by an earlier insert in this call.
                IdType = TypeDAO.Insert(TipoComprobante)
            End If

            ' The report bytes come from the embedded resources. They are attached to the voucher
            ' type through the file-attach store, keyed by ProgramSec "TipoComprobante" and IdSec.
            Dim reportStream() As Byte = My.Resources.FA_CFDi___ReportesCrystal__Comprobante_de_Pago
            Dim FileAttachBo As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
            Dim FileAttachInfo As New CLS_FileAttachInfo
            ' The found row's Id is used only while IdType is still 0, that is, when no insert in
            ' this call has set it.
            If IdType = 0 Then IdType = finfo.Id
            FileAttachInfo.ProgramSec = "TipoComprobante"
            FileAttachInfo.IdSec = IdType
            FileAttachInfo.AttachDate = Now
            FileAttachInfo.FileName = "FA-CFDI Incluye Recibos en dinero y en especie.rpt"
            FileAttachInfo.FileData = reportStream

            ' Saves only when the lookup returns nothing or an attachment without FileData. The ?.
            ' operator makes a missing attachment count as Nothing, so an existing report file is
            ' not overwritten.
            If FileAttachBo.GetFileAttach(FileAttachInfo.ProgramSec, FileAttachInfo.IdSec, True)?.FileData Is Nothing Then FileAttachBo.Save(FileAttachInfo)
            If IdType = 0 Then IdType = finfo.Id
            TipoComprobante.ReportName = FileAttachInfo.FileName
            TipoComprobante.ReportType = "Administrado por el Libro CFDI"
            TipoComprobante.Id = IdType
            ' Points the type's report columns at the attached file: ReportName gets the file
            ' name, ReportType the fixed caption and eFO_Report an empty string, all on the row
            ' whose num_doc equals IdType.
            InsertReportLayout(TipoComprobante, String.Empty)

            TipoComprobante = New CLS_TipoComprobanteInfo
            TipoComprobante.TipoCfd = TypeCFD.Pago
            TipoComprobante.TipoOperacion = TipoOperacion.Pago
            TipoComprobante.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
            TipoComprobante.Descripcion = "Recibos de Pago (Retenciones)"
            TipoComprobante.IsRetencion = False

            finfo = ListTypes.Find(AddressOf TipoComprobante.FindBy)

            If finfo Is Nothing Then
                IdType = TypeDAO.Insert(TipoComprobante)
            End If

            'Facturas Anticipos
            'Anticipos

            TipoComprobante = New CLS_TipoComprobanteInfo
            TipoComprobante.TipoCfd = TypeCFD.Ingreso
            TipoComprobante.TipoOperacion = TipoOperacion.Anticipos
            TipoComprobante.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
            TipoComprobante.Descripcion = "Anticipos_"
            TipoComprobante.IsRetencion = False

            finfo = ListTypes.Find(AddressOf TipoComprobante.FindBy)

            If finfo Is Nothing Then
                IdType = TypeDAO.Insert(TipoComprobante)
            End If

        Catch ex As Exception

            Dim Message As String = String.Format("Ocurrio un error al Verificar los Tipos de Comprobante (Error:{0} )", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Sub


    ''' <summary>
    ''' Seeds the single payroll-receipt type with the same snapshot-and-FindBy check as
    ''' VerifyDefaultCFDTypes; TipoOperacion and IsRetencion keep their defaults. CheckFields does
    ''' not call it.
    ''' </summary>
    Public Sub VerifyReciboNEtCFDTypes()

        Try
            Dim TypeDAO As New CLS_TipoComprobanteDAO

            Dim ListTypes As List(Of CLS_TipoComprobanteInfo) = TypeDAO.GetTiposComprobante()
            Dim TipoComprobante As New CLS_TipoComprobanteInfo

            'Recibos de Nómina
            TipoComprobante.TipoCfd = TypeCFD.Egreso
            TipoComprobante.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.RecibosEmitidos
            TipoComprobante.Descripcion = "Recibo de Nómina"


            If ListTypes.Find(AddressOf TipoComprobante.FindBy) Is Nothing Then
                TypeDAO.Insert(TipoComprobante)
            End If

        Catch ex As Exception

            Dim Message As String = String.Format("Ocurrio un error al Verificar los Tipos de Comprobante (Error:{0} )", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

    End Sub

    ''' <summary>
    ''' Query-by-example search. A fresh CLS_TipoComprobanteInfo supplies the default for every
    ''' property, and only properties that differ from it become criteria. Example: an Info with
    ''' only Descripcion "Factura" set yields " where 1=1  and eFO_description='Factura'". A
    ''' property deliberately set to its default is therefore not filtered on. Returns the matches,
    ''' or Nothing when the table name is empty or no row matches.
    ''' </summary>
    Public Function FindBy(ByVal TipoComprobante As CLS_TipoComprobanteInfo) As List(Of CLS_TipoComprobanteInfo)

        Try
            If TipoComprobante Is Nothing Then Throw New Exception("Para Buscar un Tipo de Comprobante, debe de Pasar un Criterio de Comparación")

            Dim lBook As New CLS_TipoComprobanteInfo
            Dim lInfo As CLS_TipoComprobanteInfo = TipoComprobante

            ' Each criterion below is appended as " and ...", after a condition that holds for every row.
            Dim lsql As New StringBuilder(" where 1=1 ")
            If lInfo.CFDDirection <> lBook.CFDDirection Then
                ' The direction is written as its enum value, as Insert stores it.
                lsql.Append(String.Format(" and {0}={1}", "eFO_Direction", Convert.ToInt32(lInfo.CFDDirection)))
            End If
            ' Whether to filter is decided by a trimmed, case-insensitive comparison with the
            ' default. The value appended is untrimmed, with single quotes doubled.
            If String.Compare(lInfo.Descripcion.Trim, lBook.Descripcion.Trim, True) <> 0 Then
                lsql.Append(String.Format(" and {0}='{1}'", "eFO_description", lInfo.Descripcion.Replace("'", "''")))
            End If
            If lInfo.Id <> lBook.Id Then
                lsql.Append(String.Format(" and {0}={1}", "num_doc", lInfo.Id))
            End If
            If String.Compare(lInfo.ReportName.Trim, lBook.ReportName.Trim, True) <> 0 Then
                lsql.Append(String.Format(" and {0}='{1}'", "eFO_ReportName", lInfo.ReportName.Replace("'", "''")))
            End If
            If String.Compare(lInfo.ReportType.Trim, lBook.ReportType.Trim, True) <> 0 Then
                lsql.Append(String.Format(" and {0}='{1}'", "eFO_ReportType", lInfo.ReportType.Replace("'", "''")))
            End If

            If lInfo.TipoCfd <> lBook.TipoCfd Then
                ' Assigning the enum to a String gives its numeric text, which is how Insert
                ' stores eFO_cfdType.
                Dim tp As String = lInfo.TipoCfd
                lsql.Append(String.Format(" and {0}={1}", "eFO_cfdType", tp))
            End If
            If lInfo.TipoOperacion <> lBook.TipoOperacion Then
                lsql.Append(String.Format(" and {0}={1}", "eFO_operType", Convert.ToInt32(lInfo.TipoOperacion)))
            End If
            Dim tbCfdTypes As DataTable
            Dim HeadrTable As String = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)

            ' With an empty table name the query is skipped and the method falls through, yielding
            ' Nothing just as when no row matches.
            If Not String.IsNullOrEmpty(HeadrTable) Then
                tbCfdTypes = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} {1}", HeadrTable, lsql.ToString), ConnectionString)

                If tbCfdTypes IsNot Nothing AndAlso tbCfdTypes.Rows.Count > 0 Then
                    Dim ListaTipos As New List(Of CLS_TipoComprobanteInfo)
                    For Each Row As DataRow In tbCfdTypes.Rows
                        ListaTipos.Add(GetTipoComprobante(Row))
                    Next

                    Return ListaTipos
                End If
            End If

        Catch ex As Exception
            Dim Message As String = String.Format("Ocurrio un error al Buscar los Tipos de Comprobante (Error:{0} )", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Changes the type of the existing eFO_Report column to image in place. If the column is
    ''' absent the ALTER fails and the exception is rethrown; CheckFields is what creates it.
    ''' </summary>
    Public Sub AlterTableFieldReport()

        Dim headrTable As String
        Try

            headrTable = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName("eFact_OperType")

            Dim strSql As String = String.Format("alter table {0} alter column {1} image", headrTable, "eFO_Report")

            SqlHelper.ExecuteNonQuery(strSql, ConnectionString)

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

End Class
End Namespace
