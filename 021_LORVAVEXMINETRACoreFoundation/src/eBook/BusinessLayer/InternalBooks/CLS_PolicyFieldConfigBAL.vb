Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Data.SqlClient


Namespace eBook.BusinessLayer.InternalBooks

    Public Class CLS_PolicyFieldConfigBAL
        Inherits CLS_InternalBook
        Implements IInternalBook


        ''' <summary>
        ''' This constant and FixedHeaderTable both report True, but they are separate literals, so
        ''' editing one does not change the other.
        ''' </summary>
        Public Const m_FixedTableName As Boolean = True

        ''' <summary>
        ''' Returned as a fixed literal on every call, so the key never varies between instances.
        ''' </summary>
        Public ReadOnly Property BookName() As String Implements IInternalBook.BookName
            Get
                Return "PolicyFieldConfig"
            End Get
        End Property


        ''' <summary>
        ''' Human-readable label, separate from the BookName key, returned unchanged on every call.
        ''' </summary>
        Public ReadOnly Property BookDescription() As String Implements IInternalBook.BookDescription
            Get
                Return "Conf. Campos Polzas"
            End Get
        End Property

        ''' <summary>
        ''' The same literal version string is returned by the other internal books in this set. It
        ''' is hard-coded rather than read from anywhere.
        ''' </summary>
        Public ReadOnly Property Version() As String Implements IInternalBook.Version
            Get
                Return "4.2.8.1"
            End Get
        End Property

        ''' <summary>
        ''' Always True for this book, matching m_FixedTableName.
        ''' </summary>
        Public ReadOnly Property FixedHeaderTable() As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return True
            End Get
        End Property
 

        ''' <summary>
        ''' Builds a new collection on every call and reads no stored data. Values are assigned in
        ''' screen order. X stays at 5, Y grows by 20 from 5, and TabIndex grows by 4 from 0. For
        ''' example, the tenth entry gets Y = 5 + 9 × 20 = 185 and TabIndex = 9 × 4 = 36.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            Dim Field As CLS_Template_Fields
            Dim Campos As CLS_Template_Field_Collection = Nothing
            Try
                Campos = New CLS_Template_Field_Collection
                Field = New CLS_Template_Fields
                With Field
                    ' Every entry below is assigned Length 50, SectionType "E" and Read_Only True.
                    ' The entries differ only in position, names, FieldType, Letter and the
                    ' mandatory flag.
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Cdigo"
                    .FieldName = "Cdigo"
                    .FieldType = "ID"
                    .isMandatory = True
                    .Length = 50
                    ' Letter is empty for some entries and a short code for others. Nothing here
                    ' checks its value.
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 0
                    ' Add runs before Field is reassigned, so the collection order always matches
                    ' the order of the assignment groups.
                    Campos.Add(Field)
                End With

                Field = New CLS_Template_Fields
                With Field


                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Cdigo"
                    .FieldName = "Cdigo"
                    .FieldType = "ALFA"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "B"
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 4
                    Campos.Add(Field)
                End With

                Field = New CLS_Template_Fields
                With Field

                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "Descripcion"
                    .FieldName = "Descripcion"
                    .FieldType = "ID"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "C"
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 8
                    Campos.Add(Field)
                End With

                Field = New CLS_Template_Fields
                With Field

                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "Grupo"
                    .FieldName = "Grupo"
                    .FieldType = "ID"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "D"
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 12
                    Campos.Add(Field)
                End With

                Field = New CLS_Template_Fields
                With Field

                    .Coord_X = 5
                    .Coord_Y = 85
                    ' Description and FieldName differ here, so display text and field name must
                    ' not be assumed equal.
                    .Description = "Origen Texto"
                    .FieldName = "Origen"
                    .FieldType = "ALFA"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "L"
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 16
                    Campos.Add(Field)
                End With


                Field = New CLS_Template_Fields
                With Field

                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "Una Planilla"
                    .FieldName = "SinglePeriod"
                    .FieldType = "ALFA"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 20
                    Campos.Add(Field)
                End With


                Field = New CLS_Template_Fields
                With Field

                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "Mes Cierre"
                    .FieldName = "MES_CIERRE"
                    .FieldType = "ALFA"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 24
                    Campos.Add(Field)
                End With

                Field = New CLS_Template_Fields
                With Field

                    .Coord_X = 5
                    .Coord_Y = 145
                    .Description = "Trimestre"
                    .FieldName = "TRIMESTRE"
                    .FieldType = "ALFA"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 28
                    Campos.Add(Field)
                End With


                Field = New CLS_Template_Fields
                With Field

                    .Coord_X = 5
                    .Coord_Y = 165
                    .Description = "Meses Calend"
                    .FieldName = "MESES_CALEND"
                    .FieldType = "ALFA"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 32
                    Campos.Add(Field)
                End With

                Field = New CLS_Template_Fields
                With Field

                    .Coord_X = 5
                    .Coord_Y = 185
                    .Description = "nica Poliza"
                    .FieldName = "SinglePolicy"
                    .FieldType = "ID"
                    ' This is the only entry assigned isMandatory False; every earlier entry is
                    ' True.
                    .isMandatory = False
                    .Length = 50
                    .Letter = "AH"
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 36
                    Campos.Add(Field)


                End With
                Return Campos
            Catch ex As Exception
                ' On any failure the message is written to the console, prefixed with the book
                ' name, and the exception is rethrown. Callers therefore never receive a partly
                ' built collection.
                Console.WriteLine("PolicyFieldConfig " & ex.Message)
                Throw ex
            End Try
        End Function

    End Class

 
End Namespace
