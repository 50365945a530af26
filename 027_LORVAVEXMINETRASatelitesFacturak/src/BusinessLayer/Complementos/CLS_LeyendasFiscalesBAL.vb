Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace BusinessLayer.Complementos

    Public Class CLS_LeyendasFiscalesBAL
        ''' <summary>
        ''' Each instance creates its own DAO, which only GetComplementsByOperacionId uses.
        ''' </summary>
        Dim eyDAO As New CLS_LeyendasFiscalesDAO
        Dim VersionStructure As String = "1.1.3.5"
        Dim NameStructure As String = CLS_LeyendasFiscalesDAO.BookName
        ''' <summary>
        ''' Shared, for callers without an instance; it returns the same DAO constant as
        ''' NameStructure.
        ''' </summary>
        Public Shared ReadOnly Property BookName() As String
            Get
                Return CLS_LeyendasFiscalesDAO.BookName
            End Get
        End Property


        ''' <summary>
        ''' Failures are rethrown with a Spanish prefix and the original kept as InnerException, as
        ''' in the other book classes.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim oBookStructure As CLS_BookStructure = Nothing
            Try
                Dim oBook As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                With oBook
                    .Description = "Leyendas Fiscales"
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
                oBookStructure = New CLS_BookStructure(AssemblyName, oBook, "Leyendas Fiscales", oTemplate)
            Catch ex As Exception
                Throw New Exception(String.Format("Error al cargar las propiedades del libro. [{0}]", ex.Message), ex)
            End Try
            Return oBookStructure
        End Function


        ''' <summary>
        ''' Five fields at X 5, with Y running from 40 to 120 in steps of 20. The three visible text
        ''' fields have TabIndex 2 to 4, and the two hidden ones also use 2. Only
        ''' TextoLeymacentendido is mandatory.
        ''' </summary>
        Private Function CreateTemplateFields() As CLS_Template_Field_Collection

            Try

                Dim oFields As New CLS_Template_Field_Collection
                Dim oField As New CLS_Template_Fields
                oField = New CLS_Template_Fields
                ' Optional text field with Length 250.
                With oField
                    .Coord_X = 5
                    .Coord_Y = 40
                    .Description = "DispuestoporlaLey"
                    .FieldName = "DispuestoporlaLey"
                    .FieldType = "MINETRA_TEXTO"
                    .Hide = False
                    .Length = 250
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 2
                    .Width = 112
                    .Documentation = "Dispuesto por la Ley"
                    oFields.Add(oField)
                End With

                oField = New CLS_Template_Fields
                With oField
                    .Coord_X = 5
                    .Coord_Y = 60
                    .Description = "Leyenda Fiscal"
                    .FieldName = "Leyenda Fiscal"
                    .FieldType = "MINETRA_TEXTO"
                    .Hide = False
                    .Length = 1000
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 3
                    .Width = 112
                    .Documentation = "Leyenda Fiscal"
                    oFields.Add(oField)
                End With

                ' The only mandatory field, and the one with the largest Length (5000).
                oField = New CLS_Template_Fields
                With oField
                    .Coord_X = 5
                    .Coord_Y = 80
                    .Description = "TextoLeymacentendido"
                    .FieldName = "TextoLeymacentendido"
                    .FieldType = "MINETRA_TEXTO"
                    .Hide = False
                    .Length = 5000
                    .isMandatory = True
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 4
                    .Width = 112
                    .Documentation = "TextoLeymacentendido"
                    oFields.Add(oField)
                End With
                ' Texto and TextoAbreviado are both hidden and typed numeric, each with Length
                ' 500.
                oField = New CLS_Template_Fields
                With oField
                    .Coord_X = 5
                    .Coord_Y = 100
                    .Description = "Texto"
                    .FieldName = "Texto"
                    .FieldType = "MINETRA_NUMERICO"
                    .Hide = True
                    .Length = 500
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 2
                    .Width = 112
                    .Documentation = "Texto"
                    oFields.Add(oField)
                End With
                oField = New CLS_Template_Fields
                With oField
                    .Coord_X = 5
                    .Coord_Y = 120
                    .Description = "TextoAbreviado"
                    .FieldName = "TextoAbreviado"
                    .FieldType = "MINETRA_NUMERICO"
                    .Hide = True
                    .Length = 500
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 2
                    .Width = 112
                    .Documentation = "TextoAbreviado"
                    oFields.Add(oField)
                End With

                Return oFields
            Catch ex As Exception
                ' Keeps only the message, and GetBookStructure wraps it again.
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Only SerieInfo.BookId is read, so a Nothing SerieInfo fails inside the Try and is
        ''' rethrown as it is. Unlike the INE lookup, this returns a single object rather than a
        ''' list.
        ''' </summary>
        Public Function GetComplementsByOperacionId(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionId As Integer) As CLS_LeyendasFiscalesInfo
            Try
                Return eyDAO.GetComplementsByOperacionId(SerieInfo.BookId, OperacionId)
            Catch ex As Exception
                Throw ex
            End Try
        End Function


    End Class

End Namespace
