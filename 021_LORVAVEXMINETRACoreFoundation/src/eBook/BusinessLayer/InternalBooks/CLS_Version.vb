Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' The version shared by the internal books that follow this assembly: the book structure is
    ''' verified again whenever the assembly version changes.
    ''' </summary>
    Public NotInheritable Class CLS_Version
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property CurrentVersion As String
            Get
                Return GetType(CLS_Version).Assembly.GetName().Version.ToString()
            End Get
        End Property
    End Class
End Namespace
