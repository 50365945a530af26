' Maps rows of one header table, keyed by the column NUM_DOC, to and from CLS_Facturas_Info
' objects. The constructor picks the connection string and the table name from global
' configuration. The reads build SELECT text against HeaderTableName and run it through SqlHelper.
' Inserts and updates send a list of column/value/type entries to the eBOOK InsertinBook and
' UpdateinBook functions under BookName. Delete makes NUM_DOC negative instead of removing the
' row, so every read filters on NUM_DOC > 0 to hide those rows.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.DIOT

Namespace DataLayer.DIOT
Public Class CLS_Facturas_DAL
#Region "Atributos y Propiedades"
    ''' <summary>
    ''' Book key passed to CLS_MAESTRA.GetHeaderTableName and to the eBOOK insert and update
    ''' functions. The writes always use this constant, even when the reads use a resolved
    ''' HeaderTableName.
    ''' </summary>
    Public Const BookName As String = "gAduana_Facturas"
    ''' <summary>
    ''' Physical table used by the SELECT and UPDATE statements. It keeps the value of BookName
    ''' unless the constructor resolves another name. It is a public field, so a caller can point
    ''' the reads and Delete at another table.
    ''' </summary>
    Public HeaderTableName As String = BookName
    Private m_ConnectionString As String
    Public Property ConnectionString() As String
        Get
            Return m_ConnectionString
        End Get
        Set(ByVal Value As String)
            m_ConnectionString = Value
        End Set
    End Property
#End Region

