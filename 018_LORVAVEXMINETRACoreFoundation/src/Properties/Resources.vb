Namespace Properties
    ''' <summary>
    ''' Values of CoreFoundation that satellites read as its resources.
    ''' </summary>
    Public NotInheritable Class Resources
        Private Sub New()
        End Sub

        ''' <summary>The version given to the structures of the books built on this CoreFoundation: its product version.</summary>
        Public Shared ReadOnly Property BookVersion As String
            Get
                Return Estuder.EntityObjects.CLS_ProductInfo.ProductVersion
            End Get
        End Property
    End Class
End Namespace
