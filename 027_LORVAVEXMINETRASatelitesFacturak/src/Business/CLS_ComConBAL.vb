Namespace Business
    ''' <summary>
    ''' Guardata's book of the companies' connections (each company's RFC and its connection), which
    ''' its installer creates and its import reads to tell a company's own CFDIs from the others.
    ''' </summary>
    Public Class CLS_ComConBAL
        Public Const BookName As String = "gComCon"

        Private ReadOnly dq As New ComConDAL

        Public Property ConnectionString As String
            Get
                Return dq.ConnectionString
            End Get
            Set(ByVal value As String)
                dq.ConnectionString = value
            End Set
        End Property

        ''' <summary>Every company of the book.</summary>
        Public Function GetEntityObjects() As List(Of Entity.CLS_CompConInfo)
            Return dq.GetAll()
        End Function

        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, BookName, "Conexiones de las empresas", "1.0.0.0", BookName, {
                (Entity.CLS_CompConInfo.Fields.RFC, Entity.CLS_CompConInfo.Fields.RFC, CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 13, True),
                (Entity.CLS_CompConInfo.Fields.Conn, Entity.CLS_CompConInfo.Fields.Conn, CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False)})
        End Function

        Private Class ComConDAL
            Inherits CoreFoundation.Common.DataLayer.CLS_BookDAL(Of Entity.CLS_CompConInfo)

            Protected Overrides ReadOnly Property BookName As String
                Get
                    Return CLS_ComConBAL.BookName
                End Get
            End Property
        End Class
    End Class
End Namespace