#Region "Constructores"
    ''' <summary>
    ''' Does nothing unless a global CONFIG with a non-empty SystemConnectionString exists.
    ''' Otherwise ConnectionString stays Nothing and HeaderTableName keeps the value of BookName,
    ''' and each query then runs with no connection string.
    ''' </summary>
    Public Sub New()
        If Not [GLOBAL].CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
            ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            Dim objMasterDAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
            Me.HeaderTableName = objMasterDAL.GetHeaderTableName(BookName)
        End If
    End Sub
#End Region

#Region "Métodos Generador"
    ''' <summary>
    ''' Returns every row whose NUM_DOC is positive, so rows hidden by Delete are left out.
    ''' </summary>
    Public Function GetEntityObject() As DataTable
        Try
            Dim sSQL As String
            Dim dt As DataTable

            sSQL = String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0", Me.HeaderTableName)

            dt = SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)

            ' An empty result comes back as Nothing, not as an empty DataTable, so callers must
            ' test for Nothing before reading Rows.
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then Return dt

            Return Nothing
        Catch err As Exception
            Dim strMessage As String
            strMessage = String.Format("CLS_Facturas_DAL.GetEntityObject: {0}", err.Message)
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try
    End Function

    ''' <summary>
    ''' Copies one row's columns onto a new entity. A DBNull column is skipped, so that property
    ''' keeps the default it had when the object was built. A null row throws, and the catch below
    ''' wraps that as "CLS_Facturas_DAL.GetEntityObject: No recibí los datos…".
    ''' </summary>
    Public Function GetEntityObject(Row As DataRow) As CLS_Facturas_Info
        Try
            If Row Is Nothing Then Throw New Exception("No recibí los datos para llenar el objeto entidad.")

            Dim objReturn As New CLS_Facturas_Info

            If Not Row Is Nothing Then
                With objReturn
                    ' NUM_DOC is the only optional column, so a row from a query that leaves it
                    ' out still maps, with Id left at its default.
                    If Row.Table.Columns.Contains("NUM_DOC") AndAlso Not IsDBNull(Row("NUM_DOC")) Then .Id = Row("NUM_DOC")
                    ' These columns are read without a Contains check. If any of them is absent
                    ' from the row's table, the indexer throws and the whole mapping fails through
                    ' the catch.
                    If Not IsDBNull(Row("Clave")) Then .Clave = Row("Clave")
                    If Not IsDBNull(Row("Patente")) Then .Patente = Row("Patente")
                    If Not IsDBNull(Row("Pedimento")) Then .Pedimento = Row("Pedimento")
                    If Not IsDBNull(Row("SeccionAduanera")) Then .SeccionAduanera = Row("SeccionAduanera")
                    ' FechaFacturacion must also be non-empty. A row holding "" leaves the date at
                    ' its default, which matches the DateTime.MinValue case that Insert writes as
                    ' Nothing.
                    If Not IsDBNull(Row("FechaFacturacion")) AndAlso Row("FechaFacturacion") <> "" Then .FechaFacturacion = Row("FechaFacturacion")
                    If Not IsDBNull(Row("NumeroFactura")) Then .NumeroFactura = Row("NumeroFactura")
                    If Not IsDBNull(Row("TerminoFacturacion")) Then .TerminoFacturacion = Row("TerminoFacturacion")
                    If Not IsDBNull(Row("MonedaFacturacion")) Then .MonedaFacturacion = Row("MonedaFacturacion")
                    If Not IsDBNull(Row("ValorDolares")) Then .ValorDolares = Row("ValorDolares")
                    If Not IsDBNull(Row("ValorMonedaExtranjera")) Then .ValorMonedaExtranjera = Row("ValorMonedaExtranjera")
                    If Not IsDBNull(Row("PaisFacturacion")) Then .PaisFacturacion = Row("PaisFacturacion")
                    If Not IsDBNull(Row("EntidadFedFacturacion")) Then .EntidadFedFacturacion = Row("EntidadFedFacturacion")
                    If Not IsDBNull(Row("IndentFiscalProveedor")) Then .IndentFiscalProveedor = Row("IndentFiscalProveedor")
                    If Not IsDBNull(Row("ProveedorMercancia")) Then .ProveedorMercancia = Row("ProveedorMercancia")
                    If Not IsDBNull(Row("CalleProveedor")) Then .CalleProveedor = Row("CalleProveedor")
                    If Not IsDBNull(Row("NumInteriorProveedor")) Then .NumInteriorProveedor = Row("NumInteriorProveedor")
                    If Not IsDBNull(Row("NumExteriorProveedor")) Then .NumExteriorProveedor = Row("NumExteriorProveedor")
                    If Not IsDBNull(Row("CpProveedor")) Then .CpProveedor = Row("CpProveedor")
                    If Not IsDBNull(Row("MunicipioProveedor")) Then .MunicipioProveedor = Row("MunicipioProveedor")
                    If Not IsDBNull(Row("FechaPagoReal")) Then .FechaPagoReal = Row("FechaPagoReal")
                End With
            End If

            Return objReturn
        Catch err As Exception
            Dim strMessage As String
            strMessage = String.Format("CLS_Facturas_DAL.GetEntityObject: {0}", err.Message)
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try
    End Function

    ''' <summary>
    ''' Loads a single row by key and maps it with the DataRow overload. Only the first row is used
    ''' if several match.
    ''' </summary>
    Public Function GetEntityObject(ByVal Id As Integer) As CLS_Facturas_Info
        Try
            Dim sSQL As String
            Dim dt As DataTable

            ' The extra NUM_DOC > 0 makes a deleted key find nothing. For example, after
            ' Delete(15) the row holds -15, and both GetEntityObject(15) and GetEntityObject(-15)
            ' return no row.
            sSQL = String.Format("SELECT * FROM {0} WHERE NUM_DOC = {1} AND NUM_DOC > 0", Me.HeaderTableName, Id)

            dt = SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)

            Dim objReturn As New CLS_Facturas_Info
            ' When no row matches, the method returns a fresh, unfilled CLS_Facturas_Info, not
            ' Nothing. Callers cannot tell "not found" apart from an empty record by testing for
            ' Nothing.
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then objReturn = GetEntityObject(dt.Rows(0))

            Return objReturn
        Catch err As Exception
            Dim strMessage As String
            strMessage = String.Format("CLS_Facturas_DAL.GetEntityObject: {0}", err.Message)
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try
    End Function
#End Region

#Region "Métodos de Persistencia"
    ''' <summary>
    ''' Builds one CLS_FieldValues entry per column, each with a field-type tag, and passes the list
    ''' to InsertinBook. The method returns whatever integer InsertinBook gives back. A Nothing
    ''' argument throws, and the catch wraps that as "CLS_Facturas_DAL.Insert: No recibí el
    ''' parámetro correcto."
    ''' </summary>
    Public Function Insert(ByVal FacturasInfo As CLS_Facturas_Info) As Integer
        Try
            If Not FacturasInfo Is Nothing Then
                With FacturasInfo
                    Dim listFieldValuesTmp As New List(Of CLS_FieldValues)
                    With FacturasInfo
                        listFieldValuesTmp.Add(New CLS_FieldValues("Clave", .Clave, ModEnums.FieldType.STRING))
                        listFieldValuesTmp.Add(New CLS_FieldValues("Patente", .Patente, ModEnums.FieldType.STRING))
                        listFieldValuesTmp.Add(New CLS_FieldValues("Pedimento", .Pedimento, ModEnums.FieldType.STRING))
                        listFieldValuesTmp.Add(New CLS_FieldValues("SeccionAduanera", .SeccionAduanera, ModEnums.FieldType.STRING))
                        ' An unset date (DateTime.MinValue) is sent as Nothing rather than as the
                        ' year-1 value. Every other field, FechaPagoReal included, is passed as it
                        ' stands.
                        If Not .FechaFacturacion.Equals(DateTime.MinValue) Then listFieldValuesTmp.Add(New CLS_FieldValues("FechaFacturacion", .FechaFacturacion, ModEnums.FieldType.DATE_TYPE)) Else listFieldValuesTmp.Add(New CLS_FieldValues("FechaFacturacion", Nothing, ModEnums.FieldType.DATE_TYPE))
                        listFieldValuesTmp.Add(New CLS_FieldValues("NumeroFactura", .NumeroFactura, ModEnums.FieldType.TEXT))
                        listFieldValuesTmp.Add(New CLS_FieldValues("TerminoFacturacion", .TerminoFacturacion, ModEnums.FieldType.TEXT))
                        listFieldValuesTmp.Add(New CLS_FieldValues("MonedaFacturacion", .MonedaFacturacion, ModEnums.FieldType.TEXT))
                        listFieldValuesTmp.Add(New CLS_FieldValues("ValorDolares", .ValorDolares, ModEnums.FieldType.DOUBLE_NUMBER))
                        listFieldValuesTmp.Add(New CLS_FieldValues("ValorMonedaExtranjera", .ValorMonedaExtranjera, ModEnums.FieldType.DOUBLE_NUMBER))
                        listFieldValuesTmp.Add(New CLS_FieldValues("PaisFacturacion", .PaisFacturacion, ModEnums.FieldType.TEXT))
                        listFieldValuesTmp.Add(New CLS_FieldValues("EntidadFedFacturacion", .EntidadFedFacturacion, ModEnums.FieldType.TEXT))
                        listFieldValuesTmp.Add(New CLS_FieldValues("IndentFiscalProveedor", .IndentFiscalProveedor, ModEnums.FieldType.TEXT))
                        listFieldValuesTmp.Add(New CLS_FieldValues("ProveedorMercancia", .ProveedorMercancia, ModEnums.FieldType.TEXT))
                        listFieldValuesTmp.Add(New CLS_FieldValues("CalleProveedor", .CalleProveedor, ModEnums.FieldType.TEXT))
                        listFieldValuesTmp.Add(New CLS_FieldValues("NumInteriorProveedor", .NumInteriorProveedor, ModEnums.FieldType.TEXT))
                        listFieldValuesTmp.Add(New CLS_FieldValues("NumExteriorProveedor", .NumExteriorProveedor, ModEnums.FieldType.TEXT))
                        listFieldValuesTmp.Add(New CLS_FieldValues("CpProveedor", .CpProveedor, ModEnums.FieldType.TEXT))
                        listFieldValuesTmp.Add(New CLS_FieldValues("MunicipioProveedor", .MunicipioProveedor, ModEnums.FieldType.TEXT))
                        listFieldValuesTmp.Add(New CLS_FieldValues("FechaPagoReal", .FechaPagoReal, ModEnums.FieldType.DATE_TYPE))
                    End With
                    ' The write targets BookName, not HeaderTableName. If a caller changes the
                    ' public HeaderTableName field, inserts and reads can end up on different
                    ' tables.
                    Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(Me.BookName, listFieldValuesTmp, Nothing, Me.ConnectionString)
                End With
            Else
                Throw New Exception("No recibí el parámetro correcto.")
            End If
        Catch err As Exception
            Dim strMessage As String
            strMessage = String.Format("CLS_Facturas_DAL.Insert: {0}", err.Message)
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try
    End Function

    ''' <summary>
    ''' Sends the same column list as Insert to UpdateinBook and picks the row with FacturasInfo.Id.
    ''' The integer result is passed straight through from UpdateinBook.
    ''' </summary>
    Public Function Update(ByVal FacturasInfo As CLS_Facturas_Info) As Integer
        Try
            If Not FacturasInfo Is Nothing Then
                With FacturasInfo
                    Dim listFieldValuesTmp As New List(Of CLS_FieldValues)
                    With FacturasInfo
                        listFieldValuesTmp.Add(New CLS_FieldValues("Clave", .Clave, ModEnums.FieldType.STRING))
                        listFieldValuesTmp.Add(New CLS_FieldValues("Patente", .Patente, ModEnums.FieldType.STRING))
                        listFieldValuesTmp.Add(New CLS_FieldValues("Pedimento", .Pedimento, ModEnums.FieldType.STRING))
                        listFieldValuesTmp.Add(New CLS_FieldValues("SeccionAduanera", .SeccionAduanera, ModEnums.FieldType.STRING))
                        ' Unlike Insert, FechaFacturacion is sent here without a DateTime.MinValue
                        ' check, so an unset date reaches UpdateinBook as the MinValue itself.
                        listFieldValuesTmp.Add(New CLS_FieldValues("FechaFacturacion", .FechaFacturacion, ModEnums.FieldType.DATE_TYPE))
                        listFieldValuesTmp.Add(New CLS_FieldValues("NumeroFactura", .NumeroFactura, ModEnums.FieldType.TEXT))
                        listFieldValuesTmp.Add(New CLS_FieldValues("TerminoFacturacion", .TerminoFacturacion, ModEnums.FieldType.TEXT))
                        listFieldValuesTmp.Add(New CLS_FieldValues("MonedaFacturacion", .MonedaFacturacion, ModEnums.FieldType.TEXT))
                        listFieldValuesTmp.Add(New CLS_FieldValues("ValorDolares", .ValorDolares, ModEnums.FieldType.DOUBLE_NUMBER))
                        listFieldValuesTmp.Add(New CLS_FieldValues("ValorMonedaExtranjera", .ValorMonedaExtranjera, ModEnums.FieldType.DOUBLE_NUMBER))
                        listFieldValuesTmp.Add(New CLS_FieldValues("PaisFacturacion", .PaisFacturacion, ModEnums.FieldType.TEXT))
                        listFieldValuesTmp.Add(New CLS_FieldValues("EntidadFedFacturacion", .EntidadFedFacturacion, ModEnums.FieldType.TEXT))
                        listFieldValuesTmp.Add(New CLS_FieldValues("IndentFiscalProveedor", .IndentFiscalProveedor, ModEnums.FieldType.TEXT))
                        listFieldValuesTmp.Add(New CLS_FieldValues("ProveedorMercancia", .ProveedorMercancia, ModEnums.FieldType.TEXT))
                        listFieldValuesTmp.Add(New CLS_FieldValues("CalleProveedor", .CalleProveedor, ModEnums.FieldType.TEXT))
                        listFieldValuesTmp.Add(New CLS_FieldValues("NumInteriorProveedor", .NumInteriorProveedor, ModEnums.FieldType.TEXT))
                        listFieldValuesTmp.Add(New CLS_FieldValues("NumExteriorProveedor", .NumExteriorProveedor, ModEnums.FieldType.TEXT))
                        listFieldValuesTmp.Add(New CLS_FieldValues("CpProveedor", .CpProveedor, ModEnums.FieldType.TEXT))
                        listFieldValuesTmp.Add(New CLS_FieldValues("MunicipioProveedor", .MunicipioProveedor, ModEnums.FieldType.TEXT))
                        listFieldValuesTmp.Add(New CLS_FieldValues("FechaPagoReal", .FechaPagoReal, ModEnums.FieldType.DATE_TYPE))
                    End With
                    Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(Me.BookName, listFieldValuesTmp, Nothing, FacturasInfo.Id, Me.ConnectionString)
                End With
            Else
                Throw New Exception("No recibí el parámetro correcto.")
            End If
        Catch err As Exception
            Dim strMessage As String
            strMessage = String.Format("CLS_Facturas_DAL.Update: {0}", err.Message)
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try
    End Function

    ''' <summary>
    ''' Soft delete that flips the sign of NUM_DOC and returns the number of rows changed. This
    ''' method has no Try block, so SQL errors reach the caller unwrapped.
    ''' </summary>
    Public Function Delete(ByVal Id As Integer) As Integer
        Dim strSQL As String

        ' Example: Id 15 turns NUM_DOC 15 into -15 and returns 1. Calling it again with 15 matches
        ' nothing and returns 0. Passing -15 turns the row back to 15, so it shows up in reads
        ' again. Id 0 matches rows with NUM_DOC = 0 and leaves them at 0, still hidden by the
        ' NUM_DOC > 0 filters.
        strSQL = String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount ", Me.HeaderTableName, Id)

        ' @@RowCount is selected in the same batch right after the UPDATE, so ExecuteScalar
        ' returns that statement's count of affected rows.
        Return CType(SqlHelper.ExecuteScalar(strSQL, Me.ConnectionString), Integer)
    End Function
#End Region
End Class
End Namespace
