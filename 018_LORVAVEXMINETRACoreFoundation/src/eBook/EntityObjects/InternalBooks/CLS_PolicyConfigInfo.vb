' Describes one accounting configuration as a set of properties that property-grid designers can
' show, with attributes giving each one a category, a label and help text. The nested FieldName
' class holds the column name used to load or save each property. The eStatus enum gives the
' integer values that the status column is read as.
Namespace eBook.EntityObjects.InternalBooks
    ''' <summary>
    ''' Clase para la creacion de la entidad de las configuraciones contables.
    ''' </summary>
    Public Class CLS_PolicyConfigInfo

        ''' <summary>
        ''' ReadOnly(True) only tells designers such as a property grid to show the value as not
        ''' editable; the public setter still lets code assign it. Browsable and Bindable likewise
        ''' affect only designers and data binding.
        ''' </summary>
        <System.ComponentModel.Category("Datos"), _
        System.ComponentModel.Browsable(True), _
        System.ComponentModel.DesignOnly(False), _
        System.ComponentModel.Bindable(True), _
        System.ComponentModel.ReadOnly(True), _
        System.ComponentModel.Description("Indica el id de la configuración.")> _
        Public Property Id As Integer

        ''' <summary>
        ''' Code and Name start as String.Empty, so a new instance returns an empty string rather
        ''' than Nothing until they are assigned.
        ''' </summary>
        <System.ComponentModel.Category("Datos"), _
        System.ComponentModel.Browsable(True), _
        System.ComponentModel.DesignOnly(False), _
        System.ComponentModel.Bindable(True), _
        System.ComponentModel.ReadOnly(True), _
        System.ComponentModel.Description("Indica la clave de la configuración.")> _
        Public Property Code As String = String.Empty

        <System.ComponentModel.Category("Datos"), _
        System.ComponentModel.Browsable(True), _
        System.ComponentModel.DesignOnly(False), _
        System.ComponentModel.Bindable(True), _
        System.ComponentModel.ReadOnly(True), _
        System.ComponentModel.DisplayName("Nombre"), _
        System.ComponentModel.Description("Indica el id de la configuración.")> _
        Public Property Name As String = String.Empty

        <System.ComponentModel.Category("Datos"), _
        System.ComponentModel.Browsable(True), _
        System.ComponentModel.DesignOnly(False), _
        System.ComponentModel.Bindable(True), _
        System.ComponentModel.ReadOnly(True), _
        System.ComponentModel.DisplayName("Estatus"), _
        System.ComponentModel.Description("Indica el estatus de la configuración.")> _
        Public Property Status As eStatus

        <System.ComponentModel.Category("Datos"), _
        System.ComponentModel.Browsable(True), _
        System.ComponentModel.DesignOnly(False), _
        System.ComponentModel.Bindable(True), _
        System.ComponentModel.ReadOnly(True), _
        System.ComponentModel.DisplayName("IdBook"), _
        System.ComponentModel.Description("Indica el id del book que se captura en esta configuración.")> _
        Public Property BookId As Integer

        <System.ComponentModel.Category("Datos"), _
        System.ComponentModel.Browsable(True), _
        System.ComponentModel.DesignOnly(False), _
        System.ComponentModel.Bindable(True), _
        System.ComponentModel.ReadOnly(True), _
        System.ComponentModel.DisplayName("IdPlantilla"), _
        System.ComponentModel.Description("Indica el id de la plantilla que usa esta configuración.")> _
        Public Property TemplateId As Integer


        ''' <summary>
        ''' The grid label "SiguienteFolio", the property name ActualFolio and the column
        ''' "FolioAct_Grupo" all differ, so renaming one of them does not rename the others.
        ''' </summary>
        <System.ComponentModel.Category("Datos"), _
        System.ComponentModel.Browsable(True), _
        System.ComponentModel.DesignOnly(False), _
        System.ComponentModel.Bindable(True), _
        System.ComponentModel.ReadOnly(True), _
        System.ComponentModel.DisplayName("SiguienteFolio"), _
        System.ComponentModel.Description("Indica el folio actual que lleva la configuracion.")> _
        Public Property ActualFolio As Long

        ''' <summary>
        ''' This property has no attributes, so a property grid lists it under its default category
        ''' and lets it be edited, unlike the properties above.
        ''' </summary>
        Public Property AccountingSystemId As Integer


        ''' <summary>
        ''' The explicit values fix how the stored integer maps: 0 reads as Inactivo and 1 as
        ''' Activo. Because 0 is the enum's default, a new instance's Status is Inactivo.
        ''' </summary>
        Public Enum eStatus
            Inactivo = 0
            Activo = 1
        End Enum

        Public Class FieldName
            Public Const Id As String = "Num_doc"

            Public Const Code As String = "Code"

            Public Const Name As String = "Nombre"

            Public Const Status As String = "Estatus"

            Public Const BookId As String = "Book"

            Public Const TemplateId As String = "Plantilla"

            Public Const ActualFolio As String = "FolioAct_Grupo"

            Public Const AccountingSystemId As String = "AccountingSystemId"
        End Class

    End Class
End Namespace
