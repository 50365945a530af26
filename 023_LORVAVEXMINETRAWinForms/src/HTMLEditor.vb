Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>
''' Editor of an HTML body (a mail template's), written from the windows that place it: the body's markup is edited as
''' text; BodyInnerText is the body without its tags. BodyInnerHTMLChanged lets a data binding write the edits back.
''' </summary>
Public Class HTMLEditor
    Inherits UserControl

    Private ReadOnly m_Source As New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Both, .AcceptsReturn = True, .AcceptsTab = True, .WordWrap = False, .Dock = DockStyle.Fill}

    Public Event BodyInnerHTMLChanged As EventHandler

    Public Sub New()
        Controls.Add(m_Source)
        AddHandler m_Source.TextChanged, Sub(sender, e) RaiseEvent BodyInnerHTMLChanged(Me, EventArgs.Empty)
    End Sub

    Public Property BodyInnerHTML As String
        Get
            Return m_Source.Text
        End Get
        Set(value As String)
            m_Source.Text = If(value, String.Empty)
        End Set
    End Property

    ''' <summary>The body's text without its markup; set, it replaces the body with that text, encoded.</summary>
    Public Property BodyInnerText As String
        Get
            Return WebUtility.HtmlDecode(Regex.Replace(m_Source.Text, "<[^>]*>", String.Empty))
        End Get
        Set(value As String)
            m_Source.Text = WebUtility.HtmlEncode(If(value, String.Empty))
        End Set
    End Property

    Public Property BodyBackColor As Color
        Get
            Return m_Source.BackColor
        End Get
        Set(value As Color)
            m_Source.BackColor = value
        End Set
    End Property
End Class
