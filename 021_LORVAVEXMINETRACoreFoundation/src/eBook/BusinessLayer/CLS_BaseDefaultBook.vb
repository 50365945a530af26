Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBook.BusinessLayer
    ''' <summary>
    ''' Base of the default books a program installs. When a book is created, CLS_Book finds the
    ''' default book of the same name among the assembly's types and lets it set up its helps.
    ''' </summary>
    Public MustInherit Class CLS_BaseDefaultBook

        Public MustOverride ReadOnly Property Book_Name As String

        ''' <summary>Gives the book's fields the helps they need.</summary>
        Public MustOverride Sub VerifyHelpinFields()

        ''' <summary>The book's entry in the catalogue (only its name, while it has none).</summary>
        Public ReadOnly Property BookInfo As CLS_BookInfo
            Get
                Return If(New CLS_Book().GetBook(Book_Name), New CLS_BookInfo With {.Name = Book_Name})
            End Get
        End Property

        Public Sub VerifyBookHelps()
            VerifyHelpinFields()
        End Sub
    End Class

    ''' <summary>A book and the template it is made from, with the program it belongs to.</summary>
    Public Class CLS_BookStructure
        ''' <summary>Folder given to the books of the user library.</summary>
        Public Const UserLibrary_Folder As String = "UserLibrary"

        Public Property AssemblyName As String = String.Empty
        Public Property Book As CLS_BookInfo
        Public Property Folder As String = String.Empty
        Public Property Template As CLS_Template

        Public Sub New()
        End Sub

        Public Sub New(ByVal AssemblyName As String, ByVal Book As CLS_BookInfo, ByVal Folder As String, ByVal Template As CLS_Template)
            Me.AssemblyName = AssemblyName
            Me.Book = Book
            Me.Folder = Folder
            Me.Template = Template
        End Sub
    End Class
End Namespace
