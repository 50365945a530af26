' Reads and writes the collection-status catalog kept in the eBook book "Estatus Cobranza",
' converting between its rows and CLS_EstatusCobranzaInfo objects. Insert and Update pass the
' info's Name and Description through an eBook field list. The two GetentityObject overloads read
' the book's header table back, swapping the columns in reverse. InstallDefaultValues uses the
' list overload to decide whether to seed three default statuses, and VerifyEstatusCobranzaHelp
' finds or registers a TAB_EST entry for the book. Direct SQL uses ConnectionString, which the
' constructor fills from global configuration when one is available.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Public Class CLS_EstatusCobranzaDAL

    Public Const m_BookNamePrefix As String = "Estatus Cobranza"

#Region "Variables Globales"

    Private m_ConnectionString As String

#End Region

#Region "Propiedades"

    Public Property ConnectionString() As String
        Get
            Return Me.m_ConnectionString
        End Get
        Set(ByVal value As String)
            Me.m_ConnectionString = value
        End Set
    End Property

#End Region

#Region "Constructores"

    ''' <summary>
    '''  Inicializa una nueva instancia de la clase <see cref="CLS_EstatusCobranzaDAL"/> class.
    ''' </summary>
    Public Sub New()
        ' Both checks run before the value is read; when configuration is absent or its connection
        ' string is empty, ConnectionString stays Nothing until a caller sets it.
        If (Not LORVAVEX.EVRERA.GLOBAL.CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)) Then
            Me.m_ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub

#End Region

#Region "Métodos"

    Public Function Insert(ByVal EstatusCobranzaInfo As CLS_EstatusCobranzaInfo) As Integer
        Try
            ' Columns are swapped relative to property names: Name is written to Num_Doc and
            ' Description to Name, which matches how GetentityObject(Row) reads them back.
            Dim FieldValues As New List(Of CLS_FieldValues) From
            {
                New CLS_FieldValues("Num_Doc", EstatusCobranzaInfo.Name, ModEnums.FieldType.SimpleField),
                New CLS_FieldValues("Name", EstatusCobranzaInfo.Description, ModEnums.FieldType.SimpleField)
            }
            ' The eBook routine's integer result goes straight to the caller; any exception is
            ' rethrown as a new Exception that carries only the message.
            Return eBOOK.DataLayer.Functions.InsertinBook("Estatus Cobranza", FieldValues, Nothing)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public Function Update(ByVal EstatusCobranzaInfo As CLS_EstatusCobranzaInfo) As Integer
        Try
            Dim FieldValues As New List(Of CLS_FieldValues) From
            {
                New CLS_FieldValues("Num_Doc", EstatusCobranzaInfo.Name, ModEnums.FieldType.SimpleField),
                New CLS_FieldValues("Name", EstatusCobranzaInfo.Description, ModEnums.FieldType.SimpleField)
            }
            ' The row is identified by Id, which GetentityObject fills from the clave column, so
            ' an info whose Id was never loaded targets Id 0.
            Return eBOOK.DataLayer.Functions.UpdateinBook("Estatus Cobranza", FieldValues, Nothing, EstatusCobranzaInfo.Id)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public Function GetentityObject(Row As DataRow) As Facturak.CLS_EstatusCobranzaInfo
        Dim CobranzaInfo As CLS_EstatusCobranzaInfo = Nothing
        ' Any failure, such as a row lacking one of the three columns, is swallowed and yields
        ' Nothing, because the object is assigned to the result only after every field is read; a
        ' DBNull column just leaves that property at its default.
        Try
            If (Row IsNot Nothing) Then
                Dim EstatusCobranza As New CLS_EstatusCobranzaInfo()
                With EstatusCobranza
                    If (Not IsDBNull(Row.Item("Name"))) Then
                        .Description = CType(Row.Item("Name"), String)
                    End If

                    If (Not IsDBNull(Row.Item("Num_Doc"))) Then
                        .Name = CType(Row.Item("Num_Doc"), String)
                    End If

                    If (Not IsDBNull(Row.Item("clave"))) Then
                        .Id = CType(Row.Item("clave"), Integer)
                    End If
                End With
                CobranzaInfo = EstatusCobranza
            End If
        Catch
        End Try
        Return CobranzaInfo
    End Function

    Public Function GetentityObject() As List(Of Facturak.CLS_EstatusCobranzaInfo)
        Dim CobranzaInfoArray As List(Of CLS_EstatusCobranzaInfo) = Nothing
        Try
            Dim m_tableHeader As String = New CLS_MAESTRA().GetHeaderTableName("Estatus Cobranza")
            Dim CobranzaInfoList As New List(Of CLS_EstatusCobranzaInfo)

            ' Rows whose Num_Doc is 0 are excluded and the rest are ordered by the Name column,
            ' which holds the Description; an empty table gives an empty list, and rows the
            ' single-row overload fails on add Nothing entries.
            For Each Row As DataRow In (SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} A WHERE A.Num_Doc <> 0 ORDER BY A.Name", m_tableHeader), ConnectionString).Rows())
                CobranzaInfoList.Add(GetentityObject(Row))
            Next
            CobranzaInfoArray = CobranzaInfoList
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return CobranzaInfoArray
    End Function

    Public Function VerifyEstatusCobranzaHelp() As Integer
        Try
            Dim ConfBloq As CLS_Conf_Bloq = New CLS_Conf_Bloq() With {.ConnectionString = Me.ConnectionString}
            ' A BookID of 0 or less skips all work, and the function returns the Integer default
            ' 0.
            Dim BookID As Integer = ConfBloq.GetBookId("Estatus Cobranza")
            If BookID > 0 Then
                Dim TAB_EST As New eBook.DataLayer.CLS_TAB_EST()
                Dim FindField As New eBook.EntityObjects.CLS_TabEstInfo()

                FindField.Description = "Estatus de Cobranza Satelitales"
                ' An existing entry with this description is reused, so repeated calls return the
                ' first match's Id instead of inserting another.
                Dim Ncol As List(Of eBook.EntityObjects.CLS_TabEstInfo) = TAB_EST.FindBy(FindField)
                If Ncol IsNot Nothing Then
                    If (Ncol.Count > 0) Then Return Ncol(0).Id
                End If
                Dim _Entidad As New eBOOK.DataLayer.CLS_MAESTRA()
                FindField.Field1 = "Num_Doc"
                FindField.Field2 = "Name"
                ' The code joins the prefix and the book id; for example, BookID 12 gives
                ' "Facturak12".
                FindField.Code = "Facturak" + CType(BookID, String)
                FindField.Header1 = "Num_Doc"
                FindField.Header2 = "Name"
                FindField.TableName = _Entidad.GetHeaderTableName("Estatus Cobranza")
                Return TAB_EST.Insert(FindField)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function InstallDefaultValues() As Boolean
        Try
            Dim EstatusCobranzaList As List(Of CLS_EstatusCobranzaInfo) = GetentityObject()
            ' Seeding happens only when the catalog query returns no rows; otherwise existing data
            ' is left alone and True is still returned.
            If (EstatusCobranzaList Is Nothing Or EstatusCobranzaList.Count <= 0) Then
                EstatusCobranzaList = New List(Of CLS_EstatusCobranzaInfo)
                Dim EstatusCobranza As New CLS_EstatusCobranzaInfo()

                EstatusCobranza.Name = "Clientes mínimo 30 días de crédito"
                EstatusCobranza.Description = "Clientes que no puede ir a cobrar hasta que pase los 30 días de crédito"
                EstatusCobranzaList.Add(EstatusCobranza)

                EstatusCobranza = New CLS_EstatusCobranzaInfo()
                EstatusCobranza.Name = "Ir a cobrar"
                EstatusCobranza.Description = "Pueden ser visitados para cobranzas especiales"
                EstatusCobranzaList.Add(EstatusCobranza)

                EstatusCobranza = New CLS_EstatusCobranzaInfo()
                EstatusCobranza.Name = "Cliente Premium"
                EstatusCobranza.Description = "Clientes estrella, se les debe mandar su estado de cuenta cada 10 días"
                EstatusCobranzaList.Add(EstatusCobranza)

                ' Each default goes through Insert, so Name lands in Num_Doc and Description in
                ' Name; a failing insert stops the loop and surfaces as an exception.
                For Each [item] As CLS_EstatusCobranzaInfo In EstatusCobranzaList
                    Insert([item])
                Next
            End If
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

End Class
