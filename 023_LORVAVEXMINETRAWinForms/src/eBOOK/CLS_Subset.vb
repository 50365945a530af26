Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBOOK

    ''' <summary>
    ''' Opens the subsets of the books: the subset window (xEBC560013) of a stored subset.
    ''' </summary>
    Public Class CLS_Subset

        ''' <summary>
        ''' Shows the subset SubsetId with the answers Parameters to its report's questions, as a
        ''' dialog when Modal. Returns False when there is no such subset.
        ''' </summary>
        Public Function PerformSubSet(ByVal SubsetId As Integer, ByVal Parameters As Hashtable, ByVal Modal As Boolean) As Boolean
            Dim Subset As CLS_SubsetInfo = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet().GetSubSetConfiguration(SubsetId)
            If Subset Is Nothing Then Return False
            Dim Window As New Forms.xEBC560013(Subset, If(Parameters, New Hashtable))
            If Modal Then
                Using Window
                    Window.ShowDialog()
                End Using
            Else
                Window.Show()
            End If
            Return True
        End Function

    End Class

End Namespace
