Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>The book of productos por trabajador (eProductTrabajador): products with the same fields as eProduct.</summary>
    Public Class CLS_ProductTrabajadorBAL
        Inherits CLS_BaseDefaultBook

        Public Const BookName As String = "eProductTrabajador"

        ''' <summary>The book's name as the views and subsets of the satellites read it.</summary>
        Public Const Table As String = BookName

        Public ReadOnly Property Fields As New ProductSupplierFields

        Private ReadOnly m_DataLayer As New CLS_ProductDAO(BookName)

        Public Property ConnectionString As String
            Get
                Return m_DataLayer.ConnectionString
            End Get
            Set(value As String)
                m_DataLayer.ConnectionString = value
            End Set
        End Property

        Public Overrides ReadOnly Property Book_Name As String
            Get
                Return BookName
            End Get
        End Property

        ''' <summary>The fields have no helps of their own.</summary>
        Public Overrides Sub VerifyHelpinFields()
        End Sub

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim Products As CLS_BookStructure = New CLS_ProductBAL().GetBookStructure(AssemblyName)
            Products.Book.Name = BookName
            Products.Book.HeaderTableName = BookName
            Products.Book.Description = "Productos por trabajador"
            Products.Template.Description = BookName
            Products.Folder = "productWorkerImg"
            Return Products
        End Function

        ''' <summary>Updates the product, or stores it when it has no number yet; returns its number.</summary>
        Public Function Save(ByVal Product As CLS_ProductInfo) As Integer
            If Product.Id > 0 Then
                m_DataLayer.UpdateRecord(Product)
                Return CInt(Product.Id)
            End If
            Return m_DataLayer.InsertRecord(Product)
        End Function

        ''' <summary>The products matching every property the filter sets (read outside the caller's transaction).</summary>
        Public Function FindBy(ByVal Filter As CLS_ProductInfo, Optional ByVal Transaction As Object = Nothing) As List(Of CLS_ProductInfo)
            Return m_DataLayer.Search(Filter)
        End Function
    End Class
End Namespace
