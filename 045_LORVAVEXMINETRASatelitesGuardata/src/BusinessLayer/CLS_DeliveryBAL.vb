' Manages the delivery-address book: it reads delivery records, describes the book and its
' template, and links lookup help to the book. The lookups each create a fresh DAO and return its
' result, so the class keeps no state between calls. GetBookStructure builds the book header and a
' template whose fields come from GetFieldCollectionStructure. The field names 'RFC', 'Clave' and
' 'NombreSucursal' defined there are the strings VerifyClientHelpInFieldDelivery and
' GetDeliveryHelpConfiguration later look for or store. Both of those resolve the book through
' BookName, so they expect a book with that name to exist already.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer

    Public Class CLS_DeliveryBAL

#Region "Constantes"

        ''' <summary> Nombre del Libro</summary>
        Public Const BookName As String = "efact_DeliveryInfo"
        ''' <summary>
        ''' Assigned as the template version in GetBookStructure.
        ''' </summary>
        Public Const TemplateVersion As String = "3.6.6.8"

#End Region

        ''' <summary>
        ''' Nothing to initialise; every method builds its own data-access objects.
        ''' </summary>
        Public Sub New()
            'do nothing
        End Sub

        ''' <summary>
        ''' Each call creates a new DAO with no caching, so repeated calls go to the data layer
        ''' again.
        ''' </summary>
        Public Function GetDeliveryInfo(Id As Integer) As CLS_DeliveryInfo
            Dim DAO As New CLS_DeliveryDAO
            Return DAO.GetEntityObject(Id)
        End Function

        ''' <summary>
        ''' Looks up by the RFC and Clave pair, two of the mandatory fields in the template.
        ''' </summary>
        Public Function GetDeliveryInfo(RFC As String, Clave As String) As CLS_DeliveryInfo
            Dim DAO As New CLS_DeliveryDAO
            Return DAO.GetEntityObject(RFC, Clave)
        End Function

        ''' <summary>
        ''' The passed entity serves as the search criteria for the DAO, and its result list is
        ''' returned as is.
        ''' </summary>
        Public Function FindBy(DeliveryInfo As CLS_DeliveryInfo) As List(Of CLS_DeliveryInfo)
            Dim DAO As New CLS_DeliveryDAO
            Return DAO.FindBy(DeliveryInfo)
        End Function

        ''' <summary>
        ''' Sets the client help on the RFC field in section 'E' of this book's template.
        ''' </summary>
        Public Sub VerifyClientHelpInFieldDelivery()
            Try
                ' The client help Id is obtained before the book is read, so that help is fetched
                ' or created even if no RFC field is found.
                Dim ClientHelp As Integer = DefaultBooks.Client.GetOrCreateHelp()
                ' Requires a book named BookName; its TemplateId limits the field search to this
                ' book's template.
                Dim Book As CLS_BookInfo = (New CLS_Book()).GetBook(BookName)
                ' The criteria match the RFC field exactly as GetFieldCollectionStructure defines
                ' it: same FieldName and section 'E'.
                Dim FieldCollection As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields() With {
                    .FieldName = "RFC", .SectionType = CType("E", Char),
                    .TemplateId = Book.TemplateId})
                ' When no field matches, nothing changes. When several match, only the first is
                ' updated and saved.
                If FieldCollection IsNot Nothing AndAlso FieldCollection.Count > 0 Then
                    Dim ClientField As CLS_Template_Fields = FieldCollection(0)
                    ClientField.HelpId = ClientHelp
                    ClientField.Save()
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Defines eleven delivery fields, all TEXTO in section 'E' and stacked in one column at X
        ''' 5. Y starts at 5 and grows by 20, so the eleventh field, Pais, sits at 5 + 10 × 20 =
        ''' 205. TabIndex grows by 4, from 0 to 40.
        ''' </summary>
        Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
            Dim result As CLS_Template_Field_Collection
            Try
                Dim FC As New CLS_Template_Field_Collection
                Dim CampoEntrada As CLS_Template_Fields

                CampoEntrada = New CLS_Template_Fields
                ' Only the first three fields get BaseField values (1 to 3) and are mandatory; the
                ' address fields after them set no BaseField.
                CampoEntrada.BaseField = 1
                CampoEntrada.Coord_X = 5
                CampoEntrada.Coord_Y = 5
                CampoEntrada.Description = "RFC"
                CampoEntrada.Documentation = "En este campo se guarda el RFC de cliente de esta direccion de entrega de mercancia"
                ' This FieldName is the one VerifyClientHelpInFieldDelivery searches for, so
                ' renaming it breaks that lookup.
                CampoEntrada.FieldName = "RFC"
                CampoEntrada.FieldType = "TEXTO"
                CampoEntrada.isMandatory = True
                CampoEntrada.Length = 30
                CampoEntrada.Letter = ""
                CampoEntrada.Read_Only = False
                CampoEntrada.SectionType = "E"
                CampoEntrada.TabIndex = 0
                FC.Add(CampoEntrada)

                CampoEntrada = New CLS_Template_Fields
                CampoEntrada.BaseField = 2
                CampoEntrada.Coord_X = 5
                CampoEntrada.Coord_Y = 25
                CampoEntrada.Description = "Clave"
                CampoEntrada.Documentation = "En este campo se guarda la clave de esta información de entrega de mercancia."
                ' 'Clave' and, below, 'NombreSucursal' are the names GetDeliveryHelpConfiguration
                ' stores as the help's first and second fields.
                CampoEntrada.FieldName = "Clave"
                CampoEntrada.FieldType = "TEXTO"
                CampoEntrada.isMandatory = True
                CampoEntrada.Length = 50
                CampoEntrada.Letter = ""
                CampoEntrada.Read_Only = False
                CampoEntrada.SectionType = "E"
                CampoEntrada.TabIndex = 4
                FC.Add(CampoEntrada)

                CampoEntrada = New CLS_Template_Fields
                CampoEntrada.BaseField = 3
                CampoEntrada.Coord_X = 5
                CampoEntrada.Coord_Y = 45
                CampoEntrada.Description = "Nombre Sucursal"
                CampoEntrada.Documentation = "En este campo se guarda el nombre de la sucursal de entrega."
                CampoEntrada.FieldName = "NombreSucursal"
                CampoEntrada.FieldType = "TEXTO"
                CampoEntrada.isMandatory = True
                CampoEntrada.Length = 70
                CampoEntrada.Letter = ""
                CampoEntrada.Read_Only = False
                CampoEntrada.SectionType = "E"
                CampoEntrada.TabIndex = 8
                ' Only this field sets an explicit Width.
                CampoEntrada.Width = 300
                FC.Add(CampoEntrada)

                ' A new instance for each field keeps every collection entry distinct, even though
                ' the same variable is reused.
                CampoEntrada = New CLS_Template_Fields
                CampoEntrada.Coord_X = 5
                CampoEntrada.Coord_Y = 65
                CampoEntrada.Description = "Calle"
                CampoEntrada.Documentation = "En este campo se guarda la calle de la dirección de entrega."
                CampoEntrada.FieldName = "Calle"
                CampoEntrada.FieldType = "TEXTO"
                CampoEntrada.isMandatory = False
                CampoEntrada.Length = 100
                CampoEntrada.Letter = ""
                CampoEntrada.Read_Only = False
                CampoEntrada.SectionType = "E"
                CampoEntrada.TabIndex = 12
                FC.Add(CampoEntrada)

                CampoEntrada = New CLS_Template_Fields
                CampoEntrada.Coord_X = 5
                CampoEntrada.Coord_Y = 85
                CampoEntrada.Description = "No. Exterior"
                CampoEntrada.Documentation = "En este campo se guarda el numero exterior de la dirección de entrega."
                CampoEntrada.FieldName = "NumeroExterior"
                CampoEntrada.FieldType = "TEXTO"
                CampoEntrada.isMandatory = False
                CampoEntrada.Length = 50
                CampoEntrada.Letter = ""
                CampoEntrada.Read_Only = False
                CampoEntrada.SectionType = "E"
                CampoEntrada.TabIndex = 16
                FC.Add(CampoEntrada)

                CampoEntrada = New CLS_Template_Fields
                CampoEntrada.Coord_X = 5
                CampoEntrada.Coord_Y = 105
                CampoEntrada.Description = "No. Interior"
                CampoEntrada.Documentation = "En este campo se guarda el numero interior de la dirección de entrega."
                CampoEntrada.FieldName = "NumeroInterior"
                CampoEntrada.FieldType = "TEXTO"
                CampoEntrada.isMandatory = False
                CampoEntrada.Length = 50
                CampoEntrada.Letter = ""
                CampoEntrada.Read_Only = False
                CampoEntrada.SectionType = "E"
                CampoEntrada.TabIndex = 20
                FC.Add(CampoEntrada)

                CampoEntrada = New CLS_Template_Fields
                CampoEntrada.Coord_X = 5
                CampoEntrada.Coord_Y = 125
                CampoEntrada.Description = "Colonia"
                CampoEntrada.Documentation = "En este campo se guarda la colonia de la dirección de entrega."
                CampoEntrada.FieldName = "Colonia"
                CampoEntrada.FieldType = "TEXTO"
                CampoEntrada.isMandatory = False
                CampoEntrada.Length = 100
                CampoEntrada.Letter = ""
                CampoEntrada.Read_Only = False
                CampoEntrada.SectionType = "E"
                CampoEntrada.TabIndex = 24
                FC.Add(CampoEntrada)

                CampoEntrada = New CLS_Template_Fields
                CampoEntrada.Coord_X = 5
                CampoEntrada.Coord_Y = 145
                CampoEntrada.Description = "Codigo Postal"
                CampoEntrada.Documentation = "En este campo se guarda el codigo postal de la dirección de entrega."
                CampoEntrada.FieldName = "CodigoPostal"
                CampoEntrada.FieldType = "TEXTO"
                CampoEntrada.isMandatory = False
                CampoEntrada.Length = 10
                CampoEntrada.Letter = ""
                CampoEntrada.Read_Only = False
                CampoEntrada.SectionType = "E"
                CampoEntrada.TabIndex = 28
                FC.Add(CampoEntrada)

                CampoEntrada = New CLS_Template_Fields
                CampoEntrada.Coord_X = 5
                CampoEntrada.Coord_Y = 165
                CampoEntrada.Description = "Ciudad"
                CampoEntrada.Documentation = "En este campo se guarda la ciudad de la dirección de entrega."
                CampoEntrada.FieldName = "Ciudad"
                CampoEntrada.FieldType = "TEXTO"
                CampoEntrada.isMandatory = False
                CampoEntrada.Length = 100
                CampoEntrada.Letter = ""
                CampoEntrada.Read_Only = False
                CampoEntrada.SectionType = "E"
                CampoEntrada.TabIndex = 32
                FC.Add(CampoEntrada)

                CampoEntrada = New CLS_Template_Fields
                CampoEntrada.Coord_X = 5
                CampoEntrada.Coord_Y = 185
                CampoEntrada.Description = "Estado"
                CampoEntrada.Documentation = "En este campo se guarda el estado de la dirección de entrega."
                CampoEntrada.FieldName = "Estado"
                CampoEntrada.FieldType = "TEXTO"
                CampoEntrada.isMandatory = False
                CampoEntrada.Length = 100
                CampoEntrada.Letter = ""
                CampoEntrada.Read_Only = False
                CampoEntrada.SectionType = "E"
                CampoEntrada.TabIndex = 36
                FC.Add(CampoEntrada)

                CampoEntrada = New CLS_Template_Fields
                CampoEntrada.Coord_X = 5
                CampoEntrada.Coord_Y = 205
                CampoEntrada.Description = "Pais"
                CampoEntrada.Documentation = "En este campo se guarda el pais de la dirección de entrega."
                CampoEntrada.FieldName = "Pais"
                CampoEntrada.FieldType = "TEXTO"
                CampoEntrada.isMandatory = False
                CampoEntrada.Length = 50
                CampoEntrada.Letter = ""
                CampoEntrada.Read_Only = False
                CampoEntrada.SectionType = "E"
                CampoEntrada.TabIndex = 40
                FC.Add(CampoEntrada)

                result = FC
            Catch ex As Exception
                ' The message is written to the console and then rethrown as a new Exception
                ' carrying only that text.
                Dim ErrMsg As String = $"CLS_DeliveryBAL.GetFieldCollection: {ex.Message}"
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' AssemblyName is only forwarded to the CLS_BookStructure constructor.
        ''' </summary>
        Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Dim result As CLS_BookStructure
            Try
                Dim BookDescription As String = "Book para almacenar la información de direcciones de entrega para los clientes."
                Dim BookInfo As New CLS_BookInfo

                'Seccion Encabezado
                With BookInfo
                    ' Folio numbering for a new book starts at 1.
                    .ActualFolio = 1
                    .InitialFolio = 1
                    ' Takes the login from the global gUsuario, which must be set before this
                    ' runs.
                    .LastUser = gUsuario.Login
                    .Name = BookName
                    .Description = "Direcciones de entrega"
                    .Status = CLS_BookInfo.eStatus.Activo
                End With
                Dim Template As New CLS_Template()
                ' The template reuses BookName as its description and gets a freshly built field
                ' collection on each call.
                Template.Description = BookName
                Template.Fields = GetFieldCollectionStructure()
                Template.Version = TemplateVersion
                result = New CLS_BookStructure(AssemblyName, BookInfo, BookDescription, Template)
            Catch ex As Exception
                Dim ErrMsg As String = $"CLS_DeliveryBAL.GetBookStructure: {ex.Message}"
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Funcion que valida y obtiene la configuracion de la ayuda predeterminada del libro de Delivery
        ''' </summary>
        ''' <returns> Id de la ayuda</returns>
        Public Shared Function GetDeliveryHelpConfiguration() As Integer
            ' Id stays 0 unless a help is found or saved, so 0 is the result when the book has no
            ' positive Id.
            Dim result, Id As Integer
            Try
                ' Requires GetBook to return an object, since its Id is read right away.
                Dim Book As CLS_BookInfo = (New CLS_Book()).GetBook(BookName)
                If Book.Id > 0 Then
                    Dim DAH As New CLS_HELP
                    Dim CEstructura As New CLS_TabEstInfo

                    ' The description 'AYUDA-ENTREGARMERCA' is the search key. When nothing
                    ' matches, the same object, still holding that description, becomes the record
                    ' saved below.
                    CEstructura.Description = "AYUDA-" & "ENTREGARMERCA"
                    Dim CH As List(Of CLS_TabEstInfo) = DAH.FindBy(CEstructura)
                    If Not CH Is Nothing AndAlso CH.Count > 0 Then
                        ' When several helps match, the first one's Id is used.
                        Id = CH(0).Id
                    Else
                        CEstructura.Field1 = "Clave"
                        CEstructura.Field2 = "NombreSucursal"
                        ' The code embeds the book Id; for example, book Id 12 gives 'AF4-12'.
                        CEstructura.Code = $"AF4-{Book.Id.ToString()}"
                        CEstructura.Header1 = "Clave"
                        CEstructura.Header2 = "Sucursal"
                        ' Points the help at this book's header table, with Clave and
                        ' NombreSucursal as its two fields under the headers Clave and Sucursal.
                        CEstructura.TableName = Book.HeaderTableName
                        ' The Id returned by Save becomes the result.
                        Id = DAH.Save(CEstructura)
                    End If
                End If
                result = Id
            Catch ex As Exception
                Throw ex
            End Try
            Return result
        End Function

    End Class
End Namespace
