' Builds the data-entry template and book definition for one invoice addenda.
' GetFieldCollectionStructure returns an ordered collection of field definitions. Each definition
' carries a screen position, label, help text, type string, mandatory and hidden flags, length,
' letter, read-only flag, section and tab order. GetBookStructure puts that collection into a
' CLS_Template and pairs it with a CLS_BookInfo whose folios start at 1 and whose status is
' inactive. It returns both inside a CLS_BookStructure tagged with the caller's assembly name. No
' state is kept between calls, and each call builds new objects.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer.Addendas
Public Class CLS_AddendaArcelorMittalBAL
    ''' <summary>
    ''' This is the same text that GetBookStructure writes literally as the book name, the book
    ''' description and the template description, so changing one place without the others leaves
    ''' them out of step.
    ''' </summary>
    Public Const BookName As String = "eFact_AddendaArcelorMittal"
    Public Const AddendaTypeCode As String = "ArcelorMittal"
    ''' <summary>
    ''' The collection keeps the order of the .Add calls, while TabIndex carries the tab sequence.
    ''' Any exception while filling or adding a field is printed and rethrown as a new Exception
    ''' that carries only the original message text.
    ''' </summary>
    Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
        Try
            Dim CLS_Template_Fields_Collection As New CLS_Template_Field_Collection
            Dim Field As CLS_Template_Fields

            With CLS_Template_Fields_Collection

                'SI TIENE VALOR LO PASA EN EL XML SI NO LO TOMAR EL QUE TIENE EN EL TEMPLATE

                Dim FieldCajas As New CLS_Template_Fields

                ' This field and QRCodeData below are both optional, hidden and on TabIndex 0, so
                ' they sit outside the numbered tab sequence that starts at 10.
                FieldCajas.Coord_X = 5
                FieldCajas.Coord_Y = 5
                FieldCajas.Description = "Imagen del QRCode"
                FieldCajas.Documentation = "CAJAS QUE INTEGRAN EL OVERPACKS O TARIMA "
                FieldCajas.FieldName = "QRCodeImage"
                FieldCajas.FieldType = "Numero"
                FieldCajas.isMandatory = False
                FieldCajas.Hide = True
                FieldCajas.Length = 50
                FieldCajas.Letter = "A"
                FieldCajas.Read_Only = False
                FieldCajas.SectionType = "E"
                FieldCajas.TabIndex = 0
                .Add(FieldCajas)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                ' QRCodeData shares position (5,25) with PurchaseOrder. From PurchaseOrder on,
                ' fields step down by 20 on Coord_Y: 25, 45, 65 and so on up to 185 for HechoPais.
                Field.Coord_Y = 25
                Field.Description = "CADENA DE QRCode"
                Field.Documentation = "PALLETS"
                Field.FieldName = "QRCodeData"
                Field.FieldType = "Numero"
                Field.isMandatory = False
                Field.Hide = True
                Field.Length = 50
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 0
                .Add(Field)

                'Número de Orden u Orden de Compra
                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 25
                ' PurchaseOrder is the only field here that sets DefaultValue, and it sets it to
                ' an empty string. Every other field keeps the class default.
                Field.DefaultValue = String.Empty
                Field.Description = "Número de Orden u Orden de Compra" '10
                Field.Documentation = "Número de orden u orden de compra. Revisar que esta sea la misma en el XML."
                Field.FieldName = "PurchaseOrder"
                Field.FieldType = "Cadena"
                Field.isMandatory = True
                Field.Hide = False
                Field.Length = 100
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"
                ' Visible fields run in steps of 5 from 10 to 60, with 35 and 40 unused, so a
                ' field can be inserted between two others without renumbering.
                Field.TabIndex = 10
                .Add(Field)

                'Dirección de entrega
                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 45
                ' From DeliveryAddress to the end, Hide is never assigned, so these fields keep
                ' whatever default CLS_Template_Fields gives it.
                Field.Description = "Dirección de entrega" '15
                Field.Documentation = "Revisar que dirección anterior sea la misma en el XML."
                Field.FieldName = "DeliveryAddress"
                Field.FieldType = "Cadena"
                Field.isMandatory = True
                Field.Length = 100
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 15
                .Add(Field)

                'imagen del QRCode
                'QRCode
                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 65
                Field.Description = "Imagen del QRCode"
                Field.Documentation = "IMAGEN QRCode"
                ' QRCodeImageAM is a separate field that is mandatory and typed Cadena. It is
                ' distinct from the hidden QRCodeImage at the top, which is optional and typed
                ' Numero.
                Field.FieldName = "QRCodeImageAM"
                Field.FieldType = "Cadena"
                Field.isMandatory = True
                Field.Length = 100
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 20
                .Add(Field)

                'MONEDA 
                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 85
                Field.Description = "MONEDA"
                Field.Documentation = "MONEDA"
                Field.FieldName = "moneda"
                Field.FieldType = "Numero"
                Field.isMandatory = True
                Field.Length = 100
                Field.Letter = "A"
                Field.Read_Only = False
                ' SectionType changes here from E to D. The first five fields use E and the
                ' remaining six, from moneda to HechoPais, use D.
                Field.SectionType = "D"
                Field.TabIndex = 25
                .Add(Field)

                'Numero del Pedimento
                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 105
                Field.Description = "Numero del Pedimento"
                Field.Documentation = "Numero del Pedimento"
                Field.FieldName = "NumPedimento"
                Field.FieldType = "Cadena"
                Field.isMandatory = True
                Field.Length = 100
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "D"
                Field.TabIndex = 30
                .Add(Field)


                'NombreArticulo
                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 125
                Field.Description = "Nombre Articulo"
                Field.Documentation = "NOMBRE ARTÍCULO"
                Field.FieldName = "NombreArticulo"
                Field.FieldType = "Cadena"
                Field.isMandatory = True
                Field.Length = 100
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "D"
                Field.TabIndex = 45
                .Add(Field)

                'codigoArticulo
                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 145
                Field.Description = "codigoArticulo"
                Field.Documentation = "codigoArticulo"
                Field.FieldName = "codigoArticulo"
                Field.FieldType = "Numero"
                Field.isMandatory = True
                Field.Length = 100
                Field.Letter = "A"
                Field.Read_Only = False
                Field.SectionType = "D"
                Field.TabIndex = 50
                .Add(Field)

                'cantidadArticulo
                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 165
                Field.Description = "cantidadArticulo"
                Field.Documentation = "cantidadArticulo"
                Field.FieldName = "cantidadArticulo"
                Field.FieldType = "Numero"
                Field.isMandatory = True
                ' cantidadArticulo is the only field with Length 10 and Letter N. Every other
                ' visible field uses Length 100.
                Field.Length = 10
                Field.Letter = "N"
                Field.Read_Only = False
                Field.SectionType = "D"
                Field.TabIndex = 55
                .Add(Field)

                'Hecho en pais
                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 185
                Field.Description = "Hecho en pais"
                Field.Documentation = "Hecho en pais"
                Field.FieldName = "HechoPais"
                Field.FieldType = "Numero"
                Field.isMandatory = True
                Field.Length = 100
                Field.Letter = "A"
                Field.Read_Only = False
                Field.SectionType = "D"
                Field.TabIndex = 60
                .Add(Field)


            End With

            ' All eleven fields are added before this return, so a failure partway through escapes
            ' to the Catch and no partial collection is handed back.
            Return CLS_Template_Fields_Collection
        Catch ex As Exception
            ' The message goes to the console and is then rethrown in a new Exception with the
            ' same wording, so callers get the text but not the original exception object or its
            ' type.
            Console.WriteLine(String.Format("No se pudo crear la estructura del libro. ({0})", ex.Message))
            Throw New Exception(String.Format("No se pudo crear la estructura del libro. ({0})", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' AssemblyName is passed straight to the CLS_BookStructure constructor without any check here,
    ''' so an empty or Nothing value reaches it unchanged.
    ''' </summary>
    Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Try
            Dim Name As String = "eFact_AddendaArcelorMittal"

            Dim bookInfo As New eBook.EntityObjects.CLS_BookInfo
            ' Both folio counters start at 1 and the status is Inactivo, so each new structure
            ' begins its numbering at 1 in the inactive state.
            bookInfo.ActualFolio = 1
            bookInfo.InitialFolio = 1
            ' The value is read from the global user object at call time. If gUsuario is Nothing,
            ' this line throws and the Catch below reports it.
            bookInfo.LastUser = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login
            bookInfo.Name = "eFact_AddendaArcelorMittal"
            bookInfo.Description = "eFact_AddendaArcelorMittal"
            bookInfo.Status = eBook.EntityObjects.CLS_BookInfo.eStatus.Inactivo

            '**** CREACION DEL TEMPLATE
            Dim TemplateInfo As New CLS_Template
            TemplateInfo.Description = "eFact_AddendaArcelorMittal"

            'Se llama la rutina local que regresa una colección con los campos
            TemplateInfo.Fields = GetFieldCollectionStructure()
            ' GetFieldCollectionStructure wraps its own errors, so a field failure is wrapped a
            ' second time here. The message then reads "No se pudo crear la estructura del libro.
            ' (No se pudo crear la estructura del libro. (original))".
            Return New CLS_BookStructure(AssemblyName, bookInfo, Name, TemplateInfo)

        Catch ex As Exception
            Console.WriteLine(String.Format("No se pudo crear la estructura del libro. ({0})", ex.Message))
            Throw New Exception(String.Format("No se pudo crear la estructura del libro. ({0})", ex.Message))
        End Try
    End Function

End Class
End Namespace
