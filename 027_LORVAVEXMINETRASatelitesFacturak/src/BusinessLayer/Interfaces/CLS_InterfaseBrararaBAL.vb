' Builds the definition of a configuration book with five entry fields: connection string, login,
' password, currency code and exchange rate. GetFieldCollectionStructure creates the fields, and
' GetBookStructure puts them in a CLS_Template, adds the book metadata and passes both to the
' CLS_BookStructure constructor. Both shared builders catch any error, write it to the console and
' throw a new Exception that carries only the formatted message. GetDocumentId is the only
' instance member, and it defers to a data-layer object.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Namespace BusinessLayer.Interfaces


    ''' <summary>
    ''' Defines the configuration book for the Brarara link and the fields of its setup screen.
    ''' </summary>
    Public Class CLS_InterfaseBrararaBAL
        ''' <summary>
        ''' Holds the same text as the literals assigned to booKInfo.Name and Template.Description
        ''' in GetBookStructure. Editing only this constant does not change those values.
        ''' </summary>
        Public Const BookName As String = "InterfaseBrararaCfg"

        ''' <summary>
        ''' Fields are added in display order in a single column at X = 5. Coord_Y rises by 20 per
        ''' field (5, 25, 45, 65, 85) and TabIndex rises by 5 (0, 5, 10, 15, 20), so a new field
        ''' slotted between two others needs values in the gaps.
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection

            Try
                Dim FieldCollection As New CLS_Template_Field_Collection
                ' One variable is reused for every field. It gets a fresh instance with New before
                ' each later field, so settings made for one field, such as Width, never carry
                ' over to the next.
                Dim TemplateFields As New CLS_Template_Fields


                TemplateFields.Coord_X = 5
                TemplateFields.Coord_Y = 5
                TemplateFields.Description = "Cadena de conexión"
                TemplateFields.Documentation = "Cadena de conexión"
                TemplateFields.FieldName = "ConnectionString"
                TemplateFields.FieldType = "String"
                TemplateFields.isMandatory = True
                TemplateFields.Length = 1000
                TemplateFields.Letter = String.Empty
                TemplateFields.Read_Only = False
                TemplateFields.SectionType = "E"
                TemplateFields.TabIndex = 0
                ' Only the connection string field sets Width. The other four keep whatever
                ' CLS_Template_Fields starts them with.
                TemplateFields.Width = 300
                FieldCollection.Add(TemplateFields)

                TemplateFields = New CLS_Template_Fields
                TemplateFields.Coord_X = 5
                TemplateFields.Coord_Y = 25
                TemplateFields.Description = "Login"
                TemplateFields.Documentation = "Login"
                TemplateFields.FieldName = "LoginName"
                TemplateFields.FieldType = "String"
                TemplateFields.isMandatory = True
                TemplateFields.Length = 50
                TemplateFields.Letter = String.Empty
                TemplateFields.Read_Only = False
                TemplateFields.SectionType = "E"
                TemplateFields.TabIndex = 5
                FieldCollection.Add(TemplateFields)

                TemplateFields = New CLS_Template_Fields
                TemplateFields.Coord_X = 5
                TemplateFields.Coord_Y = 45
                TemplateFields.Description = "Password"
                TemplateFields.Documentation = "Password"
                TemplateFields.FieldName = "ConnectionPassword"
                ' This is the only field in the book whose FieldType is not "String".
                TemplateFields.FieldType = "Password"
                TemplateFields.isMandatory = True
                TemplateFields.Length = 50
                TemplateFields.Letter = "A"
                TemplateFields.Read_Only = False
                TemplateFields.SectionType = "E"
                TemplateFields.TabIndex = 10
                FieldCollection.Add(TemplateFields)

                TemplateFields = New CLS_Template_Fields
                TemplateFields.Coord_X = 5
                TemplateFields.Coord_Y = 65
                TemplateFields.Description = "Moneda"
                TemplateFields.Documentation = "Clave del Tipo de moneda"
                TemplateFields.FieldName = "CurrencyCode"
                TemplateFields.FieldType = "String"
                TemplateFields.isMandatory = True
                TemplateFields.Length = 50
                TemplateFields.Letter = "K"
                TemplateFields.Read_Only = False
                TemplateFields.SectionType = "E"
                TemplateFields.TabIndex = 15
                FieldCollection.Add(TemplateFields)

                TemplateFields = New CLS_Template_Fields
                TemplateFields.Coord_X = 5
                TemplateFields.Coord_Y = 85
                TemplateFields.Description = "Tipo Cambio"
                TemplateFields.Documentation = "Clave de Cambio"
                TemplateFields.FieldName = "ExchangeRate"
                TemplateFields.FieldType = "String"
                TemplateFields.isMandatory = True
                TemplateFields.Length = 50
                TemplateFields.Letter = "W"
                TemplateFields.Read_Only = False
                TemplateFields.SectionType = "E"
                TemplateFields.TabIndex = 20
                FieldCollection.Add(TemplateFields)

                Return FieldCollection

            Catch ex As Exception
                ' The new Exception gets only the message "Error " plus the original message.
                ' Callers therefore see a plain Exception without the original type or an inner
                ' exception.
                Dim e As String = String.Format("Error {0}", ex.Message)
                Console.WriteLine(e)
                Throw New Exception(e)
            End Try


        End Function

        ''' <summary>
        ''' AssemblyName is forwarded unchanged to CLS_BookStructure. The book starts with both
        ''' folio counters at 1 and in the active status.
        ''' </summary>
        Public Shared Function GetBookStructure(AssemblyName As String) As CLS_BookStructure

            Try

                Dim booKInfo As New CLS_BookInfo
                ' This local hides the class constant, so the name passed to CLS_BookStructure is
                ' "Brarara", not "InterfaseBrararaCfg".
                Dim BookName As String = "Brarara"
                booKInfo.ActualFolio = 1
                booKInfo.InitialFolio = 1
                ' Reads the global gUsuario at call time. If reading it fails, the error is caught
                ' below and rethrown as a plain Exception.
                booKInfo.LastUser = gUsuario.Login
                booKInfo.Name = "InterfaseBrararaCfg"
                booKInfo.Description = "Interfase Brarara"
                booKInfo.Status = CLS_BookInfo.eStatus.Activo

                Dim Template As New CLS_Template
                Template.Description = "InterfaseBrararaCfg"
                ' A failure inside GetFieldCollectionStructure arrives here already wrapped and is
                ' wrapped again. A message "x" thus reaches the caller as "Error Error x".
                Template.Fields = GetFieldCollectionStructure()

                Return New CLS_BookStructure(AssemblyName, booKInfo, BookName, Template)


            Catch ex As Exception
                Dim e As String = String.Format("Error {0}", ex.Message)
                Console.WriteLine(e)
                Throw New Exception(e)
            End Try


        End Function

        ''' <summary>
        ''' Creates a new DAO on every call and returns its GetDocumentId result as is, with no
        ''' check or caching.
        ''' </summary>
        Public Function GetDocumentId() As Integer
            Dim InterfaseBrararaDAO As New DataLayer.Interfaces.CLS_InterfaseBrararaDAO
            Return InterfaseBrararaDAO.GetDocumentId
        End Function

    End Class
End Namespace
