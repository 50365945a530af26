' Builds the data-entry template and book definition for a third addenda kind.
' GetFieldCollectionStructure returns nine field definitions, all in SectionType E. Two of them
' are hidden QR fields on TabIndex 0, and seven are mandatory visible fields numbered 5 to 35 in
' steps of 5. GetBookStructure puts the fields in a CLS_Template and pairs it with a CLS_BookInfo
' starting at folio 1 and inactive. It returns them as a CLS_BookStructure for the given assembly
' name. Errors in either method are printed and rethrown with the message text only.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer.Addendas
Public Class CLS_AddendaWellarioBAL
    ''' <summary>
    ''' The same text appears as literals in GetBookStructure for the name and both descriptions, so
    ''' all of them must stay equal.
    ''' </summary>
    Public Const BookName As String = "eFact_AddendaWellario"
    Public Const AddendaTypeCode As String = "Wellario"
    Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
        Try
            Dim TemplateFields As New CLS_Template_Field_Collection
            Dim Field As CLS_Template_Fields

            With TemplateFields

                'QRCode
                Field = New CLS_Template_Fields
                ' The two hidden QR fields are optional, share TabIndex 0 and stay out of the
                ' numbered tab sequence.
                Field.Coord_X = 5
                Field.Coord_Y = 5
                Field.Description = "Imagen del QRCode"
                Field.Documentation = "Imagen del QRCode"
                Field.FieldName = "QRCodeImage"
                Field.FieldType = "Numero"
                Field.isMandatory = False
                Field.Hide = True
                Field.Length = 50
                Field.Letter = "A"
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 0
                .Add(Field)


                'Sello QRCode
                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                ' QRCodeData and FolioFiscal both sit at (5,25). From there, the fields step down
                ' by 20 on Coord_Y, from 25 to 145 for FacturaAnterior.
                Field.Coord_Y = 25
                Field.Description = "Cadena de QRCode"
                Field.Documentation = "Imagen del QRCode"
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


                'Folio Consecutivo
                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 25
                ' The five-character default fills FolioFiscal's Length of 5 exactly. With
                ' TabIndex 5, FolioFiscal is the first numbered field.
                Field.DefaultValue = "47162"
                Field.Description = "Folio Consecutivo"
                Field.Documentation = "Folio Consecutivo"
                Field.FieldName = "FolioFiscal"
                Field.FieldType = "Cadena"
                Field.isMandatory = True
                Field.Length = 5
                Field.Letter = String.Empty
                Field.Read_Only = True
                Field.SectionType = "E"
                Field.TabIndex = 5
                Field.Width = 170
                .Add(Field)


                'Tipo de Documento
                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 45
                ' FolioFiscal and TipoDocumento are the only read-only fields, and the only ones
                ' with a DefaultValue. Every other visible field starts without a default.
                Field.DefaultValue = "PROVEEDOR"
                Field.Description = "Tipo de Documento"
                Field.Documentation = "Es el tipo de documento"
                Field.FieldName = "TipoDocumento"
                Field.FieldType = "Cadena"
                Field.isMandatory = True
                Field.Length = 100
                Field.Letter = String.Empty
                Field.Read_Only = True
                Field.SectionType = "E"
                Field.TabIndex = 10
                ' Width 170 is set only on the Cadena fields. The two Numerador fields keep the
                ' class default.
                Field.Width = 170
                .Add(Field)

                'Numero de Proveedor
                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 65
                Field.Description = "Numero de Proveedor"
                Field.Documentation = "Numero de Proveedor"
                Field.FieldName = "NumeroProveedor"
                Field.FieldType = "Cadena"
                Field.isMandatory = True
                Field.Length = 100
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 15
                Field.Width = 170
                .Add(Field)

                'No. Factura Consignacion
                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 85
                Field.Description = "No. Factura Consignacion"
                Field.Documentation = "No. Factura Consignacion"
                Field.FieldName = "FacturaConsignacion"
                ' Numerador is a third FieldType string alongside Numero and Cadena and is stored
                ' unchanged. This field and FechaHoraConsignacion also use Length 50 instead of
                ' 100.
                Field.FieldType = "Numerador"
                Field.isMandatory = True
                Field.Length = 50
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 20
                .Add(Field)

                'Fecha y Hora de Consignacion
                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 105
                Field.Description = "Fecha y Hora de Consignacion"
                Field.Documentation = "Fecha y Hora de Consignacion"
                Field.FieldName = "FechaHoraConsignacion"
                Field.FieldType = "Numerador"
                Field.isMandatory = True
                Field.Length = 50
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 25
                .Add(Field)

                'Numero de Factura Consignacion
                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 125
                Field.Description = "Numero de Factura Consignacion"
                Field.Documentation = "Numero de Factura Consignacion"
                ' Anything that looks this field up by name must use this exact spelling,
                ' NumeroFacturaCosignacion.
                Field.FieldName = "NumeroFacturaCosignacion"
                Field.FieldType = "Cadena"
                Field.isMandatory = True
                Field.Length = 100
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 30
                Field.Width = 170
                .Add(Field)

                'Factura Anterior
                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 145
                Field.Description = "Factura Anterior"
                Field.Documentation = "Factura Anterior"
                Field.FieldName = "FacturaAnterior"
                Field.FieldType = "Cadena"
                Field.isMandatory = True
                Field.Length = 100
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 35
                Field.Width = 170
                .Add(Field)


            End With

            ' All nine fields are added before this return, so an exception partway through leaves
            ' no partial collection for callers.
            Return TemplateFields
        Catch ex As Exception
            ' Callers receive a new Exception that holds the original message text, not the
            ' original exception or its type.
            Console.WriteLine(String.Format("No se pudo crear la estructura del libro. ({0})", ex.Message))
            Throw New Exception(String.Format("No se pudo crear la estructura del libro. ({0})", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' AssemblyName goes unchecked into the CLS_BookStructure constructor, together with the book
    ''' info, the literal name and the filled template.
    ''' </summary>
    Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Try
            Dim Name As String = "eFact_AddendaWellario"

            Dim bookInfo As New eBook.EntityObjects.CLS_BookInfo
            bookInfo.ActualFolio = 1
            bookInfo.InitialFolio = 1
            ' The value comes from the global user object at call time. If gUsuario is Nothing,
            ' this line throws and the Catch below handles it.
            bookInfo.LastUser = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login
            bookInfo.Name = "eFact_AddendaWellario"
            bookInfo.Description = "eFact_AddendaWellario"
            bookInfo.Status = eBook.EntityObjects.CLS_BookInfo.eStatus.Inactivo

            '**** CREACION DEL TEMPLATE
            Dim TemplateInfo As New CLS_Template
            TemplateInfo.Description = "eFact_AddendaWellario"

            'Se llama la rutina local que regresa una colección con los campos
            TemplateInfo.Fields = GetFieldCollectionStructure()
            Return New CLS_BookStructure(AssemblyName, bookInfo, Name, TemplateInfo)

        Catch ex As Exception
            Console.WriteLine(String.Format("No se pudo crear la estructura del libro. ({0})", ex.Message))
            Throw New Exception(String.Format("No se pudo crear la estructura del libro. ({0})", ex.Message))
        End Try
    End Function

End Class
End Namespace
