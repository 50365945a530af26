' Describes one header page of a template as a plain data object with no behavior. Five
' auto-implemented properties carry the page's id, template id, name, description and order.
' ComponentModel attributes tell a property grid which properties to show, group them under
' "Datos", and lock some as read-only. The nested FieldName class holds the column name string
' paired with each property.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_TemplateHeaderPageInfo


    ''' <summary>
    ''' Indicates the control's id assigned in database.
    ''' </summary>
    <System.ComponentModel.Description("Indicates the control's id assigned in database.")> _
    <System.ComponentModel.Category("Datos")> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.ReadOnly(True)> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignOnly(False)> _
    Public Property Id() As Integer


    ''' <summary>
    ''' TemplateId is hidden from the grid and read-only there, and it stays 0 until something
    ''' assigns it.
    ''' </summary>
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.ReadOnly(True)> _
    <System.ComponentModel.Category("Datos")> _
    <System.ComponentModel.Description("Indicates the number id of the template assigned.")> _
    Public Property TemplateId() As System.Int32


    ''' <summary>
    ''' Indica el nombre de la pestaña de encabezado.
    ''' </summary>
    <System.ComponentModel.Category("Datos")> _
    <ComponentModel.DefaultValue("Nombre")> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <System.ComponentModel.Description("Indica el nombre de la pestaña de encabezado.")> _
    Public Property Name() As System.String = String.Empty


    ''' <summary>
    ''' Indica la descripción larga de la página de encabezado.
    ''' </summary>
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.Category("Datos")> _
    <ComponentModel.DefaultValue("Descripción")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    <System.ComponentModel.Description("Indica la descripción larga de la página de encabezado.")> _
    Public Property Description() As System.String = String.Empty

    ''' <summary>
    ''' Order is visible but read-only in the grid. Its DefaultValue(0) equals the Integer default,
    ''' so an unset order shows as the default value.
    ''' </summary>
    <System.ComponentModel.Category("Datos")> _
    <ComponentModel.DefaultValue(0)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.ReadOnly(True)> _
    <System.ComponentModel.Description("Indica el orden asignado a la página.")> _
    Public Property Order() As Integer

    ''' <summary>
    ''' Column names do not always match property names: Name, Description and Order map to
    ''' PageName, PageDescription and PageOrder.
    ''' </summary>
    Public Class FieldName

        ''' <summary>
        ''' Id is stored under num_doc rather than under a column called Id.
        ''' </summary>
        Public Const Id As String = "num_doc"
        Public Const TemplateId As String = "TemplateId"
        Public Const PageName As String = "PageName"
        Public Const PageDescription As String = "PageDescription"
        Public Const PageOrder As String = "PageOrder"

    End Class

End Class
End Namespace
