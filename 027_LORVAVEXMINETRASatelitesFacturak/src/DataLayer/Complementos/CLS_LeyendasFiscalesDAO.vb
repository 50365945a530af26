' Loads the fiscal legends tied to one operation from the "LeyendasFiscales" book, using the
' ConnectionString and ExecuteDatatable it inherits from CLS_BaseDataObject.
' GetComplementsByOperacionId resolves the book's header table through CLS_MAESTRA, selects rows
' by operation and book ids, and maps each row with FillObject into a CLS_LeyendaInfo list. That
' list sits in a CLS_LeyendasFiscalesInfo stamped with version "1.1".
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Imports LORVAVEX.EVRERA.DataAccess

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Namespace DataLayer.Complementos
Public Class CLS_LeyendasFiscalesDAO
    Inherits CLS_BaseDataObject
    ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
    Private Const DISPOSICION_FISCAL_Field As String = "DISPOSICION_FISCAL_Field"
    Private Const LEYENDAField As String = "LEYENDAField"
    Private Const NORMARFCField As String = "NORMARFCField"

    Public Shared ReadOnly Property BookName As String
        Get
            Return "LeyendasFiscales"
        End Get
    End Property

    Private ReadOnly Property LeyendasFiscalesBookName As String
        Get
            Return GetHeaderTableName()
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty string unless both the global config and this object's ConnectionString are
    ''' present; this CLS_MAESTRA instance is created without a ConnectionString assigned.
    ''' </summary>
    Private Function GetHeaderTableName() As String
        Dim strResult As String = String.Empty

        If Not EVRERA.GLOBAL.CONFIG Is Nothing Then
            If Not String.IsNullOrEmpty(Me.ConnectionString) Then
                strResult = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(BookName)
            End If
        End If

        Return strResult
    End Function

    ''' <summary>
    ''' Returns Nothing when the table cannot be resolved, the query returns Nothing, or no rows
    ''' match, so a non-Nothing result always has at least one legend. For example, operation 12 in
    ''' book 3 produces WHERE IdOperacion = 12 AND IdLibro = 3; both ids are integers, so they are
    ''' not quoted.
    ''' </summary>
    Public Function GetComplementsByOperacionId(OperacionBookId As Integer, OperacionId As Integer) As CLS_LeyendasFiscalesInfo
        Dim StrLeyendasFiscalesBookName As String
        Dim DtLeyendas As New DataTable

        Try
            Dim lkDal As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim InfoResult As New CLS_LeyendasFiscalesInfo

            StrLeyendasFiscalesBookName = lkDal.GetHeaderTableName(BookName)

            If Not String.IsNullOrEmpty(StrLeyendasFiscalesBookName) Then
                Dim strSQL As String = String.Format("SELECT * FROM {0} WHERE IdOperacion = {1} AND IdLibro = {2}", StrLeyendasFiscalesBookName, OperacionId, OperacionBookId)
                DtLeyendas = ExecuteDatatable(strSQL, Nothing, Nothing)
                ' Version is set before the rows are checked, but the object is discarded whenever
                ' the method returns Nothing.
                InfoResult.Version = "1.1"

                If Not DtLeyendas Is Nothing Then
                    If DtLeyendas.Rows.Count > 0 Then
                        InfoResult.Leyendas = New List(Of CLS_LeyendaInfo)
                        For Each Row As DataRow In DtLeyendas.Rows
                            Dim objResult As CLS_LeyendaInfo = FillObject(Row)
                            ' FillObject returns Nothing only for a Nothing row, so every row read
                            ' from the table is added.
                            If Not objResult Is Nothing Then
                                InfoResult.Leyendas.Add(objResult)
                            End If
                        Next
                    Else
                        Return Nothing
                    End If
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If

            Return InfoResult
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Each DBNull column leaves its property unset; any error is rethrown as a new Exception that
    ''' carries only the original message.
    ''' </summary>
    Private Function FillObject(dRow As DataRow) As CLS_LeyendaInfo
        Dim objResult As CLS_LeyendaInfo = Nothing

        Try
            If Not dRow Is Nothing Then
                objResult = New CLS_LeyendaInfo
                If Not IsDBNull(dRow(DISPOSICION_FISCAL_Field)) Then objResult.DisposicionFiscal = dRow(DISPOSICION_FISCAL_Field).ToString()
                If Not IsDBNull(dRow(NORMARFCField)) Then objResult.Norma = dRow(NORMARFCField).ToString()
                If Not IsDBNull(dRow(LEYENDAField)) Then objResult.TextoLeyenda = dRow(LEYENDAField).ToString()
            End If

            Return objResult
        Catch ex As Exception
            Throw New Exception(String.Format("Error al obtener complemento: {0}", ex.Message))
        End Try
    End Function
End Class
End Namespace
