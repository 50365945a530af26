' Describes a grouping record that can point to another one through ParentId, and gives its column
' names twice: as overridable instance properties in FieldNames and as compile-time constants in
' DataBaseFieldName. Both sets carry identical strings, with Id mapped to Num_Doc.
Namespace Entity

    Public Class CLS_AgrupacionesInfo

        Public Property Id As Integer
        Public Property Nombre As String
        Public Property IsDefault As Boolean

        Public Property Descripcion As String
        Public Property PrintFormaName As String
        Public Property ParentId As Integer

        Public Sub New()
        End Sub

        Public Property Origen As String
        Public Property TipoComprobante As String

        ''' <summary>
        ''' Counter and Total have no entry in either name set, so they are not tied to a column and
        ''' stay 0 unless code sets them.
        ''' </summary>
        Public Property Counter As Integer
        Public Property Total As Double
        ''' <summary>
        ''' These are Overridable ReadOnly auto-properties, so reading them needs an instance and a
        ''' subclass may return different column names, unlike the Const values below.
        ''' </summary>
        Public Class FieldNames
            Public Overridable ReadOnly Property Id As String = "Num_Doc"
            Public Overridable ReadOnly Property Nombre As String = "Nombre"
            Public Overridable ReadOnly Property IsDefault As String = "IsDefault"
            Public Overridable ReadOnly Property Descripcion As String = "Descripcion"
            Public Overridable ReadOnly Property PrintFormaName As String = "PrintFormaName"
            Public Overridable ReadOnly Property ParentId As String = "ParentId"
            Public Overridable ReadOnly Property Origen As String = "Origen"
            Public Overridable ReadOnly Property TipoComprobante As String = "TipoComprobante"
        End Class

        Public Class DataBaseFieldName
            Public Const Id As String = "Num_Doc"
            Public Const Nombre As String = "Nombre"
            Public Const Descripcion As String = "Descripcion"
            Public Const PrintFormaName As String = "PrintFormaName"
            Public Const ParentId As String = "ParentId"
            Public Const Origen As String = "Origen"
            Public Const TipoComprobante As String = "TipoComprobante"
            Public Const IsDefault As String = "IsDefault"
        End Class
    End Class

End Namespace
