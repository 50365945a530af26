' Holds a schedule activity type as an Id and a name, with constants mapping them to the NUM_DOC
' and DescrTipo columns.
Namespace eBook.EntityObjects.InternalBooks
    Public Class CLS_ScheduleActivityTypeInfo


#Region " Class FieldName "

        Public Class FieldName

            Public Const Id = "NUM_DOC"
            Public Const Name = "DescrTipo"

        End Class

#End Region

#Region " Attributes "


#End Region

#Region " Properties "


        Public Property Id() As Integer

        Public Property Name() As String = String.Empty


#End Region

    End Class
End Namespace
