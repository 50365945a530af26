' Defines the field template and book definition for a second addenda kind, in the same shape as
' the other addenda classes. GetFieldCollectionStructure returns five field definitions: two
' hidden QR fields and three mandatory visible ones. GetBookStructure puts them in a CLS_Template
' and pairs it with a CLS_BookInfo that starts at folio 1 and is inactive. It returns the result
' as a CLS_BookStructure for the given assembly name. Errors in either method are printed and
' rethrown as a new Exception that keeps only the message text.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer.Addendas
Public Class CLS_AddendaComexBAL
    ''' <summary>
    ''' GetBookStructure repeats this text as a literal for the name and both descriptions, so the
    ''' four places must be changed together.
    ''' </summary>
    Public Const BookName As String = "eFact_AddendaComex"
    Public Const AddendaTypeCode As String = "Comex"
    Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
        Try
            Dim TemplateFields As New CLS_Template_Field_Collection
            Dim Field As CLS_Template_Fields

            With TemplateFields

                'QRCode
                Field = New CLS_Template_Fields
                ' The two hidden QR fields sit at Coord_X 305, a column apart from the visible
                ' fields at Coord_X 5. Both use TabIndex 0, outside the numbered tab sequence.
                Field.Coord_X = 305
                Field.Coord_Y = 5
                Field.Description = "Imagen del QRCode"
                Field.Documentation = "IMAGEN QRCode PARA ADDENDA COMEX"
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

                Field = New CLS_Template_Fields
                Field.Coord_X = 305
                Field.Coord_Y = 25
                Field.Description = "CADENA DE QRCode"
                Field.Documentation = "CADENA DE QRCode PARA ADDENDA COMEX"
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

                Field = New CLS_Template_Fields
                ' The visible fields start at (5,5) and step down by 20 on Coord_Y to 45. Their
                ' TabIndex runs 10, 15, 20.
                Field.Coord_X = 5
                Field.Coord_Y = 5
                Field.Description = "CFDI RELACIONADO"
                Field.Documentation = "CFDI RELACIONADO"
                Field.FieldName = "CfdIRelacionado"
                Field.FieldType = "Numero"
                Field.isMandatory = True
                Field.Length = 50
                Field.Letter = "A"
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 10
                ' Only the two relation fields set Width: 100 here and 300 for TipoRelacion. The
                ' other fields keep the class default.
                Field.Width = 100
                .Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 25
                ' The default of three characters fills the whole Length of 3 set below.
                Field.DefaultValue = "054"
                ' This field has the same Description as CfdIRelacionado, so only Documentation
                ' and FieldName tell the two apart.
                Field.Description = "CFDI RELACIONADO"
                Field.Documentation = "TIPO DE RELACION: NOTA DE CREDITO"
                Field.FieldName = "TipoRelacion"
                Field.FieldType = "Cadena"
                Field.isMandatory = True
                Field.Length = 3
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 15
                Field.Width = 300
                .Add(Field)

                'Folio
                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 45
                ' FolioComex starts with a fixed string default of five digits under Length 100,
                ' although its FieldType is Numero.
                Field.DefaultValue = "47162"
                Field.Description = "FOLIO" '20
                Field.Documentation = "FOLIO"
                Field.FieldName = "FolioComex"
                Field.FieldType = "Numero"
                Field.isMandatory = True
                Field.Length = 100
                Field.Letter = "A"
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 20
                .Add(Field)

            End With
            ' The five fields come back in the order they were added, and the hidden pair comes
            ' first.
            Return TemplateFields

        Catch ex As Exception
            Console.WriteLine(String.Format("No se pudo crear la estructura del libro. ({0})", ex.Message))
            Throw New Exception(String.Format("No se pudo crear la estructura del libro. ({0})", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' AssemblyName is passed unchecked to the CLS_BookStructure constructor. The folios start at 1
    ''' and the status is inactive, the same as in the other addenda classes.
    ''' </summary>
    Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Try
            Dim Name As String = "eFact_AddendaComex"

            Dim bookInfo As New eBook.EntityObjects.CLS_BookInfo
            bookInfo.ActualFolio = 1
            bookInfo.InitialFolio = 1
            ' If gUsuario is Nothing, reading Login throws here and the Catch below reports it.
            bookInfo.LastUser = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login
            bookInfo.Name = "eFact_AddendaComex"
            bookInfo.Description = "eFact_AddendaComex"
            bookInfo.Status = eBook.EntityObjects.CLS_BookInfo.eStatus.Inactivo

            '**** CREACION DEL TEMPLATE
            Dim TemplateInfo As New CLS_Template
            TemplateInfo.Description = "eFact_AddendaComex"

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
