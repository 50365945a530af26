' Models one log entry: which event happened, when, by whom and from where, optionally with a file
' name, full path, XML text and message. EventType supplies the fixed texts for Evento. FieldNames
' and DataBaseFieldName give the same column mapping, once as overridable instance properties and
' once as constants. In both mappings Id goes to Num_Doc and Usuario goes to gUsuario, so for
' those two the property name cannot be used as the column name.
Namespace Entity

    Public Class CLS_BitacoraInfo
        Public Property Id As Integer
        Public Property FechaDeEvento As DateTime
        Public Property Evento As String
        Public Property Usuario As String
        Public Property Origen As String
        Public Property FechaImportacion As DateTime
        Public Property FileName As String
        Public Property FullFileName As String
        Public Property XML As String
        Public Property Message As String
        Public Property IdgMaestra As Integer
        Public Property SolicitudId As Integer

        ''' <summary>
        ''' Each constant is the literal text, accents included, so under an ordinary string
        ''' comparison an Evento value equals one of them only with that exact spelling and casing.
        ''' </summary>
        Public Class EventType
            Public Const Importacion As String = "Importación"
            Public Const ImportacionWeb As String = "Importación Web"
            Public Const EnvioAGuardata As String = "Envío a Guardata"
            Public Const PublicacionFormato As String = "Publicacion de formato"
            Public Const PublicacionReporte As String = "Publicacion de reporte"
            Public Const CambiarAgrupacion As String = "Cambiar agrupación"
            Public Const CambiarMesoAño As String = "Cambiar de mes o año"
            Public Const DescargarXML As String = "Descargas de XML"
            Public Const DescargasDePDF As String = "Descargas de PDF"
            Public Const EliminarAgrupacion As String = "Eliminar agrupación"
            Public Const EditarAgrupacion As String = "Editar agrupación"
            Public Const AgregarAgrupacion As String = "Agregar agrupación"
            ''' <summary>
            ''' The stored text here is Canceladas, which differs from the constant name, so lookups
            ''' by text must use this value.
            ''' </summary>
            Public Const Cancelar As String = "Canceladas"

        End Class

        Public Class FieldNames
            Public Overridable ReadOnly Property Id As String = "Num_Doc"
            Public Overridable ReadOnly Property FechaImportacion As String = "FechaImportacion"
            Public Overridable ReadOnly Property FileName As String = "FileName"
            Public Overridable ReadOnly Property FullFileName As String = "FullFileName"
            Public Overridable ReadOnly Property XML As String = "XML"
            Public Overridable ReadOnly Property Message As String = "Message"
            Public Overridable ReadOnly Property IdgMaestra As String = "IdgMaestra"
            Public Overridable ReadOnly Property Origen As String = "Origen"
            ''' <summary>
            ''' The column is gUsuario, not Usuario; keep this in step with the matching constant in
            ''' DataBaseFieldName.
            ''' </summary>
            Public Overridable ReadOnly Property Usuario As String = "gUsuario"
            Public Overridable ReadOnly Property Evento As String = "Evento"
            Public Overridable ReadOnly Property FechaDeEvento As String = "FechaDeEvento"
            Public Overridable ReadOnly Property SolicitudId As String = "SolicitudId"
        End Class

        ''' <summary>
        ''' These are the same strings as FieldNames but declared Const, so they can be used without
        ''' an instance and are fixed at compile time.
        ''' </summary>
        Public Class DataBaseFieldName
            Public Const Id As String = "Num_Doc"
            Public Const FechaImportacion As String = "FechaImportacion"
            Public Const FileName As String = "FileName"
            Public Const FullFileName As String = "FullFileName"
            Public Const XML As String = "XML"
            Public Const Message As String = "Message"
            Public Const IdgMaestra As String = "IdgMaestra"
            Public Const Origen As String = "Origen"
            Public Const Usuario As String = "gUsuario"
            Public Const Evento As String = "Evento"
            Public Const FechaDeEvento As String = "FechaDeEvento"
            Public Const SolicitudId As String = "SolicitudId"
        End Class
    End Class

End Namespace
