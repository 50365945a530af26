' Looks up operation header rows by UUID, by folio or by control number, and maps the first
' matching row to a CLS_OperacionInfo or to a single column value. Each lookup gets the header
' table name for a book from CLS_MAESTRA, using the inherited ConnectionString. It then runs a
' NOLOCK SELECT through SqlHelper.ExecuteDatatable and reads only row 0. The folio lookup retries
' in the book of series "otro" when the first book has no match. Exceptions are caught and thrown
' again to the caller.
Option Explicit On

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Returns Nothing when no row has the given UUID. When several rows match, only the first one
    ''' the query returns is used. An empty table name raises an exception before any query runs.
    ''' </summary>
    Public Function GetOperacionPolizaCXCByUUID(SerieInfo As CLS_SerieInfo, UUID As String) As CLS_OperacionInfo
        Try
            Dim Operacion As CLS_OperacionInfo = Nothing
            Dim TableName As String = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(SerieInfo.BookId)
            If String.IsNullOrEmpty(TableName) Then Throw New Exception(String.Format("No es posible determinar la tabla para el libro {0}", SerieInfo.BookId))

            ' Each single quote in the UUID is doubled before it goes into the literal, so ab'c is
            ' sent as 'ab''c'. The table name is inserted unquoted, exactly as GetHeaderTableName
            ' returns it.
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} (NOLOCK) WHERE UUID='{1}'", TableName, Replace(UUID, "'", "''")), ConnectionString)
            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    Dim dr As DataRow = dt.Rows(0)
                    Operacion = New CLS_OperacionInfo
                    ' CType throws if IdOperacion or BookId is DBNull, and that exception reaches
                    ' the caller through the Catch.
                    Operacion.Id = CType(dr("IdOperacion"), Integer)
                    Operacion.BookId = CType(dr("BookId"), Integer)
                    ' A DBNull policy folio becomes String.Empty, not Nothing, so callers should
                    ' test for an empty string.
                    Operacion.cxcFolioPoliza = IIf(IsDBNull(dr("cxcFolioPoliza")), String.Empty, dr("cxcFolioPoliza").ToString)
                    Operacion.cxcFolioPolizaCanc = IIf(IsDBNull(dr("cxcFolioPolizaCanc")), String.Empty, dr("cxcFolioPolizaCanc").ToString)
                    Operacion.FormaPago = IIf(Not IsDBNull(dr("fOperaFormaPago").ToString), dr("fOperaFormaPago").ToString, String.Empty)
                    Operacion.MetodoPago = IIf(Not IsDBNull(dr("fOperaMetodoPago").ToString), dr("fOperaMetodoPago").ToString, String.Empty)
                End If
            End If
            Return Operacion
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Unlike the UUID lookup, this method does not fill FormaPago or MetodoPago. When the series'
    ''' own book has no matching row, it retries once in the book of series "otro", and returns
    ''' Nothing if that also finds nothing.
    ''' </summary>
    Public Function GetOperacionPolizaCXCByFolioNumber(SerieInfo As CLS_SerieInfo, FolioNumber As String) As CLS_OperacionInfo
        Dim Operacion As CLS_OperacionInfo = Nothing
        Try
            Dim MaestraDAO As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim TableName As String = MaestraDAO.GetHeaderTableName(SerieInfo.BookId)
            If String.IsNullOrEmpty(TableName) Then Throw New Exception(String.Format("No es posible determinar la tabla para el libro {0}", SerieInfo.BookId))

            Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} (NOLOCK) WHERE cxcFolio='{1}' ", TableName, Replace(FolioNumber, "'", "''")), ConnectionString)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Dim dr As DataRow = dt.Rows(0)
                Operacion = New CLS_OperacionInfo
                Operacion.Id = CType(dr("IdOperacion"), Integer)
                Operacion.BookId = CType(dr("BookId"), Integer)
                Operacion.cxcFolioPoliza = IIf(IsDBNull(dr("cxcFolioPoliza")), String.Empty, dr("cxcFolioPoliza").ToString)
                Operacion.cxcFolioPolizaCanc = IIf(IsDBNull(dr("cxcFolioPolizaCanc")), String.Empty, dr("cxcFolioPolizaCanc").ToString)
            Else 'si no lo encuentro, suponer que es un documento especial
                Dim nBAL As New CLS_SerieBAL
                ' SerieInfo is passed ByVal, so reassigning it changes only the local reference,
                ' and the caller's object is left as it was. The fallback table name is not
                ' checked for empty before the query runs.
                SerieInfo = nBAL.GetSeriesBySerie("otro")
                TableName = MaestraDAO.GetHeaderTableName(SerieInfo.BookId)
                dt = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} (NOLOCK) WHERE cxcFolio='{1}' ", TableName, Replace(FolioNumber, "'", "''")), ConnectionString)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim dr As DataRow = dt.Rows(0)
                    Operacion = New CLS_OperacionInfo
                    Operacion.Id = CType(dr("IdOperacion"), Integer)
                    Operacion.BookId = CType(dr("BookId"), Integer)
                    Operacion.cxcFolioPoliza = IIf(IsDBNull(dr("cxcFolioPoliza")), String.Empty, dr("cxcFolioPoliza").ToString)
                    Operacion.cxcFolioPolizaCanc = IIf(IsDBNull(dr("cxcFolioPolizaCanc")), String.Empty, dr("cxcFolioPolizaCanc").ToString)
                End If
            End If
            Return Operacion
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns only cxcFolioPoliza from the first row matching the folio. It returns Nothing both
    ''' when no row matches and when the column is DBNull, so callers cannot tell those cases apart.
    ''' There is no "otro" fallback here.
    ''' </summary>
    Public Function getOperacionByFolioNumber(SerieInfo As CLS_SerieInfo, FolioNumber As String) As String
        Dim cxcFolioPoliza As String = Nothing
        Try
            Dim TableName As String = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(SerieInfo.BookId)
            If String.IsNullOrEmpty(TableName) Then Throw New Exception(String.Format("No es posible determinar la tabla para el libro {0}", SerieInfo.BookId))
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} (NOLOCK) WHERE cxcFolio='{1}' ", TableName, Replace(FolioNumber, "'", "''")), ConnectionString)
            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    Dim dr As DataRow = dt.Rows(0)
                    If Not IsDBNull(dr("cxcFolioPoliza")) Then cxcFolioPoliza = dr("cxcFolioPoliza").ToString
                End If
            End If
            Return cxcFolioPoliza
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    'Se agrega para la relación de operaciones con una nota de crédito
    Public Function GetUUIDByNoControl(NoControl As String, BookSeries As List(Of Integer)) As Object
        ' Books are searched in list order, and the first one with a matching cxcNoControl wins.
        ' Books with an empty table name are skipped instead of raising an error as the other
        ' lookups do. A Nothing list or no match returns Nothing, while a match whose UUID is
        ' DBNull returns String.Empty.
        Try
            Dim MaestraDAO As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            If BookSeries IsNot Nothing Then
                For Each Serie As Integer In BookSeries
                    Dim TableName As String = MaestraDAO.GetHeaderTableName(Serie)
                    If String.IsNullOrEmpty(TableName) Then
                        Continue For
                    End If
                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} (NOLOCK) WHERE cxcNoControl='{1}' ", TableName, Replace(NoControl, "'", "''")), ConnectionString)
                    If dt IsNot Nothing Then
                        If dt.Rows.Count > 0 Then
                            Return IIf(IsDBNull(dt.Rows(0)("UUID")), String.Empty, dt.Rows(0)("UUID").ToString)
                        End If
                    End If
                Next
            End If
            Return Nothing
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
