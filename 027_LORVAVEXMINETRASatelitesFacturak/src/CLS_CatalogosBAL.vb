' Supplies the payment-form and payment-method catalogs as tables and defines the eBook structure
' each catalog is stored in. The table getters create a fresh CLS_CatalogosDAO on each call and
' pass its result through. The two structure builders produce the same two-field template (Clave
' and Descripción), stamped with TemplateVersion and the logged-in global user; they differ only
' in book name and description. The book names used here are the same literals the DAO passes when
' resolving each book's physical table.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.BusinessComponents
Imports VB = Microsoft.VisualBasic

Public Class CLS_CatalogosBAL

    ''' <summary>
    ''' Replaced on every getter call, so it only holds the most recently created DAO; nothing else
    ''' in the class reads it.
    ''' </summary>
    Private dao As CLS_CatalogosDAO

    ''' <summary>
    ''' Returns every row of the header table registered for the eFact_FormaPago book.
    ''' </summary>
    Public Function GetFormasPagoTable() As DataTable
        Try
            dao = New CLS_CatalogosDAO
            Return dao.GetFormasPagoTable()
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns every row of the header table registered for the eFact_MetodoPago book.
    ''' </summary>
    Public Function GetMetodosPagoTable() As DataTable
        Try
            dao = New CLS_CatalogosDAO
            Return dao.GetMetodosPagoTable
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#Region "eBook Related"
    ''' <summary>
    ''' These constants equal the literal book names used in the builders below and in
    ''' CLS_CatalogosDAO; TemplateVersion is written into every template built here.
    ''' </summary>
    Public Const BookNameFormasPago = "eFact_FormaPago"
    Public Const BookNameMetodosPago = "eFact_MetodoPago"
    Public Const TemplateVersion = "3.6.6.8"

    ''' <summary>
    ''' Builds an open book whose folio counter starts and currently stands at 1. LastUser comes
    ''' from the global user's Login, while the structure's owner argument is My.User.Name.
    ''' </summary>
    Public Function GetFormaPagoBookStructure() As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Try

            ' The book name also serves as its description here, unlike the payment-method book.
            Dim bookName As String = "eFact_FormaPago"
            Dim bookInfo = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo

            bookInfo.ActualFolio = 1
            bookInfo.InitialFolio = 1
            bookInfo.LastUser = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login
            bookInfo.Name = bookName
            bookInfo.Description = bookName
            bookInfo.Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Open

            'Estructura de campos
            Dim fields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection

            ' Field 0, Clave: a mandatory alphanumeric value of up to 20 characters, placed at the
            ' top (Y 0) and first in tab order.
            Dim field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            field.BaseField = 0
            field.Coord_X = 0
            field.Coord_Y = 0
            field.Description = "Clave"
            field.Documentation = "Clave específica del catalogo" 'Ayuda de usuario
            field.FieldName = "Clave"
            field.FieldType = "alfanumerico"
            field.isMandatory = True
            field.Length = 20
            field.Letter = String.Empty
            field.Read_Only = False
            field.SectionType = "E"c
            field.TabIndex = 0
            field.Width = 112
            fields.Add(field)

            ' Field 1, Descripción: mandatory text of up to 500 characters, 20 units below Clave
            ' and 400 wide. Tab index 5 puts it after Clave's 0 in tab order.
            field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            field.BaseField = 1
            field.Coord_X = 0
            field.Coord_Y = 20
            field.Description = "Descripción"
            field.Documentation = "Descripción catalogada de la clave" 'Ayuda de usuario
            field.FieldName = "Descripción"
            field.FieldType = "texto"
            field.isMandatory = True
            field.Length = 500
            field.Letter = String.Empty
            field.Read_Only = False
            field.SectionType = "E"c
            field.TabIndex = 5
            field.Width = 400
            fields.Add(field)

            'Se crea la plantilla del libro
            Dim tmpl = New CoreFoundation.eBook.BusinessLayer.CLS_Template
            ' The template is described by the book name and tied to the field collection built
            ' above.
            tmpl.Description = bookInfo.Name
            tmpl.Fields = fields
            tmpl.Version = TemplateVersion

            Return New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(My.User.Name, bookInfo, bookName, tmpl)
        Catch ex As Exception
            ' Any failure, such as gUsuario being Nothing, is logged to the console and rethrown
            ' with only its message text.
            Dim fullmsg As String = "Error al generar la plantilla : " & ex.Message
            Console.WriteLine(fullmsg)
            Throw New Exception(fullmsg)
        End Try
    End Function

    ''' <summary>
    ''' Same field layout as GetFormaPagoBookStructure; only the book name and description differ,
    ''' so a field change made in one builder has to be repeated in the other to keep the catalogs
    ''' alike.
    ''' </summary>
    Public Function GetMetodoPagoBookStructure() As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Try

            Dim bookName As String = "eFact_MetodoPago"
            Dim bookInfo = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo

            bookInfo.ActualFolio = 1
            bookInfo.InitialFolio = 1
            bookInfo.LastUser = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login
            bookInfo.Name = bookName
            bookInfo.Description = "Catalogo de medoto de pago del SAT"
            bookInfo.Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Open

            'Estructura de campos
            Dim fields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection

            Dim field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            field.BaseField = 0
            field.Coord_X = 0
            field.Coord_Y = 0
            field.Description = "Clave"
            field.Documentation = "Clave específica del catalogo" 'Ayuda de usuario
            field.FieldName = "Clave"
            field.FieldType = "alfanumerico"
            field.isMandatory = True
            field.Length = 20
            field.Letter = String.Empty
            field.Read_Only = False
            field.SectionType = "E"c
            field.TabIndex = 0
            field.Width = 112
            fields.Add(field)

            field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            field.BaseField = 1
            field.Coord_X = 0
            field.Coord_Y = 20
            field.Description = "Descripción"
            field.Documentation = "Descripción catalogada de la clave" 'Ayuda de usuario
            field.FieldName = "Descripción"
            field.FieldType = "texto"
            field.isMandatory = True
            field.Length = 500
            field.Letter = String.Empty
            field.Read_Only = False
            field.SectionType = "E"c
            field.TabIndex = 5
            field.Width = 400
            fields.Add(field)

            'Se crea la plantilla del libro
            Dim tmpl = New CoreFoundation.eBook.BusinessLayer.CLS_Template
            tmpl.Description = bookInfo.Name
            tmpl.Fields = fields
            tmpl.Version = TemplateVersion

            Return New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(My.User.Name, bookInfo, bookName, tmpl)
        Catch ex As Exception
            Dim fullmsg As String = "Error al generar la plantilla : " & ex.Message
            Console.WriteLine(fullmsg)
            Throw New Exception(fullmsg)
        End Try
    End Function
#End Region

End Class
