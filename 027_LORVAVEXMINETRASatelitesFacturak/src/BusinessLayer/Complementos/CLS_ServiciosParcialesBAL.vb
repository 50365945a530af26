' Defines the "Servicios Parciales" book for the Facturak module and passes lookups of its records
' through to a data-access object. The class keeps one DAO, created in the constructor, and
' GetComplementoByOperationId only forwards its arguments to it. GetBookStructure builds a book
' record and a template and wraps both in a CLS_BookStructure for the caller's assembly. The
' template's field list comes from CreateTemplateFields. The book name is read from the DAO's
' shared BookName, and the version is read from the CoreFoundation resources. Failures in either
' builder are rethrown as a plain Exception whose message keeps the original text.
Imports LORVAVEX.MINETRA.Satelites.VirtualDataTables

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos


Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BookDictionary
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.BusinessLayer


Namespace BusinessLayer.Complementos
Public Class CLS_ServiciosParcialesBAL

#Region "DAOs"
    ''' <summary>
    ''' The DAO is set once in Sub New and never replaced, so every lookup made by one instance uses
    ''' the same object.
    ''' </summary>
    Private ep As CLS_ServiciosPacialesDAO
#End Region


#Region "Declaraciones"
    ''' <summary>
    ''' This is read from the resources when the instance is created and copied into the template's
    ''' Version, so each book structure carries the library's book version and no value of its own.
    ''' </summary>
    Private version As String = CoreFoundation.Properties.Resources.BookVersion
    ''' <summary>
    ''' The shared property and the instance field _bookName both return the DAO's BookName, so the
    ''' book record, the template description and outside callers all use the same name.
    ''' </summary>
    Public Shared ReadOnly Property BookName As String
        Get
            Return CLS_ServiciosPacialesDAO.BookName
        End Get
    End Property
    Private _bookName As String = CLS_ServiciosPacialesDAO.BookName
#End Region

#Region "Contructor"

    ''' <summary>
    ''' Creating the DAO here means GetComplementoByOperationId can be called straight after
    ''' construction with no other setup step.
    ''' </summary>
    Sub New()
        ep = New CLS_ServiciosPacialesDAO()
    End Sub

#End Region


    ''' <summary>
    ''' This returns the DAO's list as it comes, without checking the ids or changing the list.
    ''' Anything this layer must enforce on the results has to be added here.
    ''' </summary>
    Public Function GetComplementoByOperationId(ByVal OperationBookId As Integer, ByVal OperationId As Integer) As List(Of CLS_ServiciosParcialesInfo)
        Return ep.GetComplementoByOperationId(OperationBookId, OperationId)
    End Function


