Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks

Namespace eBOOK.DataLayer.InternalBooks
    ''' <summary>The categories risks belong to (book RisksCategory).</summary>
    Public Class CLS_RisksCategory_DAL
        Inherits CLS_BookDAL(Of CLS_RisksCategory_Info)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return "RisksCategory"
            End Get
        End Property
    End Class
End Namespace
