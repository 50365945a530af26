Namespace eBook.BusinessLayer
    Partial Public Class CLS_Template_Field_Collection
        ''' <summary>The fields in order, as an array (Nothing entries included).</summary>
        Public Function GetArray() As CLS_Template_Fields()
            Dim Fields(Count - 1) As CLS_Template_Fields
            For i As Integer = 0 To Count - 1
                Fields(i) = Item(i)
            Next
            Return Fields
        End Function
    End Class
End Namespace
