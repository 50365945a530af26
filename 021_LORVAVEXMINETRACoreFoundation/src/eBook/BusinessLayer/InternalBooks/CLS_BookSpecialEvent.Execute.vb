Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    Partial Public Class CLS_BookSpecialEvent

        ''' <summary>The xBook library whose BookEventHandlers.ExecuteHandler runs the registered delegates.</summary>
        Public Const xBookHandlersType As String = "LORVAVEX.MINETRA.xBook.BookEventHandlers, LORVAVEX.MINETRA.xBook"

        ''' <summary>
        ''' Runs, in order, the xBook delegates registered for the book and event on the book's
        ''' window, with each registration's parameters. False as soon as one refuses.
        ''' </summary>
        Public Shared Function ExecuteEvents(ByVal BookForm As Form, ByVal BookId As Integer, ByVal EventType As BookSpecialEventInfo.eEventType) As Boolean
            Dim Handlers As Type = Type.GetType(xBookHandlersType, True)
            For Each SpecialEvent As BookSpecialEventInfo In FindBy(New BookSpecialEventInfo With {.BookId = BookId, .EventTypeId = EventType})
                If Not CBool(Handlers.GetMethod("ExecuteHandler").Invoke(Nothing, New Object() {BookForm, SpecialEvent.xBookDelegateName, SpecialEvent.InParameters, SpecialEvent.OutParameters})) Then Return False
            Next
            Return True
        End Function

    End Class
End Namespace
