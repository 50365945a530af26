Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace Business

    ''' <summary>
    ''' Reads and writes of the settings books of the Guardata program (web service, multi-company, import
    ''' procedures), which the first commit's windows call and for which it holds no data class: each record
    ''' is a row of the book's table, its fields named by the entity's column names.
    ''' </summary>
    Friend Module MOD_GuardataSettingsBooks

        Friend Function ConnectionString() As String
            Return If([GLOBAL].CONFIG Is Nothing, Nothing, [GLOBAL].CONFIG.SystemConnectionString)
        End Function

        ''' <summary>The live rows of the book (those not deleted, whose NUM_DOC is positive); an empty table when the book does not exist.</summary>
        Friend Function ReadBook(ByVal BookName As String, Optional ByVal Condition As String = "", Optional ByVal Parameters As Hashtable = Nothing) As DataTable
            Dim TableName As String = Functions.GetHeaderTableName(BookName, ConnectionString())
            If String.IsNullOrEmpty(TableName) Then Return New DataTable(BookName)
            Return SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0{1}", TableName, Condition), Parameters, ConnectionString(), 0)
        End Function

        ''' <summary>Inserts the record when Id is 0, else updates it; returns its Id.</summary>
        Friend Function SaveRecord(ByVal BookName As String, ByVal Id As Integer, ByVal Values As List(Of CLS_FieldValues)) As Integer
            If Id > 0 Then
                Functions.UpdateinBook(BookName, Values, Nothing, Id, ConnectionString())
                Return Id
            End If
            Return Functions.InsertinBook(BookName, Values, Nothing, ConnectionString())
        End Function

        ''' <summary>Marks the record deleted, as the books' data classes do (its number turned negative).</summary>
        Friend Function DeleteRecord(ByVal BookName As String, ByVal Id As Integer) As Integer
            If Id <= 0 Then Return 0
            Return Functions.UpdateinBook(BookName, New List(Of CLS_FieldValues) From {New CLS_FieldValues("NUM_DOC", CStr(-Id), ModEnums.FieldType.NumeroSinComillas)}, Nothing, Id, ConnectionString())
        End Function

        Friend Function Text(ByVal Row As DataRow, ByVal Column As String) As String
            If Not Row.Table.Columns.Contains(Column) OrElse IsDBNull(Row(Column)) Then Return Nothing
            Return CStr(Row(Column))
        End Function

        Friend Function Number(ByVal Row As DataRow, ByVal Column As String) As Integer
            Dim Value As Integer
            Integer.TryParse(Text(Row, Column), Value)
            Return Value
        End Function

    End Module

    Partial Public Class CLS_gConfiguracionWS_BAL

        ''' <summary>The web service's settings: the book's first record, Nothing when it holds none.</summary>
        Public Function GetEntityObject() As Entities.Guardata.CLS_gConfiguracionWS_Info
            Dim Table As DataTable = ReadBook(BookName)
            If Table.Rows.Count = 0 Then Return Nothing
            Dim Row As DataRow = Table.Rows(0)
            Return New Entities.Guardata.CLS_gConfiguracionWS_Info With {
                .Id = Number(Row, "NUM_DOC"), .UserName = Text(Row, "UserName"), .Password = Text(Row, "Password"),
                .URL = Text(Row, "URL"), .wsSing = Text(Row, "wsSing"), .wsOption = Text(Row, "wsOption")}
        End Function

        Public Function Save(ByVal Info As Entities.Guardata.CLS_gConfiguracionWS_Info) As Integer
            Return SaveRecord(BookName, Info.Id, New List(Of CLS_FieldValues) From {
                New CLS_FieldValues("UserName", Info.UserName), New CLS_FieldValues("Password", Info.Password),
                New CLS_FieldValues("URL", Info.URL), New CLS_FieldValues("wsSing", Info.wsSing), New CLS_FieldValues("wsOption", Info.wsOption)})
        End Function

    End Class

    Partial Public Class CLS_gConfigMultiempresa_BAL

        ''' <summary>Every project linked to a company's folder.</summary>
        Public Function GetAllEntityObject() As List(Of Entities.Guardata.CLS_gConfigMultiempresa_Info)
            Return ReadBook(BookName).Rows.Cast(Of DataRow).Select(Function(Row) New Entities.Guardata.CLS_gConfigMultiempresa_Info With {
                .Id = Number(Row, "NUM_DOC"), .IdProject = Number(Row, "IdProject"), .RFC = Text(Row, "RFC"),
                .RazonSocial = Text(Row, "RazonSocial"), .Directory = Text(Row, Entities.Guardata.CLS_gConfigMultiempresa_Info.FieldName.Directory)}).ToList()
        End Function

        ''' <summary>Deletes every link; the window writes the whole list again after it.</summary>
        Public Sub Delete()
            For Each Info In GetAllEntityObject()
                DeleteRecord(BookName, Info.Id)
            Next
        End Sub

        Public Function Save(ByVal Info As Entities.Guardata.CLS_gConfigMultiempresa_Info) As Integer
            Return SaveRecord(BookName, Info.Id, New List(Of CLS_FieldValues) From {
                New CLS_FieldValues("IdProject", CStr(Info.IdProject), ModEnums.FieldType.NumeroSinComillas), New CLS_FieldValues("RFC", Info.RFC),
                New CLS_FieldValues("RazonSocial", Info.RazonSocial), New CLS_FieldValues(Entities.Guardata.CLS_gConfigMultiempresa_Info.FieldName.Directory, Info.Directory)})
        End Function

    End Class

    Partial Public Class CLS_Conf_Import_SPBAL

        ''' <summary>The fields of the book, as the FenreVik connections window reads them.</summary>
        Friend Shared ReadOnly FieldNames As String() = {"SERVIDOR", "USR", "PASSWORD", "DATABASE", "SERVICE_NAME", "PUERTO", "PROTOCOLO",
            "ORIGEN", "PAQUETE", "FUNCION", "PROCEDIMIENTO", "MultiEmpresa", "Id_Proyecto", "LicenciaM", "TipoAcccion", "TablaCancelaciones"}

        ''' <summary>The saved connections of one kind (multi-company or not), with their NUM_DOC.</summary>
        Public Function GetEntityObjectList(ByVal MultiEmpresa As Boolean) As DataTable
            Return ReadBook(BookName, " AND MultiEmpresa = @MultiEmpresa", New Hashtable From {{"@MultiEmpresa", MultiEmpresa.ToString()}})
        End Function

        Public Function Save(ByVal Info As Entity.CLS_Conf_Import_SPInfo) As Integer
            Dim Values As Object() = {Info.Servidor, Info.USR, Info.Password, Info.DataBase, Info.Service_Name, Info.Puerto, Info.Protocolo,
                Info.Origen, Info.Paquete, Info.Funcion, Info.Procedimiento, Info.MultiEmpresa.ToString(), CStr(Info.Id_Proyecto), Info.LicenciaM,
                CStr(Info.TipoAcccion), Info.TablaCancelaciones}
            Return SaveRecord(BookName, Info.Id, FieldNames.Select(Function(Name, i) New CLS_FieldValues(Name, Values(i))).ToList())
        End Function

        Public Function Delete(ByVal Id As Integer) As Integer
            Return DeleteRecord(BookName, Id)
        End Function

    End Class

End Namespace
