' Defines the configuration book for an AdminPaq DBF link, with five fields: the DBF folder path,
' the DBF name, a currency key, an exchange rate and a conversion type.
' GetFieldCollectionStructure builds the field list, and GetBookStructure places it in a template
' next to the book metadata and hands both to CLS_BookStructure. Errors in both shared builders go
' to the console and are thrown again as a new Exception holding only the formatted message.
' GetDocumentId asks a DBF data-layer object for the document id.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Namespace BusinessLayer.Interfaces

    Public Class CLS_InterfazAdminPaqBAL
        ''' <summary>
        ''' Same text as the name and template description set in GetBookStructure. It differs from
        ''' the local BookName that is actually passed to CLS_BookStructure.
        ''' </summary>
        Public Const BookName As String = "AdminPaqDBFCfg"

        ''' <summary>
        ''' Fields stack at X = 5 with Coord_Y 5, 25, 45, 65, 85. TabIndex runs 0, 0, 10, 15, 20, so
        ''' the first two fields share a tab index.
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection

            Try
                Dim FieldCollection As New CLS_Template_Field_Collection
                ' The variable is given a new instance before each later field, so a field
                ' inherits no DefaultValue or Width from the one before it.
                Dim TemplateFields As New CLS_Template_Fields


                TemplateFields.Coord_X = 5
                TemplateFields.Coord_Y = 5
                TemplateFields.Description = "RutaDBF"
                TemplateFields.Documentation = "RutaDBF"
                TemplateFields.FieldName = "RutaDBFAdminPaq"
                TemplateFields.FieldType = "String"
                TemplateFields.isMandatory = True
                ' The path field is drawn wider (500) than the other fields that set a width
                ' (300), while still accepting at most 50 characters by Length.
                TemplateFields.Length = 50
                TemplateFields.Letter = "A"
                TemplateFields.Read_Only = False
                TemplateFields.SectionType = "E"
                TemplateFields.TabIndex = 0
                TemplateFields.Width = 500
                FieldCollection.Add(TemplateFields)

                TemplateFields = New CLS_Template_Fields
                TemplateFields.Coord_X = 5
                TemplateFields.Coord_Y = 25
                TemplateFields.Description = "Nombre DBF"
                TemplateFields.Documentation = "Nombre DBF"
                TemplateFields.FieldName = "cuenta_xml_dbf"
                TemplateFields.FieldType = "String"
                TemplateFields.isMandatory = True
                TemplateFields.Length = 50
                TemplateFields.Letter = "A"
                TemplateFields.Read_Only = False
                TemplateFields.SectionType = "E"
                ' Same TabIndex as the path field. This value alone does not decide which of the
                ' two comes first when tabbing.
                TemplateFields.TabIndex = 0
                FieldCollection.Add(TemplateFields)

                TemplateFields = New CLS_Template_Fields
                TemplateFields.Coord_X = 5
                TemplateFields.Coord_Y = 45
                ' Only the last three fields carry a DefaultValue: "MXN", "1" and "D". The two DBF
                ' location fields start empty.
                TemplateFields.DefaultValue = "MXN"
                TemplateFields.Description = "Clave de Moneda"
                TemplateFields.Documentation = "Clave de Moneda"
                TemplateFields.FieldName = "cve_moneda_dbf"
                TemplateFields.FieldType = "String"
                TemplateFields.isMandatory = True
                TemplateFields.Length = 50
                TemplateFields.Letter = String.Empty
                TemplateFields.Read_Only = False
                TemplateFields.SectionType = "E"
                TemplateFields.TabIndex = 10
                TemplateFields.Width = 300
                FieldCollection.Add(TemplateFields)

                TemplateFields = New CLS_Template_Fields
                TemplateFields.Coord_X = 5
                TemplateFields.Coord_Y = 65
                ' The default exchange rate is stored as the text "1", because this field's
                ' FieldType is "String" and not a numeric type.
                TemplateFields.DefaultValue = "1"
                TemplateFields.Description = "Tipo de Cambio"
                TemplateFields.Documentation = "Tipo de cambio"
                TemplateFields.FieldName = "tipo_cambio_dbf"
                TemplateFields.FieldType = "String"
                TemplateFields.isMandatory = True
                TemplateFields.Length = 50
                TemplateFields.Letter = String.Empty
                TemplateFields.Read_Only = False
                TemplateFields.SectionType = "E"
                TemplateFields.TabIndex = 15
                TemplateFields.Width = 300
                FieldCollection.Add(TemplateFields)

                TemplateFields = New CLS_Template_Fields
                TemplateFields.Coord_X = 5
                TemplateFields.Coord_Y = 85
                TemplateFields.DefaultValue = "D"
                TemplateFields.Description = "Tipo de Conversion"
                TemplateFields.Documentation = "Tipo de Conversion"
                TemplateFields.FieldName = "tipo_conv_dbf"
                TemplateFields.FieldType = "String"
                TemplateFields.isMandatory = True
                TemplateFields.Length = 50
                TemplateFields.Letter = String.Empty
                TemplateFields.Read_Only = False
                TemplateFields.SectionType = "E"
                TemplateFields.TabIndex = 20
                TemplateFields.Width = 300
                FieldCollection.Add(TemplateFields)

                Return FieldCollection

            Catch ex As Exception
                ' The rethrown Exception carries only "Error " plus the original message, with no
                ' inner exception.
                Dim e As String = String.Format("Error {0}", ex.Message)
                Console.WriteLine(e)
                Throw New Exception(e)
            End Try


        End Function

        ''' <summary>
        ''' Metadata matches the Brarara builder: folios start at 1, the book is active and the last
        ''' user comes from the global gUsuario.
        ''' </summary>
        Public Shared Function GetBookStructure(AssemblyName As String) As CLS_BookStructure

            Try

                Dim booKInfo As New CLS_BookInfo
                ' This local hides the class constant inside this method. CLS_BookStructure
                ' therefore receives "AdminPaqDBF", while the book info and template use
                ' "AdminPaqDBFCfg".
                Dim BookName As String = "AdminPaqDBF"
                booKInfo.ActualFolio = 1
                booKInfo.InitialFolio = 1
                booKInfo.LastUser = gUsuario.Login
                booKInfo.Name = "AdminPaqDBFCfg"
                booKInfo.Description = "AdminPaq DBF"
                booKInfo.Status = CLS_BookInfo.eStatus.Activo

                Dim Template As New CLS_Template
                Template.Description = "AdminPaqDBFCfg"
                ' Errors from GetFieldCollectionStructure are caught again here, so their message
                ' gains a second "Error " prefix.
                Template.Fields = GetFieldCollectionStructure()

                Return New CLS_BookStructure(AssemblyName, booKInfo, BookName, Template)


            Catch ex As Exception
                Dim e As String = String.Format("Error {0}", ex.Message)
                Console.WriteLine(e)
                Throw New Exception(e)
            End Try


        End Function

        ''' <summary>
        ''' Delegates to a new CLS_DBFContpaqAdminPaq on each call and returns its id without
        ''' checking it.
        ''' </summary>
        Public Function GetDocumentId() As Integer
            Dim InterfasecAdminPaq As New DataLayer.Interfaces.CLS_DBFContpaqAdminPaq
            Return InterfasecAdminPaq.GetDocumentId
        End Function


    End Class
End Namespace
