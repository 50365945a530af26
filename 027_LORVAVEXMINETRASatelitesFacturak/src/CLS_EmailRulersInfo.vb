' Describes an email rule: an operation type, a list of field name and value pairs to filter on, a
' name, a description and the mail template to send. DisplayName and Browsable attributes control
' how a property grid shows these members, and they hide the raw ids. EmailTemplateName turns the
' template id into a display name through CLS_MailTemplateDAO, with getMailTemplateName as the
' search predicate.
Imports System.ComponentModel
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Public Class CLS_EmailRulersInfo


    <Browsable(False), DisplayName("Tipo de operacion")>
    Public Property OperationType As Integer

    ''' <summary>
    ''' The list starts empty, so it is not Nothing unless a caller replaces it.
    ''' </summary>
    <DisplayName("Capos para filtrar")>
    Property RulerFieldName As New List(Of RulerFieldNames)

    Public Class RulerFieldNames

        <DisplayName("Nombre del campo")>
        Public Property FieldName As String

        <DisplayName("Valor del campo")>
        Public Property FieldValue As String

        Public Class Fieldnames
            Public Const FieldName As String = "FieldName"
            Public Const FieldValue As String = "FieldValue"
        End Class
    End Class

    Public Property Id As Integer

    <Browsable(False), DisplayName("Plantilla de correo")>
    Public Property IdEmailTemplate As Integer

    ''' <summary>
    ''' Each read loads every template again through the DAO. It returns an empty string when
    ''' IdEmailTemplate is 0 or less, when there are no templates, or when nothing matches. For
    ''' example, id 3 with templates 1 and 3 yields the DisplayName of template 3.
    ''' </summary>
    <DisplayName("Plantilla de correo")>
    Public ReadOnly Property EmailTemplateName() As String
        Get
            If IdEmailTemplate > 0 Then
                Dim mdao As New CLS_MailTemplateDAO
                Dim mTemplate = mdao.GetMailTemplates
                If Not mTemplate Is Nothing Then
                    If mTemplate.Count > 0 Then
                        Dim mFound = mTemplate.Find(AddressOf getMailTemplateName)
                        If mFound IsNot Nothing Then Return mFound.DisplayName
                    End If

                End If
            End If

            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' The predicate compares against this instance's IdEmailTemplate, so it must run on the same
    ''' object whose property is being read.
    ''' </summary>
    Private Function getMailTemplateName(ByVal model As EntityObjects.CLS_MailTemplateInfo) As Boolean

        If model.Id = IdEmailTemplate Then Return True
        Return False
    End Function

    <DisplayName("Nombre")>
    Public Property Name As String

    <DisplayName("Descripcion")>
    Public Property Description As String

    Public Class DataBaseFieldname

        Public Const Id As String = "Num_Doc"
        Public Const IdEmailTemplate As String = "IdEmailTemplate"
        Public Const Name As String = "Name"
        Public Const Description As String = "Description"
        Public Const OperationType As String = "OperationType"

    End Class


End Class
