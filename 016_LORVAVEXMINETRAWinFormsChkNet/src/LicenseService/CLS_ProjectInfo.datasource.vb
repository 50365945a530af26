' Id, name, price and comment of one project, exchanged with the web service through
' XmlSerializer; the four properties are plain get/set over private fields with no checks.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace LicenseService

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tempuri.org/")>  _
    Public Class CLS_ProjectInfo

        Private idField As Integer

        Private nameField As String

        ''' <summary>
        ''' Decimal keeps amounts exact in base ten, so a price such as 0.1 round-trips through the
        ''' XML text without binary floating-point drift; when unset it is written as 0.
        ''' </summary>
        Private priceField As Decimal

        Private commentField As String

        Public Property Id() As Integer
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property

        Public Property Price() As Decimal
            Get
                Return Me.priceField
            End Get
            Set
                Me.priceField = value
            End Set
        End Property

        Public Property Comment() As String
            Get
                Return Me.commentField
            End Get
            Set
                Me.commentField = value
            End Set
        End Property
    End Class

End Namespace
