' Describes a mail-report relation book that keeps its own connection string instead of handing it
' to a data-access object. The string is seeded at construction from the global configuration when
' one is available. GetTemplateFieldStruct builds the two integer field descriptors this book's
' template uses.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports System.ComponentModel
Imports LORVAVEX.EVRERA


Namespace eBook.BusinessLayer.InternalBooks
    Public Class CLS_MailReportRelationBAL
        Inherits CLS_InternalBook
        Implements IInternalBook

        Public Const m_BookName As String = "MailReportRelationBAL"

        ''' <summary>
        ''' Stays Nothing when the constructor finds no usable global value, until a caller sets
        ''' ConnectionString.
        ''' </summary>
        Private _ConnectionString As String


        Public Sub New()
            ' AndAlso stops before reading SystemConnectionString when CONFIG is Nothing, and an
            ' empty value is never copied, so with CONFIG missing or its value empty,
            ' _ConnectionString keeps Nothing.
            If Not [GLOBAL].CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then Me._ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
        End Sub

        ''' <summary>
        ''' Browsable(False) keeps the property out of property grids and Bindable(False) marks it
        ''' as not meant for data binding; neither changes the value returned.
        ''' </summary>
        <Description("Indicates the name of the book."),
         Bindable(False), DesignOnly(False),
         Category("Configuration"),
         [ReadOnly](False), Browsable(False)>
        Public ReadOnly Property BookName As String Implements IInternalBook.BookName
            Get
                Return CLS_MailReportRelationBAL.m_BookName
            End Get
        End Property

        Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
            Get
                Return "Template Header Cartas"
            End Get
        End Property
        Public Property ConnectionString As String Implements IInternalBook.ConnectionString
            Get
                Return _ConnectionString
            End Get
            Set(value As String)
                Me._ConnectionString = value
            End Set
        End Property

        Public ReadOnly Property Version As String Implements IInternalBook.Version
            Get
                Return "4.0.3.5"
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return CLS_MailReportRelationBAL.m_FixedTableName
            End Get
        End Property

        Public Const m_FixedTableName As Boolean = True


        ''' <summary>
        ''' Returns a new collection on each call with two required integer fields. Both have Width
        ''' 200 and TabIndex 0 and sit at Coord_X 5, at Coord_Y 5 and 10.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            Dim lCollection As CLS_Template_Field_Collection = Nothing
            Try
                lCollection = New CLS_Template_Field_Collection
                Dim lFields As New CLS_Template_Fields
                'Header
                With lFields
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Pestaña"
                    .FieldName = "Pestaña"
                    .FieldType = m_FDInteger
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 0
                    .Width = 200
                End With
                lCollection.Add(lFields)

                lFields = New CLS_Template_Fields
                With lFields
                    .Coord_X = 5
                    .Coord_Y = 10
                    .Description = "Reporte de correo"
                    .FieldName = "Reporte de correo"
                    .FieldType = m_FDInteger
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 0
                    .Width = 200
                End With
                lCollection.Add(lFields)

            Catch ex As Exception
                Console.WriteLine("[GetTemplateFieldStruct] Exception: " & ex.Message)
                Throw ex
            End Try
            Return lCollection
        End Function
    End Class

End Namespace
