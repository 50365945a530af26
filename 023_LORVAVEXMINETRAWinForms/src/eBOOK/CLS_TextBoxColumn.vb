Namespace eBOOK

    ''' <summary>
    ''' A field shown as a column of a template's detail grid, with the field's settings.
    ''' </summary>
    Public Class CLS_TextBoxColumn
        Inherits System.Windows.Forms.DataGridTextBoxColumn

        Public Property Campo_Filtro As String
        Public Property Campo_Padre As String
        Public Property Configuracion As Integer
        Public Property Descripcion As String
        Public Property Documentacion As String
        Public Property Duplicado As String
        Public Property Es_Campo_Llave_BNG As String
        Public Property Formula As String
        Public Property FuncionAutomatica As String
        Public Property FuncionEspecial As String
        Public Property ID As Integer
        Public Property ID_Datos As Integer
        Public Property ID_Plantilla As Integer
        Public Property idMaximo As Integer
        Public Property Letra As String
        Public Property LinkaVista As Integer
        Public Property Longitud As Integer
        Public Property Multiple As String
        Public Property Nombre As String
        Public Property Nombre_Campo_BNG As String
        Public Property NombreColumna As String
        Public Property Obligatorio As String
        Public Property Oculto As String
        Public Property OrdenCalculo As Integer
        Public Property Password As String
        Public Property Relacional As String
        Public Property SoloLectura As String
        Public Property TabIndex As Integer
        Public Property Tabla_BNG As Integer
        Public Property TablaPassword As Integer
        Public Property TipoCampo As String
        Public Property Validacion As String
        Public Property ValidacionEspecial As String
        Public Property WebService As String
        Public Property HourType As Boolean

    End Class

End Namespace