#Region "Funciones Generales"


    ''' <summary>
    ''' This builds the structure in a fixed order. It fills the book record, then builds the
    ''' template, whose fields come from CreateTemplateFields, then wraps both with AssemblyName. If
    ''' a step throws, the catch wraps the error and the method does not return Nothing.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure

        Dim _Book As CoreFoundation.eBook.EntityObjects.CLS_BookInfo
        Dim _Template As CoreFoundation.eBook.BusinessLayer.CLS_Template
        Dim _BookStructure As CLS_BookStructure = Nothing

        Try

            _Book = New CoreFoundation.eBook.EntityObjects.CLS_BookInfo

            With _Book
                ' This text is the same as the title passed to CLS_BookStructure below, so
                ' changing one without the other gives the book two different labels.
                .Description = "Servicios Parciales"
                .ModuleName = ModuleInformation.Facturak
                .IsForModule = True
                .Name = _bookName
            End With

            _Template = New CoreFoundation.eBook.BusinessLayer.CLS_Template

            With _Template
                .Description = _bookName
                .Fields = CreateTemplateFields()
                .Version = version
            End With


            _BookStructure = New CLS_BookStructure(AssemblyName, _Book, "Servicios Parciales", _Template)

        Catch ex As Exception
            ' The original exception is kept as InnerException, and the new message starts with a
            ' fixed prefix. Errors from CreateTemplateFields arrive here already rewrapped once.
            Throw New Exception(String.Format("Error al generar la Estructura del Libro. {0}", ex.Message), ex)
        End Try

        Return _BookStructure

    End Function

    ''' <summary>
    ''' This builds a new collection on every call with 14 fields in a fixed order. Six of them are
    ''' mandatory: FechaPago, FechaCobro, ClaveDePagoEImporte, SaldoAnterior, ImportePagadoEnElMonto
    ''' and SaldoInsoluto. Every field uses section "E" and an empty Letter. All amounts and dates
    ''' are typed "string". Only XMLEsAlmacenadoEnLaDB and EstatusDeOperacion are "integer".
    ''' </summary>
    Private Function CreateTemplateFields() As CLS_Template_Field_Collection
        Dim _Template_Field As CLS_Template_Fields
        Dim _Template_Field_Collection As CLS_Template_Field_Collection

        Try
            _Template_Field_Collection = New CLS_Template_Field_Collection
            _Template_Field = New CLS_Template_Fields


            'FechaPago
            _Template_Field = New CLS_Template_Fields

            ' The visible fields sit in one column at X = 5, and each one is 20 units below the
            ' last, starting at Y = 20. For example, SaldoAnterior is the ninth field, so its Y is
            ' 20 + 8 × 20 = 180. A new visible field needs its own Y and TabIndex to keep this
            ' stacking.
            _Template_Field.Coord_X = 5
            _Template_Field.Coord_Y = 20
            _Template_Field.Description = "FechaPago"
            _Template_Field.FieldName = "FechaPago"
            _Template_Field.FieldType = "string"
            _Template_Field.Hide = False
            _Template_Field.Length = 50
            _Template_Field.isMandatory = True
            _Template_Field.Letter = String.Empty
            ' FechaPago is read-only and takes its value from DefaultValue, so the user cannot
            ' edit it, while FechaCobro below is editable.
            _Template_Field.Read_Only = True
            _Template_Field.SectionType = "E"c
            _Template_Field.TabIndex = 1
            _Template_Field.Width = 112
            ' This is stored as the literal text "(System.DateTime.Now)". No date is computed
            ' here, so the current time is applied wherever the template's defaults are read.
            _Template_Field.DefaultValue = "(System.DateTime.Now)"
            _Template_Field.Documentation = "Fecha y hora del sistema cuando se registra por primera vez."


            _Template_Field_Collection.Add(_Template_Field)


            'FechaCobro
            _Template_Field = New CLS_Template_Fields

            _Template_Field.Coord_X = 5
            _Template_Field.Coord_Y = 40
            _Template_Field.Description = "FechaCobro"
            _Template_Field.Documentation = "Fecha y hora del sistema cuando se cobro el pago hecho."
            _Template_Field.FieldName = "FechaCobro"
            _Template_Field.FieldType = "string"
            _Template_Field.Hide = False
            ' FechaCobro allows 40 characters, while FechaPago allows 50, even though both hold a
            ' date and time as a string.
            _Template_Field.Length = 40
            _Template_Field.isMandatory = True
            _Template_Field.Letter = String.Empty
            _Template_Field.Read_Only = False
            _Template_Field.SectionType = "E"c
            _Template_Field.TabIndex = 2
            _Template_Field.Width = 112
            _Template_Field_Collection.Add(_Template_Field)


            _Template_Field = New CLS_Template_Fields

            _Template_Field.Coord_X = 5
            _Template_Field.Coord_Y = 60
            _Template_Field.Description = "ClaveDePagoEImporte"
            _Template_Field.Documentation = "Forma de pago utilizada para realizar el pago dado al Operador."
            _Template_Field.FieldName = "ClaveDePagoEImporte"
            _Template_Field.FieldType = "string"
            _Template_Field.Hide = False
            ' This is the widest visible field, at 150 characters, because it holds the payment
            ' form together with the amount in one string.
            _Template_Field.Length = 150
            _Template_Field.isMandatory = True
            _Template_Field.Letter = String.Empty
            _Template_Field.Read_Only = False
            _Template_Field.SectionType = "E"c
            _Template_Field.TabIndex = 3
            _Template_Field.Width = 112
            _Template_Field_Collection.Add(_Template_Field)


            _Template_Field = New CLS_Template_Fields

            _Template_Field.Coord_X = 5
            _Template_Field.Coord_Y = 80
            _Template_Field.Description = "BancoDeOrigen"
            _Template_Field.Documentation = "Banco en el que se realizo el pago dentro del territorio mexicano."
            _Template_Field.FieldName = "BancoDeOrigen"
            _Template_Field.FieldType = "string"
            _Template_Field.Hide = False
            _Template_Field.Length = 55
            ' From here down to IVATrasladadoPagado the fields are optional, so a record can be
            ' saved with no bank, account, RFC, exchange rate or VAT data.
            _Template_Field.isMandatory = False
            _Template_Field.Letter = String.Empty
            _Template_Field.Read_Only = False
            _Template_Field.SectionType = "E"c
            _Template_Field.TabIndex = 4
            _Template_Field.Width = 112
            _Template_Field_Collection.Add(_Template_Field)

            _Template_Field = New CLS_Template_Fields

            _Template_Field.Coord_X = 5
            _Template_Field.Coord_Y = 100
            _Template_Field.Description = "NumeroDeCuentaDeOrigen"
            _Template_Field.Documentation = "Número de la cuenta del Banco de donde se hizo el pago."
            _Template_Field.FieldName = "NumeroDeCuentaDeOrigen"
            _Template_Field.FieldType = "string"
            _Template_Field.Hide = False
            _Template_Field.Length = 55
            _Template_Field.isMandatory = False
            _Template_Field.Letter = String.Empty
            _Template_Field.Read_Only = False
            _Template_Field.SectionType = "E"c
            _Template_Field.TabIndex = 5
            _Template_Field.Width = 112
            _Template_Field_Collection.Add(_Template_Field)


            _Template_Field = New CLS_Template_Fields


            _Template_Field.Coord_X = 5
            _Template_Field.Coord_Y = 120
            _Template_Field.Description = "RFCCuentaDestino"
            _Template_Field.Documentation = "RFC de la cuenta donde ayan recibido el pago."
            _Template_Field.FieldName = "RFCCuentaDestino"
            _Template_Field.FieldType = "string"
            _Template_Field.Hide = False
            _Template_Field.Length = 100
            _Template_Field.isMandatory = False
            _Template_Field.Letter = String.Empty
            _Template_Field.Read_Only = False
            _Template_Field.SectionType = "E"c
            _Template_Field.TabIndex = 6
            _Template_Field.Width = 112
            _Template_Field_Collection.Add(_Template_Field)


            _Template_Field = New CLS_Template_Fields

            _Template_Field.Coord_X = 5
            _Template_Field.Coord_Y = 140
            _Template_Field.Description = "TipoCambioDelPago"
            _Template_Field.Documentation = "Tipo de cambio a utilizar sobre el pago en la fecha determinada."
            _Template_Field.FieldName = "TipoCambioDelPago"
            _Template_Field.FieldType = "string"
            _Template_Field.Hide = False
            _Template_Field.Length = 100
            _Template_Field.isMandatory = False
            _Template_Field.Letter = String.Empty
            _Template_Field.Read_Only = False
            _Template_Field.SectionType = "E"c
            _Template_Field.TabIndex = 7
            _Template_Field.Width = 112
            _Template_Field_Collection.Add(_Template_Field)


            _Template_Field = New CLS_Template_Fields

            _Template_Field.Coord_X = 5
            _Template_Field.Coord_Y = 160
            _Template_Field.Description = "IVATrasladadoPagado"
            _Template_Field.Documentation = "Suma de los importes desglosados de IVA trasladado pagado en el Periodo."
            _Template_Field.FieldName = "IVATrasladadoPagado"
            _Template_Field.FieldType = "string"
            _Template_Field.Hide = False
            _Template_Field.Length = 100
            _Template_Field.isMandatory = False
            _Template_Field.Letter = String.Empty
            _Template_Field.Read_Only = False
            _Template_Field.SectionType = "E"c
            _Template_Field.TabIndex = 8
            _Template_Field.Width = 112
            _Template_Field_Collection.Add(_Template_Field)


            _Template_Field = New CLS_Template_Fields

            _Template_Field.Coord_X = 5
            _Template_Field.Coord_Y = 180
            _Template_Field.Description = "SaldoAnterior"
            ' SaldoAnterior, ImportePagadoEnElMonto and SaldoInsoluto are the three mandatory
            ' balance fields. They are all stored as 100-character strings, so this template does
            ' no numeric checking between them.
            _Template_Field.Documentation = "Es el saldo a pagar del documento DoctoRelacionado en el pago anterior al pago actual."
            _Template_Field.FieldName = "SaldoAnterior"
            _Template_Field.FieldType = "string"
            _Template_Field.Hide = False
            _Template_Field.Length = 100
            _Template_Field.isMandatory = True
            _Template_Field.Letter = String.Empty
            _Template_Field.Read_Only = False
            _Template_Field.SectionType = "E"c
            _Template_Field.TabIndex = 9
            _Template_Field.Width = 112
            _Template_Field_Collection.Add(_Template_Field)

            _Template_Field = New CLS_Template_Fields

            _Template_Field.Coord_X = 5
            _Template_Field.Coord_Y = 200
            _Template_Field.Description = "ImportePagadoEnElMonto"
            _Template_Field.Documentation = "Importe a tomar en cuenta para el pago del documento DoctoRelacionado."
            _Template_Field.FieldName = "ImportePagadoEnElMonto"
            _Template_Field.FieldType = "string"
            _Template_Field.Hide = False
            _Template_Field.Length = 100
            _Template_Field.isMandatory = True
            _Template_Field.Letter = String.Empty
            _Template_Field.Read_Only = False
            _Template_Field.SectionType = "E"c
            _Template_Field.TabIndex = 10
            _Template_Field.Width = 112
            _Template_Field_Collection.Add(_Template_Field)


            _Template_Field = New CLS_Template_Fields

            _Template_Field.Coord_X = 5
            _Template_Field.Coord_Y = 220
            _Template_Field.Description = "SaldoInsoluto"
            _Template_Field.Documentation = "Saldo del documento DoctoRelacionado."
            _Template_Field.FieldName = "SaldoInsoluto"
            _Template_Field.FieldType = "string"
            _Template_Field.Hide = False
            _Template_Field.Length = 100
            _Template_Field.isMandatory = True
            _Template_Field.Letter = String.Empty
            _Template_Field.Read_Only = False
            _Template_Field.SectionType = "E"c
            _Template_Field.TabIndex = 11
            _Template_Field.Width = 112
            _Template_Field_Collection.Add(_Template_Field)


            _Template_Field = New CLS_Template_Fields

            _Template_Field.Coord_X = 5
            _Template_Field.Coord_Y = 220
            _Template_Field.Description = "XML"
            _Template_Field.Documentation = "Aquí se almacena el XML. Usado para poder hacer búsquedas masivas y hacer re-imprimibles los CFDIs hechos a través del sistema. (PENDIENTE que se descifre como se usa)."
            _Template_Field.FieldName = "XML"
            _Template_Field.FieldType = "string"
            ' XML is hidden and read-only, so it never shows as an input. No Length is set for it,
            ' so its size limit is whatever CLS_Template_Fields gives by default.
            _Template_Field.Hide = True
            _Template_Field.isMandatory = False
            _Template_Field.Letter = String.Empty
            _Template_Field.Read_Only = True
            _Template_Field.SectionType = "E"c
            _Template_Field.TabIndex = 11
            _Template_Field.Width = 112
            _Template_Field_Collection.Add(_Template_Field)


            _Template_Field = New CLS_Template_Fields

            ' The two integer fields that follow are hidden and sit in a second column at X = 50,
            ' at Y = 240 and 260. They use TabIndex 15 and 20, which puts them after the visible
            ' fields.
            _Template_Field.Coord_X = 50
            _Template_Field.Coord_Y = 240
            _Template_Field.Description = "XMLEsAlmacenadoEnLaDB"
            _Template_Field.Documentation = "Aquí se puede indicar SI y NO si se desea almacenar el XML."
            _Template_Field.FieldName = "XMLEsAlmacenadoEnLaDB"
            _Template_Field.FieldType = "integer"
            _Template_Field.Hide = True
            _Template_Field.Length = 50
            _Template_Field.isMandatory = False
            _Template_Field.Letter = String.Empty
            _Template_Field.Read_Only = False
            _Template_Field.SectionType = "E"c
            _Template_Field.TabIndex = 15
            _Template_Field.Width = 112
            ' CStr(0) gives the text "0", because DefaultValue is text even for an integer field.
            ' So the storage flag starts at 0 unless something sets it.
            _Template_Field.DefaultValue = CStr(0)
            _Template_Field_Collection.Add(_Template_Field)

            _Template_Field = New CLS_Template_Fields

            _Template_Field.Coord_X = 50
            _Template_Field.Coord_Y = 260
            _Template_Field.Description = "EstatusDeOperacion"
            ' The '|' characters split the documented values. The default of 0 set below matches
            ' the "Aprobado" entry in this list.
            _Template_Field.Documentation = "Denota el estado de la operación bancaria y que tan bien es reflejada en el banco. Los valores son:|0 = Aprobado|1 = Cancelado|2 = Operador No Existe"
            _Template_Field.FieldName = "EstatusDeOperacion"
            _Template_Field.FieldType = "integer"
            _Template_Field.Hide = True
            _Template_Field.Length = 50
            _Template_Field.isMandatory = False
            _Template_Field.Letter = ""
            _Template_Field.Read_Only = False
            _Template_Field.SectionType = "E"c
            _Template_Field.TabIndex = 20
            _Template_Field.Width = 112
            _Template_Field.DefaultValue = CStr(0)
            _Template_Field_Collection.Add(_Template_Field)

            ' The collection is returned in the order its fields were added, and that order is the
            ' order of the template's Fields.
            Return _Template_Field_Collection


        Catch ex As Exception
            ' Only the message text is carried into the new exception. GetBookStructure then wraps
            ' it again with its own prefix.
            Throw New Exception(ex.Message)
        End Try
    End Function


#End Region

End Class
End Namespace
