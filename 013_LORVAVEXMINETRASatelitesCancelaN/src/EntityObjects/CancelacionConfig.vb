' Holds the XML-bound settings types for the cancellation process: general timing, retry and
' rejection settings, mail server settings, a pairing of an RFC string with a project number, and
' a single time-of-day entry. Each class keeps private fields with initializer defaults and
' exposes them through plain get/set properties that neither check nor convert anything.
' XmlSerializer builds each object with its parameterless constructor and then sets only the
' elements present in the document, so every omitted element keeps its initializer value. No
' ranges are enforced, so a negative or zero number in the XML is accepted as is.
Imports System.Xml.Serialization

Namespace EntityObjects

    ''' <summary>
    ''' These attributes make the class binary-serializable, map it to an inline anonymous schema
    ''' type instead of a named one, and make the debugger step over its accessors.
    ''' </summary>
    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")> _
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    Public Class CancelacionConfigGeneralConfig

        ''' <summary>
        ''' These initializers are the values kept when the XML omits the matching element. For
        ''' example, a document with no Attemps element leaves Attemps at 3, and one with no
        ''' TimeInterval element leaves TimeInterval at 5.
        ''' </summary>
        Private timeAttempField As Integer = 15

        Private attempsField As Integer = 3

        Private timeIntervalField As Integer = 5

        ''' <summary>
        ''' Automatic processing is off unless the XML explicitly sets this to true.
        ''' </summary>
        Private automaticEnabledField As Boolean = False

        Private afterHourField As Integer = 24

        Private rejectPreviousField As Integer = 0

        ''' <summary>
        ''' This is free text with the default "Horas", and nothing here restricts it to a fixed set
        ''' of values.
        ''' </summary>
        Private typeRejectPreviousField As String = "Horas"

        Private rejectAfterHoursField As Integer = 0

        Private searchForSupplierCancellationField As Boolean = False

        Private searchForClientCancellationField As Boolean = False

        Private adminEmailField As String = String.Empty

        ''' <summary>
        ''' The field name differs from its property. XmlSerializer names the element after the
        ''' public property, DataSource, not after this field, so renaming the property changes the
        ''' XML element name.
        ''' </summary>
        Private dataSourceToFill As String = String.Empty

        ''' <summary>
        ''' DataType "int" makes the serializer read and write this value as xs:int. Non-integer
        ''' text in the element makes deserialization fail instead of falling back to the default of
        ''' 15.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="int")> _
        Public Property TimeAttemp() As Integer
            Get
                Return Me.timeAttempField
            End Get
            Set(value As Integer)
                Me.timeAttempField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(DataType:="int")> _
        Public Property Attemps() As Integer
            Get
                Return Me.attempsField
            End Get
            Set(value As Integer)
                Me.attempsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(DataType:="int")> _
        Public Property TimeInterval() As Integer
            Get
                Return Me.timeIntervalField
            End Get
            Set(value As Integer)
                Me.timeIntervalField = value
            End Set
        End Property

        ''' <summary>
        ''' This property has no XmlElement attribute, but it is still serialized as an element
        ''' named after the property, with its text read as an xs:boolean value such as true, false,
        ''' 1 or 0.
        ''' </summary>
        Public Property AutomaticEnabled() As Boolean
            Get
                Return Me.automaticEnabledField
            End Get
            Set(value As Boolean)
                Me.automaticEnabledField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(DataType:="int")> _
        Public Property AfterHour() As Integer
            Get
                Return Me.afterHourField
            End Get
            Set(value As Integer)
                Me.afterHourField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(DataType:="int")> _
        Public Property RejectPrevious() As Integer
            Get
                Return Me.rejectPreviousField
            End Get
            Set(value As Integer)
                Me.rejectPreviousField = value
            End Set
        End Property

        Public Property TypeRejectPrevious() As String
            Get
                Return Me.typeRejectPreviousField
            End Get
            Set(value As String)
                Me.typeRejectPreviousField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(DataType:="int")> _
        Public Property RejectAfterHours() As Integer
            Get
                Return Me.rejectAfterHoursField
            End Get
            Set(value As Integer)
                Me.rejectAfterHoursField = value
            End Set
        End Property

        Public Property SearchForSupplierCancellation() As Boolean
            Get
                Return Me.searchForSupplierCancellationField
            End Get
            Set(value As Boolean)
                Me.searchForSupplierCancellationField = value
            End Set
        End Property

        Public Property SearchForClientCancellation() As Boolean
            Get
                Return Me.searchForClientCancellationField
            End Get
            Set(value As Boolean)
                Me.searchForClientCancellationField = value
            End Set
        End Property

        Public Property AdminEmail() As String
            Get
                Return Me.adminEmailField
            End Get
            Set(value As String)
                Me.adminEmailField = value
            End Set
        End Property

        Public Property DataSource() As String
            Get
                Return Me.dataSourceToFill
            End Get
            Set(value As String)
                Me.dataSourceToFill = value
            End Set
        End Property

    End Class

    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")> _
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    Public Class CancelacionConfigEmailConfig

        ''' <summary>
        ''' With an empty server and port 0 as defaults, the mail settings hold no usable endpoint
        ''' unless the XML supplies both.
        ''' </summary>
        Private serverField As String = String.Empty

        Private portField As Integer = 0

        Private enableSSLField As Boolean = False

        Private loginField As String = String.Empty

        ''' <summary>
        ''' The password is kept and serialized as ordinary element text, exactly as assigned.
        ''' </summary>
        Private passwordField As String = String.Empty

        Public Property Server() As String
            Get
                Return Me.serverField
            End Get
            Set(value As String)
                Me.serverField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(DataType:="int")> _
        Public Property Port() As Integer
            Get
                Return Me.portField
            End Get
            Set(value As Integer)
                Me.portField = value
            End Set
        End Property

        Public Property EnableSSL() As Boolean
            Get
                Return Me.enableSSLField
            End Get
            Set(value As Boolean)
                Me.enableSSLField = value
            End Set
        End Property

        Public Property Login() As String
            Get
                Return Me.loginField
            End Get
            Set(value As String)
                Me.loginField = value
            End Set
        End Property

        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set(value As String)
                Me.passwordField = value
            End Set
        End Property

    End Class

    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")> _
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    Public Class CancelacionConfigProjectsConfig

        ''' <summary>
        ''' When either element is missing, the entry keeps an empty RFC string or ProjectId 0.
        ''' </summary>
        Private rFCField As String = String.Empty

        Private projectIdField As Integer = 0

        Public Property RFC() As String
            Get
                Return Me.rFCField
            End Get
            Set(value As String)
                Me.rFCField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(DataType:="int")> _
        Public Property ProjectId() As Integer
            Get
                Return Me.projectIdField
            End Get
            Set(value As Integer)
                Me.projectIdField = value
            End Set
        End Property

    End Class

    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")> _
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
    Public Class CancelacionConfigDailyHours

        ''' <summary>
        ''' This field has no initializer, so it stays DateTime.MinValue until the XML or a caller
        ''' sets it.
        ''' </summary>
        Private hourField As DateTime

        ''' <summary>
        ''' DataType "time" makes XmlSerializer write only the time-of-day part of the DateTime. A
        ''' value of 14:30 on any date serializes to the same text, so the date part does not
        ''' survive a round trip.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="time")> _
        Public Property Hour() As DateTime
            Get
                Return Me.hourField
            End Get
            Set(value As DateTime)
                Me.hourField = value
            End Set
        End Property

    End Class

End Namespace
