' Part of a data object on CLS_BaseDataObject that holds a book dataset and exposes its book name
' as a shared property.
Imports LORVAVEX.MINETRA.CoreFoundation.Metadata.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Core
Imports LORVAVEX.MINETRA.Core.Common

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    Private gb As CLS_BookDataset

#Region "Constantes"

    ''' <summary>
    ''' Shared, so callers can read the book name without creating an instance.
    ''' </summary>
    Public Shared ReadOnly Property BookName As String
        Get
            Return Constants.BITACORAS.BK_OPERACIONES_FACTURAK
        End Get
    End Property

#End Region

End Class
