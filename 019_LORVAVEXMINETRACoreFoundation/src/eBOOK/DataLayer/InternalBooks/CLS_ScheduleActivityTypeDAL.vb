Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>The kinds of activity of the agenda (book TiposAct_Sistema).</summary>
    Public Class CLS_ScheduleActivityTypeDAL
        Inherits CLS_BookDAL(Of CLS_ScheduleActivityTypeInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return eBook.BusinessLayer.InternalBooks.CLS_ScheduleActivityTypes.m_BookName
            End Get
        End Property

        Public Function GetSimpleHelpTable() As DataTable
            Return HelpTable("Name")
        End Function

        Public Function GetActivityType(ByVal Id As Integer) As CLS_ScheduleActivityTypeInfo
            Return GetById(Id)
        End Function

        Public Function FindBy(ByVal ActivityTypeInfo As CLS_ScheduleActivityTypeInfo) As List(Of CLS_ScheduleActivityTypeInfo)
            Return Search(ActivityTypeInfo)
        End Function

        Public Function Insert(ByVal ActivityTypeInfo As CLS_ScheduleActivityTypeInfo) As Integer
            Return InsertRecord(ActivityTypeInfo)
        End Function

        Public Function Update(ByVal ActivityTypeInfo As CLS_ScheduleActivityTypeInfo) As Integer
            Return UpdateRecord(ActivityTypeInfo)
        End Function
    End Class
End Namespace
