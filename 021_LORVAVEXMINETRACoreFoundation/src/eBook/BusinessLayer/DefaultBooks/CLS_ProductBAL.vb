Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>The products' book (eProduct): its structure, its records and the index the satellites ask for.</summary>
    Public Class CLS_ProductBAL
        Inherits CLS_BaseDefaultBook

        Public Const BookName As String = "eProduct"
        Public Const HEADER_TABLE_NAME As String = BookName
        Public Const TemplateVersion As String = "4.2.0.2"

        Private ReadOnly m_DataLayer As New CLS_ProductDAO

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

        ''' <summary>The products' fields have no helps of their own.</summary>
        Public Overrides Sub VerifyHelpinFields()
        End Sub

        ''' <summary>The book and its template: one header field per column of CLS_ProductInfo.FieldName.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim Fields = GetType(CLS_ProductInfo.FieldName).GetFields().Select(Function(f) CStr(f.GetValue(Nothing))).
                Where(Function(n) n <> CLS_ProductInfo.FieldName.Id).
                Select(Function(n) (n, n, CLS_InternalBook.m_FDString, 250, n = CLS_ProductInfo.FieldName.Code)).ToArray()
            Return DefaultBookStructure.Build(AssemblyName, BookName, "Productos", TemplateVersion, "productImg", Fields)
        End Function

        ''' <summary>The products matching every property the filter sets (the transaction's connection is not needed to read them).</summary>
        Public Function FindBy(ByVal Filter As CLS_ProductInfo, Optional ByVal Transaction As Object = Nothing) As List(Of CLS_ProductInfo)
            Return m_DataLayer.Search(Filter)
        End Function

        Public Function FindByCodes(ByVal Codes As List(Of String)) As List(Of CLS_ProductInfo)
            Return m_DataLayer.GetByCodes(Codes)
        End Function

        ''' <summary>Updates the product, or stores it when it has no number yet; returns its number.</summary>
        Public Function Save(ByVal Product As CLS_ProductInfo) As Integer
            If Product.Id > 0 Then
                m_DataLayer.UpdateRecord(Product)
                Return CInt(Product.Id)
            End If
            Return m_DataLayer.InsertRecord(Product)
        End Function

        ''' <summary>The book a field bound to the products takes its values from: the products' book.</summary>
        Public Function GetBindingTable(ByVal BindingField As String) As Integer
            Return New CLS_Book().GetId(BookName)
        End Function

        Public Sub CreateIndexProductosNUM_DOCAndClave(ByVal ConnectionString As String)
            m_DataLayer.ConnectionString = ConnectionString
            m_DataLayer.CreateIndexNumDocAndCode("IX_eProduct_NUM_DOC_Clave")
        End Sub
    End Class
End Namespace
