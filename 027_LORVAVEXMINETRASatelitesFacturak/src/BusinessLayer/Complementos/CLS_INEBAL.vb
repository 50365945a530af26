' Describes the INE complement as an eBook book of the Facturak module, and passes complement
' lookups on to the data layer. GetBookStructure fills a CLS_BookInfo and a CLS_Template, both
' named from CLS_INEDAO.BookName. It takes the template's fields from CreateTemplateFields and
' wraps everything in a CLS_BookStructure tied to the caller's assembly name.
' GetComplementoByOperationId hands its two ids to the DAO instance that each object holds, with
' no handling of its own.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos


Namespace BusinessLayer.Complementos
    Public Class CLS_INEBAL
        ''' <summary>
        ''' Each instance creates its own DAO, which only GetComplementoByOperationId uses.
        ''' </summary>
        Dim ineDAO As New CLS_INEDAO
        ''' <summary>
        ''' Version string stamped on the template built by GetBookStructure.
        ''' </summary>
        Dim VersionStructure As String = "1.0.0.0"
        ''' <summary>
        ''' Holds the same value as the shared BookName property, so the book name, the template
        ''' description and the name callers look up all agree.
        ''' </summary>
        Dim NameStructure As String = CLS_INEDAO.BookName
        Public Function GetComplementoByOperationId(ByVal OperationBookId As Integer, ByVal OperationId As Integer) As List(Of CLS_INEInfo)
            Return ineDAO.GetComplementoByOperationId(OperationBookId, OperationId)
        End Function

        ''' <summary>
        ''' Shared, so callers can get the book name without building an instance; it reads the DAO
        ''' constant directly rather than NameStructure.
        ''' </summary>
        Public Shared ReadOnly Property BookName() As String
            Get
                Return CLS_INEDAO.BookName
            End Get
        End Property


        ''' <summary>
        ''' AssemblyName reaches CLS_BookStructure unchanged; "Complemento INE" is set as the book
        ''' description and also passed as the structure's third argument.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim oBookStructure As CLS_BookStructure = Nothing
            Try
                Dim oBook As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                With oBook
                    .Description = "Complemento INE"
                    .IsForModule = True
                    .ModuleName = ModuleInformation.Facturak
                    .Name = NameStructure
                End With
                Dim oTemplate As New CLS_Template
                With oTemplate
                    .Description = NameStructure
                    .Fields = CreateTemplateFields()
                    .Version = VersionStructure
                End With
                oBookStructure = New CLS_BookStructure(AssemblyName, oBook, "Complemento INE", oTemplate)
            Catch ex As Exception
                Throw New Exception(String.Format("Error al cargar las propiedades del libro. [{0}]", ex.Message), ex)
            End Try
            Return oBookStructure
        End Function


        ''' <summary>
        ''' Builds five fields in one column: X is fixed at 5, Y steps by 20 from 20 to 100, and
        ''' TabIndex runs 1 to 5 in the same order. Every field is in section "E" with width 112,
        ''' and the collection keeps the order in which fields are added.
        ''' </summary>
        Private Function CreateTemplateFields() As CLS_Template_Field_Collection

            Try

                Dim oFields As New CLS_Template_Field_Collection
                Dim oField As New CLS_Template_Fields
                oField = New CLS_Template_Fields
                ' The operation id field is mandatory yet read-only, and it is the only field here
                ' with a DefaultValue ("1"), so it starts out filled without user input.
                With oField
                    .Coord_X = 5
                    .Coord_Y = 20
                    .Description = "Id Operacion"
                    .FieldName = "Id Operacion"
                    .FieldType = "MINETRA_TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = True
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .DefaultValue = "1"
                    .Documentation = "Id Operacion"
                    oFields.Add(oField)
                End With
                'Programa
                oField = New CLS_Template_Fields
                With oField
                    .Coord_X = 5
                    .Coord_Y = 40
                    .Description = "Programa INE"
                    .FieldName = "Programa INE"
                    .FieldType = "MINETRA_TEXTO"
                    .Hide = False
                    .Length = 20
                    .isMandatory = True
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 2
                    .Width = 112
                    .Documentation = "Nombre del encargado del trabajo de levantamiento"
                    oFields.Add(oField)
                End With

                'Identificador Contabilidad
                oField = New CLS_Template_Fields
                With oField
                    .Coord_X = 5
                    .Coord_Y = 60
                    .Description = "Identificador Contabilidad"
                    .FieldName = "Identificador Contabilidad"
                    .FieldType = "MINETRA_TEXTO"
                    .Hide = False
                    .Length = 20
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 3
                    .Width = 112
                    .Documentation = "Se utiliza para la contabilidad. Deber haber sido asignado por el órgano electoral para el caso de los partidos políticos, y"
                    oFields.Add(oField)
                End With
                'Total
                oField = New CLS_Template_Fields
                With oField
                    .Coord_X = 5
                    .Coord_Y = 80
                    .Description = "Total"
                    .FieldName = "Total"
                    .FieldType = "MINETRA_NUMERICO"
                    .Hide = False
                    .Length = 6
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 4
                    .Width = 112
                    .Documentation = "Total"
                    oFields.Add(oField)
                End With

                'TotalTxt
                oField = New CLS_Template_Fields
                ' Hidden and read-only; unlike the other four fields it sets no Length, so it
                ' keeps whatever default CLS_Template_Fields has.
                With oField
                    .Coord_X = 5
                    .Coord_Y = 100
                    .Description = "TotalTxt"
                    .Documentation = "Si el campo es llenado este se mostrara como el total"
                    .FieldName = "TotalTxt"
                    .FieldType = "MINETRA_NUMERICO"
                    .Hide = True
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 5
                    .Width = 112
                    oFields.Add(oField)
                End With

                Return oFields
            Catch ex As Exception
                ' Only the message survives here; GetBookStructure then wraps this new exception,
                ' so the caller sees the prefix followed by this message.
                Throw New Exception(ex.Message)
            End Try
        End Function

    End Class

End Namespace
