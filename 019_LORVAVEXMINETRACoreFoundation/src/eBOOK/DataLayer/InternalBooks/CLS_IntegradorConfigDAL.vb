Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>The integrator configurations (book iIntegradorConfig).</summary>
    Public Class CLS_IntegradorConfigDAL
        Inherits CLS_BookDAL(Of CLS_IntegradorConfigInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return eBook.BusinessLayer.InternalBooks.CLS_IntegradorConfigBAL.m_BookName
            End Get
        End Property

        ''' <summary>The configuration with this key, or Nothing.</summary>
        Public Function GetEntityObject(ByVal Clave As String) As CLS_IntegradorConfigInfo
            Return Record(String.Format("{0} = @p0", Column("Clave")), Clave)
        End Function
    End Class
End Namespace
