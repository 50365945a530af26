' Pairs a sales office id with an executive id under a record id of its own, all Integers, each a
' read-write property with no validation. The nested FieldName class gives the name string for
' each property, with Id under "num_doc".
Namespace CRM.EntityObjects
    Public Class CLS_SalesOffice_ExecutiveInfo
        Private _IntId As Integer
        ''' <summary>
        ''' Both ids default to 0 when never assigned, and nothing here checks that they refer to
        ''' existing records.
        ''' </summary>
        Private _IntSalesOfficeId As Integer
        Private _IntExecutiveId As Integer

        Public Class FieldName
            Public Const Id As String = "num_doc"
            Public Const SalesOfficeId As String = "SalesOfficeId"
            Public Const ExecutiveId As String = "ExecutiveId"
        End Class


        Public Property Id() As Integer
            Get
                Return _IntId
            End Get
            Set(ByVal value As Integer)
                _IntId = value
            End Set
        End Property
        Public Property SalesOfficeId() As Integer
            Get
                Return _IntSalesOfficeId
            End Get
            Set(ByVal value As Integer)
                _IntSalesOfficeId = value
            End Set
        End Property
        Public Property ExecutiveId() As Integer
            Get
                Return _IntExecutiveId
            End Get
            Set(ByVal value As Integer)
                _IntExecutiveId = value
            End Set
        End Property
    End Class
End Namespace
