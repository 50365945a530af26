' Holds one attachment record for an email template: its own id, the template it belongs to, a
' content id, a file name and an attachment kind. The FieldName constants name the columns that
' the properties are read from and written to. The ComponentModel attributes decide how each
' property shows in a property grid.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_EmailAttachmentInfo

    ''' <summary>
    ''' None is declared first, so it has value 0, the value any unassigned variable of this enum
    ''' takes; Report is 1.
    ''' </summary>
    Public Enum eAttachmentType
        None
        ''' <summary>
        ''' Adjunto es un reporte generado por el propio sistema (Minetra o EBookTracker)
        ''' </summary>
        ''' <remarks></remarks>
        Report
    End Enum

    ''' <summary>
    ''' Id maps to the column "num_doc" rather than to a column named after the property. Every
    ''' other constant repeats its property's name, so only Id needs care when a query is written by
    ''' hand.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "num_doc"
        Public Const TemplateId As String = "TemplateId"
        Public Const AttachmentType As String = "AttachmentType"
        Public Const ContentId As String = "ContentId"
        Public Const FileName As String = "FileName"
    End Class

    ''' <summary>
    ''' Id and TemplateId are marked read-only and not browsable, so a property grid hides them.
    ''' ContentId and FileName below are browsable and editable.
    ''' </summary>
    <System.ComponentModel.Description("Indicates the control's id assigned in database."),
    System.ComponentModel.Category("Datos"),
    System.ComponentModel.ReadOnlyAttribute(True),
    System.ComponentModel.BindableAttribute(False),
    System.ComponentModel.DesignOnlyAttribute(False),
    System.ComponentModel.BrowsableAttribute(False)> Public Property Id As Int32

    <System.ComponentModel.Description("Indicates the number id of the template assigned."),
    System.ComponentModel.Category("Datos"),
    System.ComponentModel.ReadOnlyAttribute(True),
    System.ComponentModel.BindableAttribute(False),
    System.ComponentModel.DesignOnlyAttribute(False),
    System.ComponentModel.BrowsableAttribute(False)> Public Property TemplateId As Int32

    <
    System.ComponentModel.Category("Datos"),
    System.ComponentModel.DesignOnlyAttribute(False),
    System.ComponentModel.BrowsableAttribute(True),
    System.ComponentModel.ReadOnlyAttribute(False),
    System.ComponentModel.BindableAttribute(False),
    System.ComponentModel.Description("Indica el nombre de la pestaña de encabezado.")
    >
    Public Property ContentId As Int32


    <
    System.ComponentModel.Category("Datos"),
    System.ComponentModel.DesignOnlyAttribute(False),
    System.ComponentModel.BrowsableAttribute(True),
    System.ComponentModel.ReadOnlyAttribute(False),
    System.ComponentModel.BindableAttribute(False),
    System.ComponentModel.Description("Indica la descripción larga de la página de encabezado.")
    >
    Public Property FileName As String = String.Empty


End Class
End Namespace
