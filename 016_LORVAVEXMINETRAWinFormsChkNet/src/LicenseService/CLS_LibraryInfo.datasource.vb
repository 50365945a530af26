' Id, name and description of one library as the web service sends it; XmlSerializer reads and
' writes the three public properties as elements in the XmlType namespace, and each setter only
' stores the value.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace LicenseService

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tempuri.org/")>  _
    Public Class CLS_LibraryInfo

        ''' <summary>
        ''' Stays 0 when the XML carries no Id element, which can't be told apart from a real id of
        ''' 0.
        ''' </summary>
        Private idField As Integer

        Private nameField As String

        Private descriptionField As String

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

        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
            End Set
        End Property
    End Class

End Namespace
