Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>The workers' book (eTrabajador): its records carry the clients' fields (CLS_ClientInfo).</summary>
    Public Class Trabajador
        Public Const BookName As String = "eTrabajador"

        Private ReadOnly m_DataLayer As New TrabajadorDAL

        Public Property ConnectionString As String
            Get
                Return m_DataLayer.ConnectionString
            End Get
            Set(value As String)
                m_DataLayer.ConnectionString = value
            End Set
        End Property

        ''' <summary>The workers matching every property the filter sets.</summary>
        Public Function FindBy(ByVal Filter As CLS_ClientInfo) As List(Of CLS_ClientInfo)
            Return m_DataLayer.Search(Filter)
        End Function

        Private Class TrabajadorDAL
            Inherits CLS_BookDAL(Of CLS_ClientInfo)

            Protected Overrides ReadOnly Property BookName As String
                Get
                    Return Trabajador.BookName
                End Get
            End Property
        End Class
    End Class
End Namespace
