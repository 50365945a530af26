''' <summary>
''' Names of the books the interfaces read. The first commit names no value for them: each is the
''' name the book is looked up under in the catalogue.
''' </summary>
Public Module MOD_BookNames
    ''' <summary>
    ''' The hotel interface's charges book (CLS_GalbedexOnQBAL): each charge's DESCRIPTION, its
    ''' classification (EXTRA_ALFA_01) and tax kind (EXTRA_NUMERIC_01), filled by the user.
    ''' </summary>
    Public Function GetEaasyBooksName() As String
        Return "EaasyBooks"
    End Function
End Module
