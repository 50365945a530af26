Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>Catalogue configurations (book iCatalogoConfig), each known by its code.</summary>
    Public Class CLS_CatalogoConfigDAL
        Inherits CLS_BookDAL(Of CLS_CatalogoConfigInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return eBook.BusinessLayer.InternalBooks.CLS_CatalogoConfigBAL.m_BookName
            End Get
        End Property

        ''' <summary>Every configuration, as a table.</summary>
        Public Function GetEntityObject() As DataTable
            Return HelpTable("Code", "Name", "Description", "IdTreeConfig", "IdCatalog", "DigitosCta", "IsCuentaContable")
        End Function

        Public Function GetEntityObject(ByVal Id As Integer) As CLS_CatalogoConfigInfo
            Return GetById(Id)
        End Function

        Public Function GetEntityObject(ByVal Code As String) As CLS_CatalogoConfigInfo
            Return Record(Column("Code") & " = @p0", Code)
        End Function

        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_CatalogoConfigInfo
            Return FromRow(Row)
        End Function

        Public Function Insert(ByVal CatalogoConfigInfo As CLS_CatalogoConfigInfo) As Integer
            Return InsertRecord(CatalogoConfigInfo)
        End Function

        Public Function Update(ByVal CatalogoConfigInfo As CLS_CatalogoConfigInfo) As Integer
            Return UpdateRecord(CatalogoConfigInfo)
        End Function

        Public Function Delete(ByVal Id As Integer) As Integer
            Return DeleteRecord(Id)
        End Function

        ''' <summary>Whether a configuration already uses the code.</summary>
        Public Function VerifyCodeField(ByVal Code As String) As Boolean
            Return GetEntityObject(Code) IsNot Nothing
        End Function
    End Class
End Namespace
