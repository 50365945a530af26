Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>The books each extension assembly installed (book iAppExtAssemblyBookConfig).</summary>
    Public Class CLS_AppExtAssemblyBookConfigDAL
        Inherits CLS_BookDAL(Of CLS_AppExtAssemblyBookConfigInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return eBook.BusinessLayer.InternalBooks.CLS_AppExtAssemblyBookConfig.m_BookName
            End Get
        End Property

        Public Function GetEntityObject(ByVal AssemblyName As String, ByVal BookName As String) As CLS_AppExtAssemblyBookConfigInfo
            Return Record(String.Format("{0} = @p0 AND {1} = @p1", Column("AssemblyName"), Column("BookName")), AssemblyName, BookName)
        End Function

        ''' <summary>The books that the assembly installed.</summary>
        Public Function GetEntityObjects(ByVal AssemblyName As String) As List(Of CLS_AppExtAssemblyBookConfigInfo)
            Return Records(String.Format("{0} = @p0", Column("AssemblyName")), Nothing, {AssemblyName})
        End Function
    End Class
End Namespace
