' Names the "PagosExtranjeros" book and resolves its physical header table through CLS_MAESTRA,
' relying on the ConnectionString inherited from CLS_BaseDataObject.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Imports LORVAVEX.EVRERA.DataAccess

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Namespace DataLayer.Complementos
Public Class CLS_PagosExtranjerosDAO
    Inherits CLS_BaseDataObject

    Public Shared ReadOnly Property BookName() As String
        Get
            Return "PagosExtranjeros"
        End Get
    End Property

    Private ReadOnly Property PagosExtranjerosBookName() As String
        Get
            Return GetHeaderTableName()
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty string unless the global config exists and ConnectionString is non-empty;
    ''' PagosExtranjerosBookName simply forwards to this.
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

End Class
End Namespace
