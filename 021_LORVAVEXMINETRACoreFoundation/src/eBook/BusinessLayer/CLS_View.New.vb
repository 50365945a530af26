Namespace eBook.BusinessLayer
    Partial Public Class CLS_View
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Loads the view with that id (VIEW_DOC.Cve_Doc). An unknown id leaves every property at
        ''' its default.
        ''' </summary>
        Public Sub New(ByVal Id As Integer)
            Dim found As DataLayer.CLS_VIEW() = New DataLayer.CLS_VIEW().FindBy(New DataLayer.CLS_VIEW With {.Cve_Doc = Id})
            If found IsNot Nothing AndAlso found.Length > 0 Then
                setProperties(found(0))
            End If
        End Sub
    End Class
End Namespace
