Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks

Namespace eBOOK.DataLayer.InternalBooks
    ''' <summary>The special events of the books: the xBook delegate each event runs (book Special Event).</summary>
    Public Class CLS_BookSpecialEvent
        Inherits CLS_BookDAL(Of BookSpecialEventInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return "Special Event"
            End Get
        End Property

        Public Shared Function GetEntityObject(ByVal Id As Long) As BookSpecialEventInfo
            Return New CLS_BookSpecialEvent().GetById(CInt(Id))
        End Function

        Public Shared Function Insert(ByVal SpecialEvent As BookSpecialEventInfo) As Integer
            Return New CLS_BookSpecialEvent().InsertRecord(SpecialEvent)
        End Function

        Public Shared Function Update(ByVal SpecialEvent As BookSpecialEventInfo) As Integer
            Return New CLS_BookSpecialEvent().UpdateRecord(SpecialEvent)
        End Function

        Public Shared Function FindBy(ByVal SpecialEvent As BookSpecialEventInfo) As List(Of BookSpecialEventInfo)
            Return New CLS_BookSpecialEvent().Search(SpecialEvent)
        End Function
    End Class
End Namespace
