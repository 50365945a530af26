' Defines plain data holders for lookup catalogs and two single-value types that can be matched
' against each other. The catalog classes each carry a code and a description, with a nested
' FieldNames set giving the column names those values are read from. The two single-value classes
' instead offer FindBy, which compares another instance's value with their own and so can serve as
' a match test when searching a list.
Namespace Entities



    Public Class CLS_Pais_Info

        ''' <summary>
        ''' Maps each value to its column name; Id names the NUM_DOC column, although this class has
        ''' no Id property and keeps only Codigo and Descripcion.
        ''' </summary>
        Public Class FieldNames
            Public Const Id As String = "NUM_DOC"
            Public Const Codigo As String = "Clave"
            Public Const Descripcion As String = "Descripcion"
        End Class

        Public Property Codigo As String


        Public Property Descripcion As String

    End Class


    Public Class CLS_TipoContribuyente_Info

        Public Class FieldNames
            Public Const Id As String = "NUM_DOC"
            Public Const Codigo As String = "Clave"
            Public Const Descripcion As String = "Descripcion"
        End Class

        Public Property Codigo As String


        Public Property Descripcion As String

    End Class

    Public Class CLS_TipoDividendo_Info

        Public Class FieldNames
            Public Const Id As String = "NUM_DOC"
            Public Const Codigo As String = "Clave"
            Public Const Descripcion As String = "Descripcion"
        End Class

        Public Property Codigo As String


        Public Property Descripcion As String

    End Class

    Public Class CLS_TipoImpuesto_Info

        Public Class FieldNames
            Public Const Id As String = "NUM_DOC"
            Public Const Codigo As String = "Clave"
            Public Const Descripcion As String = "Descripcion"
        End Class

        Public Property Codigo As String


        Public Property Descripcion As String

    End Class


    Public Class CLS_TipoNacionalidad_Info
        ''' <summary>
        ''' Fixed key string "TipoNacion", which differs from the property name Nacionalidad.
        ''' </summary>
        Public Const TipoNacionalidad As String = "TipoNacion"

        Public Property Nacionalidad As String

        ''' <summary>
        ''' True when the argument's Nacionalidad equals this instance's, using VB string equality,
        ''' where Nothing and an empty string compare equal; a Nothing argument throws
        ''' NullReferenceException. Example: "MX" against "MX" gives True.
        ''' </summary>
        Public Function FindBy(ByVal TipoInfo As CLS_TipoNacionalidad_Info) As Boolean
            Return TipoInfo.Nacionalidad = Nacionalidad
        End Function
    End Class


    Public Class CLS_TipoPago_Info

        Public Const TipoPago As String = "TipoPago"

        Public Property TipoDePago As String

        ''' <summary>
        ''' Same match as the nationality type, applied to TipoDePago.
        ''' </summary>
        Public Function FindBy(ByVal TipoInfo As CLS_TipoPago_Info) As Boolean
            Return TipoInfo.TipoDePago = TipoDePago
        End Function
    End Class

    Public Class CLS_TipoRetencion_Info

        ''' <summary>
        ''' Same column layout as the other catalogs, with Id on NUM_DOC and no Id property.
        ''' </summary>
        Public Class FieldNames
            Public Const Id As String = "NUM_DOC"
            Public Const Codigo As String = "Clave"
            Public Const Descripcion As String = "Descripcion"
        End Class

        Public Property Codigo As String


        Public Property Descripcion As String

    End Class

End Namespace
