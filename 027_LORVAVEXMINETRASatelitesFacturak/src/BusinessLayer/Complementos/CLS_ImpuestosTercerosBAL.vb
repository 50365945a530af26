' Describes the "A cuenta de terceros" book of the Facturak module, named from
' CLS_PorCuentadeTercerosDAO.BookName2, and later rewires two of its stored template fields.
' GetBookStructure puts the book info and a template, with fields from CreateTemplateFields, into
' a CLS_BookStructure for the caller's assembly. VerifyHelpInFieldTipo works on the saved copy
' instead. It looks up the book by NameStructure, finds the "Nombre" and "Documento" fields of its
' template, binds them to the book named by ImpuestosyTipos.m_BookName and saves each one. It
' therefore needs the book and its template to be registered already.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BusinessLayer.Complementos

    Public Class CLS_ImpuestosTercerosBAL
        Dim etDAO As New CLS_PorCuentadeTercerosDAO
        Dim VersionStructure As String = "1.2.0.8"
        ''' <summary>
        ''' Uses BookName2, which is also what BookName returns, so the structure built here and the
        ''' book that VerifyHelpInFieldTipo fetches share one name.
        ''' </summary>
        Dim NameStructure As String = CLS_PorCuentadeTercerosDAO.BookName2
        Public Shared ReadOnly Property BookName() As String
            Get
                Return CLS_PorCuentadeTercerosDAO.BookName2
            End Get
        End Property


        ''' <summary>
        ''' Same shape as the other book classes: any failure is wrapped with a Spanish prefix, and
        ''' the original is kept as InnerException.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim oBookStructure As CLS_BookStructure = Nothing
            Try
                Dim oBook As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                With oBook
                    .Description = "A cuenta de terceros"
                    .IsForModule = True
                    .ModuleName = ModuleInformation.Facturak
                    .Name = NameStructure
                End With
                Dim oTemplate As New CoreFoundation.eBook.BusinessLayer.CLS_Template
                With oTemplate
                    .Description = NameStructure
                    .Fields = CreateTemplateFields()
                    .Version = VersionStructure
                End With
                oBookStructure = New CLS_BookStructure(AssemblyName, oBook, "A cuenta de terceros", oTemplate)
            Catch ex As Exception
                Throw New Exception(String.Format("Error al cargar las propiedades del libro. [{0}]", ex.Message), ex)
            End Try
            Return oBookStructure
        End Function


        ''' <summary>
        ''' Five fields at X 5. Nombre, RFC and Documento are mandatory text fields at Y 20, 40 and
        ''' 60. Monto and Serie are optional numeric fields at Y 100 and 120, and Serie is hidden.
        ''' </summary>
        Private Function CreateTemplateFields() As CLS_Template_Field_Collection

            Try

                Dim oFields As New CLS_Template_Field_Collection
                Dim oField As New CLS_Template_Fields
                oField = New CLS_Template_Fields
                ' VerifyHelpInFieldTipo later makes Nombre the key field and gives it a help
                ' lookup; its definition here has neither.
                With oField
                    .Coord_X = 5
                    .Coord_Y = 20
                    .Description = "Nombre"
                    .FieldName = "Nombre"
                    .FieldType = "MINETRA_TEXTO"
                    .Hide = False
                    .Length = 100
                    .isMandatory = True
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "Nombre de la persona"
                    oFields.Add(oField)
                End With


                oField = New CLS_Template_Fields
                With oField
                    .Coord_X = 5
                    .Coord_Y = 40
                    .Description = "RFC"
                    .FieldName = "RFC"
                    .FieldType = "MINETRA_TEXTO"
                    .Hide = False
                    .Length = 20
                    .isMandatory = True
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 2
                    .Width = 112
                    .Documentation = "Programa Social"
                    oFields.Add(oField)
                End With

                ' VerifyHelpInFieldTipo later binds Documento to the "Documento" field of the
                ' taxes book.
                oField = New CLS_Template_Fields
                With oField
                    .Coord_X = 5
                    .Coord_Y = 60
                    .Description = "Documento"
                    .FieldName = "Documento"
                    .FieldType = "MINETRA_TEXTO"
                    .Hide = False
                    .Length = 20
                    .isMandatory = True
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 3
                    .Width = 112
                    .Documentation = "Documento"
                    oFields.Add(oField)
                End With

                oField = New CLS_Template_Fields
                With oField
                    .Coord_X = 5
                    .Coord_Y = 100
                    .Description = "Monto"
                    .FieldName = "Monto"
                    .FieldType = "MINETRA_NUMERICO"
                    .Hide = False
                    .Length = 6
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 4
                    .Width = 112
                    .Documentation = "Monto"
                    oFields.Add(oField)
                End With

                oField = New CLS_Template_Fields
                With oField
                    .Coord_X = 5
                    .Coord_Y = 120
                    .Description = "Serie"
                    .FieldName = "Serie"
                    .FieldType = "MINETRA_NUMERICO"
                    .Hide = True
                    .Length = 20
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 4
                    .Width = 112
                    .Documentation = "Serie"
                    oFields.Add(oField)
                End With

                Return oFields
            Catch ex As Exception
                ' Only the message is kept, and GetBookStructure adds its own prefix on top.
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Updates the stored template, not the in-memory one from GetBookStructure. Each of the
        ''' two fields is looked up by name, section "E" and template id. When found, only the first
        ''' match is changed and saved; when FindBy gives Nothing or an empty collection, that field
        ''' is left as it is.
        ''' </summary>
        Public Sub VerifyHelpInFieldTipo()
            'Consultando el ID de Tipo de impuesto para utilizarlo en Help Id en el libro de tipos

            Dim oTaxTypes As New ImpuestosyTipos
            ' The help id is read once and later assigned to the Nombre field.
            Dim Taxes_Help_Id As Integer = oTaxTypes.GetorCreateHelp
            Dim oBookBAL1 As New CoreFoundation.eBook.BusinessLayer.CLS_Book
            ' The TemplateId of this result is read without a check, so the book must exist before
            ' this method runs.
            Dim oBookInfo1 As CLS_BookInfo = oBookBAL1.GetBook(NameStructure)


            Dim oTemplate_Fields As New CLS_Template_Fields

            Dim oComplementoTaxBook As CLS_BookInfo = oBookBAL1.GetBook(New ImpuestosyTipos().m_BookName)
            Try
                oTemplate_Fields.FieldName = "Nombre"
                oTemplate_Fields.SectionType = "E"
                oTemplate_Fields.TemplateId = oBookInfo1.TemplateId

                Dim _Fields As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(oTemplate_Fields)
                If Not _Fields Is Nothing Then
                    If _Fields.Count > 0 Then

                        ' Nombre gets the help id, is bound to "Impuesto" and becomes the key
                        ' field.
                        oTemplate_Fields = _Fields(0)
                        oTemplate_Fields.HelpId = Taxes_Help_Id
                        oTemplate_Fields.BindingField = "Impuesto"
                        Dim objBook As New CoreFoundation.eBook.DataLayer.CLS_TAB_EST()
                        ' GetBindingId receives the taxes book name plus the binding field for
                        ' both of its last two arguments; its result becomes BindingTable.
                        oTemplate_Fields.BindingTable = objBook.GetBindingId(New ImpuestosyTipos().m_BookName, oTemplate_Fields.BindingField, oTemplate_Fields.BindingField)
                        oTemplate_Fields.isKeyField = True
                        ' Each field is saved on its own, and nothing here rolls back the Nombre
                        ' update if the Documento step later fails.
                        oTemplate_Fields.Save()
                    End If
                End If
                ' A fresh criteria object is needed because oTemplate_Fields now refers to the
                ' Nombre field that was found.
                oTemplate_Fields = New CLS_Template_Fields
                oTemplate_Fields.FieldName = "Documento"
                oTemplate_Fields.SectionType = "E"
                oTemplate_Fields.TemplateId = oBookInfo1.TemplateId
                _Fields = New CLS_Template_Field_Collection
                _Fields = CLS_Template_Fields.FindBy(oTemplate_Fields)
                If Not _Fields Is Nothing Then
                    If _Fields.Count > 0 Then

                        oTemplate_Fields = _Fields(0)
                        ' Documento is marked as not a key, which leaves Nombre as the only key of
                        ' the two fields handled here.
                        oTemplate_Fields.isKeyField = False
                        oTemplate_Fields.BindingField = "Documento"
                        Dim objBook As New CoreFoundation.eBook.DataLayer.CLS_TAB_EST()
                        oTemplate_Fields.BindingTable = objBook.GetBindingId(New ImpuestosyTipos().m_BookName, oTemplate_Fields.BindingField, oTemplate_Fields.BindingField)
                        oTemplate_Fields.Save()

                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
    End Class
End Namespace
