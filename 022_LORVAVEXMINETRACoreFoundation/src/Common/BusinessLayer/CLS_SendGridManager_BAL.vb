' Sends e-mail through the SendGridManager library's GeneralProcess, which each instance creates
' once in its constructor. Every SendMail overload passes its arguments unchanged to the
' GeneralProcess overload of the same shape and returns that call's Task of a (Boolean, String)
' tuple. The overloads differ in how recipients are given (single string, array, or List) and in
' which options are supplied: priority and HTML flags, attachments, SSL, and CC recipients. The
' sender is fixed when GeneralProcess is built, and SetSender can later change it inside
' GeneralProcess only.
Imports System.Threading.Tasks
Imports SendGridManager.Implementations
Imports SendGridManager.Interfaces
Imports SendGridManager.Models

Namespace Common.BusinessLayer
Public Class CLS_SendGridManager_BAL

#Region "Attributes"

    ''' <summary>
    ''' Created in both constructors, so it is never Nothing once an instance exists.
    ''' </summary>
    Private GeneralProcess As GeneralProcess
    ''' <summary>
    ''' Default sender address, used by the parameterless constructor.
    ''' </summary>
    Private m_sender As String = "notifications@mail.example"

#End Region

#Region "Properties"

    ''' <summary>
    ''' Returns the sender given at construction; SetSender does not change this value.
    ''' </summary>
    Public ReadOnly Property sender As String
        Get
            Return m_sender
        End Get
    End Property

#End Region


#Region "Contructors"

    Public Sub New()
        GeneralProcess = New SendGridManager.Implementations.GeneralProcess(m_sender)
    End Sub

    ''' <summary>
    ''' The sender must be assigned before GeneralProcess is built, because GeneralProcess receives
    ''' the address in its constructor.
    ''' </summary>
    Public Sub New(Sender As String)
        m_sender = Sender
        GeneralProcess = New SendGridManager.Implementations.GeneralProcess(m_sender)
    End Sub

#End Region

    ''' <summary>
    ''' Forwards only to GeneralProcess, so m_sender and the sender property keep their old value.
    ''' </summary>
    Public Sub SetSender(sender As String)
        GeneralProcess.SetSender(sender)
    End Sub

    ''' <summary>
    ''' Shortest form for an array of recipients; only sender display name, subject and body are
    ''' passed.
    ''' </summary>
    Public Function SendMail(displayNameFrom As String, strTo As String(), strSubject As String, strMessage As String) As Task(Of (Boolean, String))
        Return GeneralProcess.SendMail(displayNameFrom, strTo, strSubject, strMessage)
    End Function

    ''' <summary>
    ''' Fullest form: it adds priority, HTML body, attachments, SSL and CC recipients, all given as
    ''' arrays.
    ''' </summary>
    Public Function SendMail(displayNameFrom As String, strTo As String(), strSubject As String, strMessage As String, highPriority As Boolean, useHtml As Boolean, attachFileList As String(), enableSsl As Boolean, strToCc As String()) As Task(Of (Boolean, String))
        Return GeneralProcess.SendMail(displayNameFrom, strTo, strSubject, strMessage, highPriority, useHtml, attachFileList, enableSsl, strToCc)
    End Function

    ''' <summary>
    ''' Same options as the array form above, with recipients, attachments and CC given as generic
    ''' Lists.
    ''' </summary>
    Public Function SendMail(displayNameFrom As String, toList As System.Collections.Generic.List(Of String), strSubject As String, strMessage As String, highPriority As Boolean, useHtml As Boolean, attachFileList As System.Collections.Generic.List(Of String), enableSsl As Boolean, toListCc As System.Collections.Generic.List(Of String)) As Task(Of (Boolean, String))
        Return GeneralProcess.SendMail(displayNameFrom, toList, strSubject, strMessage, highPriority, useHtml, attachFileList, enableSsl, toListCc)
    End Function

    ''' <summary>
    ''' Single recipient address as one string.
    ''' </summary>
    Public Function SendMail(displayNameFrom As String, strTo As String, strSubject As String, strMessage As String) As Task(Of (Boolean, String))
        Return GeneralProcess.SendMail(displayNameFrom, strTo, strSubject, strMessage)
    End Function

    ''' <summary>
    ''' List-based form with every option except CC recipients.
    ''' </summary>
    Public Function SendMail(displayNameFrom As String, toList As System.Collections.Generic.List(Of String), strSubject As String, strMessage As String, highPriority As Boolean, useHtml As Boolean, attachFileList As System.Collections.Generic.List(Of String), enableSsl As Boolean) As Task(Of (Boolean, String))
        Return GeneralProcess.SendMail(displayNameFrom, toList, strSubject, strMessage, highPriority, useHtml, attachFileList, enableSsl)
    End Function

    ''' <summary>
    ''' Array-based form with every option except CC recipients.
    ''' </summary>
    Public Function SendMail(displayNameFrom As String, strTo As String(), strSubject As String, strMessage As String, highPriority As Boolean, useHtml As Boolean, attachFileList As String(), enableSsl As Boolean) As Task(Of (Boolean, String))
        Return GeneralProcess.SendMail(displayNameFrom, strTo, strSubject, strMessage, highPriority, useHtml, attachFileList, enableSsl)
    End Function


    ''' <summary>
    ''' Single recipient with priority, HTML and a List of attachment paths.
    ''' </summary>
    Public Function SendMail(displayNameFrom As String, strTo As String, strSubject As String, strMessage As String, highPriority As Boolean, useHtml As Boolean, attachFileList As System.Collections.Generic.List(Of String)) As Task(Of (Boolean, String))
        Return GeneralProcess.SendMail(displayNameFrom, strTo, strSubject, strMessage, highPriority, useHtml, attachFileList)
    End Function

    ''' <summary>
    ''' Array of recipients with only the priority and HTML flags.
    ''' </summary>
    Public Function SendMail(displayNameFrom As String, strTo As String(), strSubject As String, strMessage As String, highPriority As Boolean, useHtml As Boolean) As Task(Of (Boolean, String))
        Return GeneralProcess.SendMail(displayNameFrom, strTo, strSubject, strMessage, highPriority, useHtml)
    End Function

    ''' <summary>
    ''' Single recipient with only the priority and HTML flags.
    ''' </summary>
    Public Function SendMail(displayNameFrom As String, strTo As String, strSubject As String, strMessage As String, highPriority As Boolean, useHtml As Boolean) As Task(Of (Boolean, String))
        Return GeneralProcess.SendMail(displayNameFrom, strTo, strSubject, strMessage, highPriority, useHtml)
    End Function

    ''' <summary>
    ''' Shortest form for a List of recipients.
    ''' </summary>
    Public Function SendMail(displayNameFrom As String, toList As System.Collections.Generic.List(Of String), strSubject As String, strMessage As String) As Task(Of (Boolean, String))
        Return GeneralProcess.SendMail(displayNameFrom, toList, strSubject, strMessage)
    End Function

    ''' <summary>
    ''' List of recipients with priority, HTML and a List of attachments.
    ''' </summary>
    Public Function SendMail(displayNameFrom As String, toList As System.Collections.Generic.List(Of String), strSubject As String, strMessage As String, highPriority As Boolean, useHtml As Boolean, AttachFileList As System.Collections.Generic.List(Of String)) As Task(Of (Boolean, String))
        Return GeneralProcess.SendMail(displayNameFrom, toList, strSubject, strMessage, highPriority, useHtml, AttachFileList)
    End Function

    ''' <summary>
    ''' List of recipients with only the priority and HTML flags.
    ''' </summary>
    Public Function SendMail(displayNameFrom As String, toList As System.Collections.Generic.List(Of String), strSubject As String, strMessage As String, highPriority As Boolean, useHtml As Boolean) As Task(Of (Boolean, String))
        Return GeneralProcess.SendMail(displayNameFrom, toList, strSubject, strMessage, highPriority, useHtml)
    End Function

End Class
End Namespace
