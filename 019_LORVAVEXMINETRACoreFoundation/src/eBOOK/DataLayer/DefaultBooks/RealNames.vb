Namespace eBOOK.DataLayer.DefaultBooks
    ''' <summary>The real column names of the default books' keys.</summary>
    Friend NotInheritable Class RealNames
        Private Sub New()
        End Sub

        ''' <summary>The key of a visit (the document number of the eVisit book).</summary>
        Friend Const Visit As String = Functions.DocumentNumberField
    End Class
End Namespace
