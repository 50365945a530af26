' Reads the INE complement of an operation from three books and returns it as a fully built tree
' of headers, entities and accounting rows. The public getters look up each book's table name
' through CLS_MAESTRA, passing this instance's ConnectionString. A header query's rows go to
' FillObject, which calls GetComplementoByOperationId2 with the header's Id. Each entity row goes
' to FillComplementoINEEntidad, which calls GetComplementoByOperationId3 with the entity's
' CONSECUTIVO. One top-level call therefore loads every level at once, and no state is kept
' between calls except the inherited ConnectionString.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Imports LORVAVEX.EVRERA.DataAccess

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Namespace DataLayer.Complementos
''' <summary>
''' Loads the INE complement as a three-level tree from three books. Headers (INEInfo) own entities
''' (INEEntidadInfo) through IdPadre, and entities own accounting rows (INEEntidadContableInfo)
''' through IdPadre.
''' </summary>
Public Class CLS_INEDAO
    Inherits CLS_BaseDataObject
    ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
    Private Const AMBITOField As String = "AMBITOField"
    Private Const CLAVEENTIDADField As String = "CLAVEENTIDADField"
    Private Const CONSECUTIVOField As String = "CONSECUTIVOField"
    Private Const IDCONTABILIDADField As String = "IDCONTABILIDADField"
    Private Const TIPOCOMITEField As String = "TIPOCOMITEField"
    Private Const TIPOPROCESOField As String = "TIPOPROCESOField"
    Private Const VERSIONField As String = "VERSIONField"


    ''' <summary>
    ''' Key passed to CLS_MAESTRA to find the header table; being Shared, it can be read without an
    ''' instance.
    ''' </summary>
    Public Shared ReadOnly Property BookName As String
        Get
            Return ("INEInfo")
        End Get
    End Property

    ''' <summary>
    ''' Each read runs a fresh lookup through GetHeaderTableName; the result is not cached.
    ''' </summary>
    Private ReadOnly Property INEBookName As String
        Get
            Return GetHeaderTableName
        End Get
    End Property


    ''' <summary>
    ''' Yields an empty string when there is no global config or this instance has no connection
    ''' string.
    ''' </summary>
    Private Function GetHeaderTableName() As String
        Dim strResult As String = String.Empty

        ' The lookup runs only when both checks pass; otherwise strResult stays String.Empty.
        If Not EVRERA.GLOBAL.CONFIG Is Nothing Then
            If Not String.IsNullOrEmpty(Me.ConnectionString) Then
                ' This CLS_MAESTRA is built without copying this instance's ConnectionString,
                ' unlike the lookups in the public getters.
                strResult = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(BookName)
            End If
        End If

        Return strResult
    End Function

    ''' <summary>
    ''' Key passed to CLS_MAESTRA to find the entity table.
    ''' </summary>
    Public Shared ReadOnly Property BookName2 As String
        Get
            Return ("INEEntidadInfo")
        End Get
    End Property

    Private ReadOnly Property INEBookName2 As String
        Get
            Return GetHeaderTableName2
        End Get
    End Property


    ''' <summary>
    ''' Same guards and fallback as GetHeaderTableName; only the key, BookName2, differs.
    ''' </summary>
    Private Function GetHeaderTableName2() As String
        Dim strResult As String = String.Empty

        If Not EVRERA.GLOBAL.CONFIG Is Nothing Then
            If Not String.IsNullOrEmpty(Me.ConnectionString) Then
                strResult = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(BookName2)
            End If
        End If

        Return strResult
    End Function

    ''' <summary>
    ''' Key passed to CLS_MAESTRA to find the accounting-row table.
    ''' </summary>
    Public Shared ReadOnly Property BookName3 As String
        Get
            Return ("INEEntidadContableInfo")
        End Get
    End Property

    Private ReadOnly Property INEBookName3 As String
        Get
            Return GetHeaderTableName3
        End Get
    End Property


    ''' <summary>
    ''' Same guards and fallback as GetHeaderTableName; only the key, BookName3, differs.
    ''' </summary>
    Private Function GetHeaderTableName3() As String
        Dim strResult As String = String.Empty

        If Not EVRERA.GLOBAL.CONFIG Is Nothing Then
            If Not String.IsNullOrEmpty(Me.ConnectionString) Then
                strResult = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(BookName3)
            End If
        End If

        Return strResult
    End Function

    ''' <summary>
    ''' Filters on IdOperacion only, without IdLibro. When several headers match, only the first is
    ''' returned; with none it returns Nothing.
    ''' </summary>
    Public Function GetComplementoByGenericId(GenericOperationId As Integer) As CLS_INEInfo
        Dim StrINEBookName As String
        Dim DtComplemento As New DataTable
        Dim ComplementoInfo As CLS_INEInfo = Nothing

        Try
            ' The table name is resolved again on every call, using this instance's
            ' ConnectionString.
            StrINEBookName = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)

            ' With no table name no query runs, so the caller gets Nothing.
            If Not String.IsNullOrEmpty(StrINEBookName) Then
            ' For a table T and id 42 this builds "SELECT * FROM T WHERE IdOperacion = 42"; the id
            ' is written into the SQL text rather than passed as a parameter.
            Dim strSQL As String = String.Format("SELECT * FROM {0} WHERE IdOperacion = {1}", StrINEBookName, GenericOperationId)
            DtComplemento = ExecuteDatatable(strSQL, Nothing, Nothing)

            If Not DtComplemento Is Nothing Then
                If DtComplemento.Rows.Count > 0 Then
                    ' Only row 0 is mapped, but FillObject still loads that header's whole entity
                    ' and accounting subtree.
                    ComplementoInfo = FillObject(DtComplemento.Rows(0))
                End If
            End If

            End If

            Return ComplementoInfo
        Catch ex As Exception
            ' Any exception from the lookup, the query or the nested loads reaches the caller;
            ' none is swallowed here.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns an empty list, never Nothing, when the book is missing or no rows match.
    ''' </summary>
    Public Function GetComplementoByOperationId(OperationBookId As Integer, OperationId As Integer) As List(Of CLS_INEInfo)
        Dim StrINEBookName As String
        Dim DtComplemento As New DataTable
        Dim ListOfComplementos As New List(Of CLS_INEInfo)

        Try
            StrINEBookName = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)

            If Not String.IsNullOrEmpty(StrINEBookName) Then
                ' OperationId fills {1} and OperationBookId fills {2}, so a call with (3, 42)
                ' gives "IdOperacion = 42 AND IdLibro = 3".
                Dim strSQL As String = String.Format("SELECT * FROM {0} WHERE IdOperacion = {1} AND IdLibro = {2}", StrINEBookName, OperationId, OperationBookId)
                DtComplemento = ExecuteDatatable(strSQL, Nothing, Nothing)

                If Not DtComplemento Is Nothing Then
                    If DtComplemento.Rows.Count > 0 Then
                        ' Each FillObject call runs nested queries, so 2 headers with 3 entities
                        ' each cost 1 + 2 + 6 = 9 queries in all.
                        For Each Row As DataRow In DtComplemento.Rows
                            ListOfComplementos.Add(FillObject(Row))
                        Next
                    End If
                End If
            End If

            Return ListOfComplementos
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Private Function FillObject(dRow As DataRow) As CLS_INEInfo
        Dim objResult As CLS_INEInfo = Nothing

        If Not dRow Is Nothing Then
            objResult = New CLS_INEInfo
            ' The header's CONSECUTIVO becomes its Id, which is then matched against IdPadre in
            ' the entity book.
            objResult.Id = dRow(CONSECUTIVOField)
            ' ToString turns a DBNull in this and the next two text columns into an empty string
            ' instead of failing.
            objResult.Version = dRow(VERSIONField).ToString()
            objResult.TipoProceso = dRow(TIPOPROCESOField).ToString()
            objResult.TipoComite = dRow(TIPOCOMITEField).ToString()
            ' A null accounting id becomes 0.
            objResult.IdContabilidad = IIf(Not IsDBNull(dRow(IDCONTABILIDADField)), dRow(IDCONTABILIDADField), 0)
            ' This empty list is replaced on the next assignment by a list that is never Nothing,
            ' so Entidad is at worst empty.
            objResult.Entidad = New List(Of CLS_Entidad)
            ' Entities are always searched with IdLibro = 0, whatever book the header came from.
            ' Every header row runs one more query, and every entity under it runs another.
            objResult.Entidad = GetComplementoByOperationId2(0, objResult.Id)
        End If

        ' Nothing comes back only when dRow itself is Nothing.
        Return objResult
    End Function

    ''' <summary>
    ''' The OperationId here is the parent header's Id, matched against IdPadre.
    ''' </summary>
    Public Function GetComplementoByOperationId2(OperationBookId As Integer, OperationId As Integer) As List(Of CLS_Entidad)
        Dim StrINEBookName2 As String
        Dim DtComplemento As New DataTable
        Dim ListOfComplementos As New List(Of CLS_Entidad)

        Try
            ' The entity table name is looked up once per header, because FillObject calls this
            ' method for every header row.
            StrINEBookName2 = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName2)

            If Not String.IsNullOrEmpty(StrINEBookName2) Then
                ' For header Id 7 and book 0 this gives "WHERE IdPadre = 7 AND IdLibro = 0".
                Dim strSQL As String = String.Format("SELECT * FROM {0} WHERE IdPadre = {1} AND IdLibro = {2}", StrINEBookName2, OperationId, OperationBookId)
                DtComplemento = ExecuteDatatable(strSQL, Nothing, Nothing)

                If Not DtComplemento Is Nothing Then
                    If DtComplemento.Rows.Count > 0 Then
                        For Each Row As DataRow In DtComplemento.Rows
                            ' Each entity row triggers one accounting query inside
                            ' FillComplementoINEEntidad.
                            ListOfComplementos.Add(FillComplementoINEEntidad(Row))
                        Next
                    End If
                End If
            End If

            Return ListOfComplementos
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Private Function FillComplementoINEEntidad(dRow As DataRow) As CLS_Entidad
        Dim objResult As CLS_Entidad = Nothing

        If Not dRow Is Nothing Then
            objResult = New CLS_Entidad
            ' ClaveEntidad and Ambito take the column values as they are, without a ToString or
            ' DBNull check.
            objResult.ClaveEntidad = dRow(CLAVEENTIDADField)
            objResult.Ambito = dRow(AMBITOField)
            objResult.Contabilidad = New List(Of CLS_Contabilidad)
            ' The entity's own CONSECUTIVO is the IdPadre of its accounting rows, again with
            ' IdLibro = 0.
            objResult.Contabilidad = GetComplementoByOperationId3(0, dRow(CONSECUTIVOField))
        End If

        ' Nothing comes back only when dRow itself is Nothing.
        Return objResult
    End Function

    ''' <summary>
    ''' Returns an empty list when the book is missing or the entity has no accounting rows.
    ''' </summary>
    Public Function GetComplementoByOperationId3(OperationBookId As Integer, OperationId As Integer) As List(Of CLS_Contabilidad)
        Dim StrINEBookName3 As String
        Dim DtComplemento As New DataTable
        Dim ListOfComplementos As New List(Of CLS_Contabilidad)

        Try
            ' This table name is looked up once per entity row.
            StrINEBookName3 = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName3)

            If Not String.IsNullOrEmpty(StrINEBookName3) Then
                ' For entity CONSECUTIVO 15 and book 0 this gives "WHERE IdPadre = 15 AND IdLibro
                ' = 0".
                Dim strSQL As String = String.Format("SELECT * FROM {0} WHERE IdPadre = {1} AND IdLibro = {2}", StrINEBookName3, OperationId, OperationBookId)
                DtComplemento = ExecuteDatatable(strSQL, Nothing, Nothing)

                If Not DtComplemento Is Nothing Then
                    If DtComplemento.Rows.Count > 0 Then
                        For Each Row As DataRow In DtComplemento.Rows
                            ' This is the leaf level: FillComplementoINEContabilidad runs no
                            ' further queries.
                            ListOfComplementos.Add(FillComplementoINEContabilidad(Row))
                        Next
                    End If
                End If
            End If

            Return ListOfComplementos
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Private Function FillComplementoINEContabilidad(dRow As DataRow) As CLS_Contabilidad
        Dim objResult As CLS_Contabilidad = Nothing

        If Not dRow Is Nothing Then
            ' IdContabilidad is the only value this method takes from the accounting row.
            objResult = New CLS_Contabilidad
            ' A null accounting id becomes 0.
            objResult.IdContabilidad = IIf(Not IsDBNull(dRow(IDCONTABILIDADField)), dRow(IDCONTABILIDADField), 0)
        End If

        ' Nothing comes back only when dRow itself is Nothing.
        Return objResult
    End Function

End Class
End Namespace
