' Holds the fields of a mail template as plain properties: name, sender, display name, subject,
' body, program section, a web-service flag, and lists of file paths and recipients. The class has
' no logic of its own, so callers set the properties and read them back, and no call order is
' needed. The ComponentModel attributes only shape how designers, property grids and data binding
' present each property. The nested FieldName class gives the stored column name for a property
' whose name differs from that column.
Namespace eBook.EntityObjects.InternalBooks
''' <summary>
''' ReadOnly(True) only stops grids and designers from editing a value, because every property is an
''' auto-property with a public setter that code can still call. Browsable(False) hides Body,
''' ProgramSec and IdSec from a property grid. DesignOnly(True) marks ProgramSec and IdSec as
''' design-time only.
''' </summary>
Public Class CLS_EmailTemplateInfo

    ''' <summary>
    ''' Values start at 1, so an unset MailTypes value of 0 matches no member.
    ''' </summary>
    Public Enum MailTypes
        Minetra = 1
        Integrador = 2
        ValidaNET = 3
        ReciboNET = 4
    End Enum


    ''' <summary>
    ''' Declaring another constructor would remove the implicit parameterless one. This explicit one
    ''' keeps "New CLS_EmailTemplateInfo()" working.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Id has no ComponentModel attributes, so a property grid lists it under its default category
    ''' with its own name and lets the user edit it, unlike the read-only properties below.
    ''' </summary>
    Public Property Id As Integer

    <
    System.ComponentModel.DisplayName("Nombre"),
    System.ComponentModel.Bindable(True),
    System.ComponentModel.ReadOnly(True),
    System.ComponentModel.Browsable(True),
    System.ComponentModel.Category("Datos"),
    System.ComponentModel.DesignOnly(False),
    System.ComponentModel.Description("Nombre")
    >
    Public Property Name As String = String.Empty

    <
    System.ComponentModel.Category("Datos"),
    System.ComponentModel.DesignOnly(False),
    System.ComponentModel.BrowsableAttribute(True),
    System.ComponentModel.ReadOnlyAttribute(True),
    System.ComponentModel.BindableAttribute(True),
    System.ComponentModel.DisplayName("Remitente"),
    System.ComponentModel.Description("Remitente")
    >
    Public Property EmailSender As String = String.Empty

    <
    System.ComponentModel.Category("Datos"),
    System.ComponentModel.DesignOnly(False),
    System.ComponentModel.BrowsableAttribute(True),
    System.ComponentModel.ReadOnlyAttribute(True),
    System.ComponentModel.BindableAttribute(True),
    System.ComponentModel.DisplayName("Nombre a Mostrar"),
    System.ComponentModel.Description("Nombre a Mostrar")
    >
    Public Property DisplayName As String = String.Empty

    <
    System.ComponentModel.Category("Datos"),
    System.ComponentModel.DesignOnly(False),
    System.ComponentModel.BrowsableAttribute(True),
    System.ComponentModel.ReadOnlyAttribute(True),
    System.ComponentModel.BindableAttribute(True),
    System.ComponentModel.DisplayName("Asunto"),
    System.ComponentModel.Description("Asunto")
    >
    Public Property Subject As String = String.Empty

    <
    System.ComponentModel.Category("Datos"),
    System.ComponentModel.DesignOnly(False),
    System.ComponentModel.BrowsableAttribute(False),
    System.ComponentModel.ReadOnlyAttribute(True),
    System.ComponentModel.BindableAttribute(True),
    System.ComponentModel.DisplayName("Cuerpo del correo"),
    System.ComponentModel.Description("Cuerpo")
    >
    Public Property Body As String = String.Empty

    <
    System.ComponentModel.Category("Datos"),
    System.ComponentModel.DesignOnly(True),
    System.ComponentModel.BrowsableAttribute(False),
    System.ComponentModel.ReadOnlyAttribute(True),
    System.ComponentModel.BindableAttribute(True),
    System.ComponentModel.DisplayName("Seccion del programa"),
    System.ComponentModel.Description("Seccion del programa")
    >
    Public Property ProgramSec As String = Nothing

    <
    System.ComponentModel.Category("Datos"),
    System.ComponentModel.DesignOnly(True),
    System.ComponentModel.BrowsableAttribute(False),
    System.ComponentModel.ReadOnlyAttribute(True),
    System.ComponentModel.BindableAttribute(True),
    System.ComponentModel.DisplayName("Id de la seccion"),
    System.ComponentModel.Description("Id de la seccion")
    >
    Public Property IdSec As Integer = 0

    <
    System.ComponentModel.Category("Datos"),
    System.ComponentModel.DesignOnly(False),
    System.ComponentModel.BrowsableAttribute(True),
    System.ComponentModel.ReadOnlyAttribute(True),
    System.ComponentModel.BindableAttribute(True),
    System.ComponentModel.DisplayName("Enviar x WebService"),
    System.ComponentModel.Description("Indica si el correo debe usarse mediante el webservice de minetra.")
    >
    Public Property SendViaMinetraWebService As Boolean = False

    ''' <summary>
    ''' FilesPath and Destinatarios have no initializer and stay Nothing until assigned. Create the
    ''' list before adding paths or recipients.
    ''' </summary>
    Public Property FilesPath As List(Of String)

    Public Property Destinatarios As List(Of String)

    ''' <summary>The book's column of a property stored under another name (AuditaNET's templates list reads SendViaWebService).</summary>
    Public Class FieldName
        ''' <summary>
        ''' This is a Const, so its value is copied into any calling assembly when that assembly is
        ''' compiled, and those callers must be rebuilt if the value changes.
        ''' </summary>
        Public Const SendViaMinetraWebService As String = "SendViaWebService"
    End Class
End Class
End Namespace
