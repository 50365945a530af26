' Provides the foreign-trade complement to the rest of the system in three ways. A lookup of
' stored complements for one operation is passed straight to CLS_ComercioExteriorDAO. A fresh
' CLS_BookStructure is built whose template holds 54 hard-coded entry fields. A pass over every
' invoice series book changes the help of its "Clave de Moneda" field. GetBookStructure relies on
' SetFieldsTemplate for the field collection and on the instance fields _bookname and _Version,
' which nothing in the class writes after construction; no public operation has to run before
' another. The lookup and the help update let exceptions pass unchanged, while the structure
' builder wraps them twice.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer.Complementos
''' <summary>
''' Business-layer entry point for the foreign-trade complement. It exposes the stored complements
''' of an invoice, the book and template that define the complement's data-entry fields, and a pass
''' that updates the currency help field on every invoice series book.
''' </summary>
Public Class CLS_ComercioExteriorBAL
    
    ''' <summary>
    ''' Each instance of this class holds one DAO, and every lookup made through that instance goes
    ''' through it.
    ''' </summary>
    Dim dv As New DataLayer.Complementos.CLS_ComercioExteriorDAO
    ''' <summary>
    ''' Both ids go to the DAO unchanged, and its list comes back as is. Nothing here filters, sorts
    ''' or checks the result.
    ''' </summary>
    Public Function GetComplementoByOperationId(OperationBookId As Integer, OperationId As Integer) As List(Of Facturak.Entity.CLS_ComercioExteriorInfo)
        ' No Try block surrounds this call, so any exception from the DAO reaches the caller
        ' exactly as thrown. It does not get the "Error obteniendo estructura." wrapping that
        ' GetBookStructure applies. The DAO is created once, when the instance is constructed, and
        ' repeated lookups on the same instance reuse it rather than building a new one each time.
        Return dv.GetComplementoByOperationId(OperationBookId, OperationId)
    End Function
#Region "Bookstructure"
    ''' <summary>
    ''' This string becomes the Version of every template that GetBookStructure builds, so all
    ''' templates produced by this class carry the same value.
    ''' </summary>
    Private _Version As String = "0.0.64"

    ''' <summary>
    ''' Shared so callers can read the name without an instance. It always returns the DAO's
    ''' BookName, so this class and the DAO name the same book.
    ''' </summary>
    Public Shared ReadOnly Property BookName() As String
        Get
            ' Because this property is Shared, it cannot read the instance field _bookname. It
            ' reads the DAO value on every access, while _bookname captures that value once at
            ' construction. Both come from the same DAO member, so they agree unless that member
            ' changes after an instance is created.
            Return DataLayer.Complementos.CLS_ComercioExteriorDAO.BookName
        End Get
    End Property
    ''' <summary>
    ''' Per-instance copy of the same DAO name. It is used as both the book Name and the template
    ''' Description, which keeps the two equal.
    ''' </summary>
    Private _bookname As String = DataLayer.Complementos.CLS_ComercioExteriorDAO.BookName
    ''' <summary>
    ''' Builds the book info and its template from scratch on every call, including a new field
    ''' collection. Any exception raised inside is rethrown with the "Error obteniendo estructura."
    ''' prefix, and the caught exception is kept as the inner exception.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure

        ' Declared without a value and assigned only after the book info is complete. The Return
        ' reads it, and on the failure path it is never read, because the Catch always throws.
        Dim objEntityBookInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo
        ' Starts as Nothing, but it is set before the Return runs, so this method never hands a
        ' Nothing template to the CLS_BookStructure constructor.
        Dim objTemplate As CLS_Template = Nothing
        ' Everything up to the Return runs inside one Try. A failure in SetFieldsTemplate arrives
        ' here already rewrapped. If a field assignment raised an exception with message M, the
        ' caller sees "Error obteniendo estructura. M", whose InnerException carries M but has no
        ' InnerException of its own, because SetFieldsTemplate keeps only the text.
        Try
            ' A new CLS_BookInfo is created on each call, so a caller that changes the returned
            ' book info does not alter what the next call returns.
            Dim NewEntityBookInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            With NewEntityBookInfo
                ' This literal is repeated as the description argument of the CLS_BookStructure
                ' constructor at the end of the Try. Editing one copy without the other makes the
                ' book Description and the structure description differ.
                .Description = "Complemento comercio exterior"
                .IsForModule = True
                ' _bookname was filled from the DAO's BookName when this instance was constructed.
                ' The book Name therefore equals the Shared BookName property of this class, as
                ' long as the DAO value has not changed since then.
                .Name = _bookname
                .IsForModule = True
                ' The module name comes from CLS_Consts, so every module-level book built here
                ' carries the same module name.
                .ModuleName = CLS_Consts.ModuleName
            End With
            ' The book info is copied to the outer variable only after every property has been
            ' set, so the outer variable never holds a partly filled object.
            objEntityBookInfo = NewEntityBookInfo
            ' The template follows the same pattern as the book info. A new object is created per
            ' call, filled inside a With block, and only then assigned to objTemplate.
            Dim NewTemplate As New CLS_Template
            With NewTemplate
                ' Template Description and book Name both come from _bookname, so a change to the
                ' DAO's book name renames both together.
                .Description = _bookname
                ' SetFieldsTemplate builds a new collection on each call, so two templates from
                ' separate calls never share field objects.
                .Fields = SetFieldsTemplate()
                ' _Version is a private instance field that nothing in this class reassigns, so
                ' every template from every instance carries the same version string.
                .Version = _Version
            End With
            ' Reached only after SetFieldsTemplate has returned a full collection. If that call
            ' throws, this assignment and the Return are skipped and the Catch below takes over.
            objTemplate = NewTemplate
            ' The description passed here is the same text as the book Description set above.
            Return New CLS_BookStructure(AssemblyName, objEntityBookInfo, "Complemento comercio exterior", objTemplate)
        Catch ex As Exception
            ' The original message is kept after the prefix, and the caught exception is passed as
            ' the inner exception, so callers can still reach the first failure.
            Throw New Exception(String.Format("Error obteniendo estructura. {0}", ex.Message), ex)
        End Try
    End Function

    ''' <summary>
    ''' Fields are added in TabIndex order from 1 to 54, and Coord_Y is always 20 times the
    ''' TabIndex. For example, TabIndex 14 sits at Y 280 and TabIndex 54 at Y 1080. Inserting a
    ''' field in the middle means shifting both TabIndex and Coord_Y on every field after it. Every
    ''' field uses SectionType "E" and Width 112. Coord_X is 5 except for three owner fields at 50.
    ''' </summary>
    Private Function SetFieldsTemplate() As CLS_Template_Field_Collection
        Dim objtemplatefield As CLS_Template_Fields
        ' The Catch at the end rethrows a plain Exception built from the message alone. A caller
        ' therefore cannot catch a specific exception type coming out of this method; every
        ' failure arrives as a plain Exception.
        Try
            ' A fresh collection is created per call. GetBookStructure is the only caller in this
            ' class, and each of its calls gets its own 54 field objects.
            Dim NewFieldCollection As New CLS_Template_Field_Collection
            ' The first nine fields each get their own variable, from NewTemplateField to
            ' NewTemplateField9, instead of the shared objtemplatefield. Either style works, as
            ' long as each field is a separate object when it is added.
            Dim NewTemplateField As New CLS_Template_Fields
            ' This field is both mandatory and read-only, with an empty default, so its value
            ' cannot be typed in through this field.
            With NewTemplateField
                .Coord_X = 5
                .Coord_Y = 20
                ' Description and FieldName hold the same text in every field of this template.
                ' The label and the stored name therefore stay equal, and a rename has to change
                ' both.
                .Description = "Tipo de Operación"
                .FieldName = "Tipo de Operación"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 50
                .isMandatory = True
                .Letter = String.Empty
                .Read_Only = True
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
                ' Only three fields assign DefaultValue. This one uses an empty string, and the
                ' hidden owner fields at TabIndex 30 and 31 use the number 0. The other 51 fields
                ' keep whatever CLS_Template_Fields starts with.
                .DefaultValue = ""
                ' This is the only field whose Documentation is empty; every other field sets a
                ' non-empty Documentation text.
                .Documentation = ""
                NewFieldCollection.Add(NewTemplateField)
            End With

            ' Length 1 and mandatory. This is the first of two fields here named "Clave de
            ' Pedimento"; the other, at TabIndex 15, allows 40 characters and is optional.
            Dim NewTemplateField2 As New CLS_Template_Fields
            With NewTemplateField2
                .Coord_X = 5
                .Coord_Y = 40
                .Description = "Clave de Pedimento"
                .FieldName = "Clave de Pedimento"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 1
                .isMandatory = True
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 2
                .Width = 112
                ' Unlike most fields, the Documentation text here is not a copy of the Description
                ' but the shorter word "Pedimento".
                .Documentation = "Pedimento"
                NewFieldCollection.Add(NewTemplateField2)
            End With
            ' Certificado de Origen allows 2 characters and is optional. It is followed by the
            ' LOGICAL Número de Certificado field, whose Documentation ties that flag to whether
            ' an origin certificate is present.
            Dim NewTemplateField3 As New CLS_Template_Fields
            With NewTemplateField3
                .Coord_X = 5
                .Coord_Y = 60
                .Description = "Certificado de Origen"
                .FieldName = "Certificado de Origen"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 2
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 3
                .Width = 112
                .Documentation = "Certificado de Origen"
                NewFieldCollection.Add(NewTemplateField3)
            End With

            ' A LOGICAL field with Length 1, so it holds a yes/no value rather than text, unlike
            ' the CHARACTER fields around it.
            Dim NewTemplateField4 As New CLS_Template_Fields
            With NewTemplateField4
                .Coord_X = 5
                .Coord_Y = 80
                .Description = "Número de Certificado"
                .FieldName = "Número de Certificado"
                .FieldType = "LOGICAL"
                .Hide = False
                .Length = 1
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 4
                .Width = 112
                .Documentation = "Determina si lleva o no certificado de origen."
                NewFieldCollection.Add(NewTemplateField4)
            End With

            ' Optional 40-character field. Its Documentation carries a usage rule inside the
            ' template itself: the value is entered when the issuer differs from the taxpayer
            ' carrying out the operation.
            Dim NewTemplateField5 As New CLS_Template_Fields
            With NewTemplateField5
                .Coord_X = 5
                .Coord_Y = 100
                .Description = "Número Exportador Confiable"
                .FieldName = "Número Exportador Confiable"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 40
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 5
                .Width = 112
                .Documentation = "Número Exportador Confiable, este se anota cuando el emisor es distinto al contribuyente que está realizando la operación."
                NewFieldCollection.Add(NewTemplateField5)
            End With

            ' Fields 6 to 9 are all optional and visible. Subdivisión and Incoterm hold text of 50
            ' and 3 characters, Observaciones Incoterm is a one-place LOGICAL, and Observaciones
            ' allows 300 characters.
            Dim NewTemplateField6 As New CLS_Template_Fields
            With NewTemplateField6
                .Coord_X = 5
                .Coord_Y = 120
                .Description = "Subdivisión"
                .FieldName = "Subdivisión"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 50
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 6
                .Width = 112
                .Documentation = "Subdivisión"
                NewFieldCollection.Add(NewTemplateField6)
            End With

            ' Incoterm is capped at 3 characters, whereas Incoterm Otro at TabIndex 17 allows 18.
            Dim NewTemplateField7 As New CLS_Template_Fields
            With NewTemplateField7
                .Coord_X = 5
                .Coord_Y = 140
                .Description = "Incoterm"
                .FieldName = "Incoterm"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 3
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 7
                .Width = 112
                .Documentation = "Incoterm"
                NewFieldCollection.Add(NewTemplateField7)
            End With

            Dim NewTemplateField8 As New CLS_Template_Fields
            With NewTemplateField8
                .Coord_X = 5
                .Coord_Y = 160
                .Description = "Observaciones Incoterm"
                .FieldName = "Observaciones Incoterm"
                .FieldType = "LOGICAL"
                .Hide = False
                .Length = 1
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 8
                .Width = 112
                .Documentation = "Observaciones Incoterm"
                NewFieldCollection.Add(NewTemplateField8)
            End With

            ' Observaciones appears twice in the template, here at TabIndex 9 and again at
            ' TabIndex 18, with the same FieldName and Length 300. Any lookup by FieldName
            ' therefore has two candidates, and only TabIndex and position tell them apart.
            Dim NewTemplateField9 As New CLS_Template_Fields
            With NewTemplateField9
                .Coord_X = 5
                .Coord_Y = 180
                .Description = "Observaciones"
                .FieldName = "Observaciones"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 300
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 9
                .Width = 112
                .Documentation = "Observaciones"
                NewFieldCollection.Add(NewTemplateField9)
            End With

            ' From here on, one variable is reused for every field. Each block must assign a New
            ' instance before setting properties. Without that line, the block would change the
            ' object already added to the collection, and the same object would be added twice.
            objtemplatefield = New CLS_Template_Fields
            ' Motivo de Traslado and Motivo de Traslado Otro are LOGICAL, like fields 4 and 8, but
            ' they declare Length 50 instead of 1.
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 200
                .Description = "Motivo de Traslado"
                .FieldName = "Motivo de Traslado"
                .FieldType = "LOGICAL"
                .Hide = False
                .Length = 50
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 10
                .Width = 112
                .Documentation = "Motivo de Traslado"
                NewFieldCollection.Add(objtemplatefield)
            End With

            ' Same settings as the field above except for name, Documentation, TabIndex 11 and Y
            ' 220. The Y value follows the 20-per-TabIndex spacing, 11 times 20.
            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 220
                .Description = "Motivo de Traslado Otro"
                .FieldName = "Motivo de Traslado Otro"
                .FieldType = "LOGICAL"
                .Hide = False
                .Length = 50
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 11
                .Width = 112
                .Documentation = "Motivo de Traslado Otro"
                NewFieldCollection.Add(objtemplatefield)
            End With

            ' The two USD fields are CHARACTER with Length 18, so the exchange rate and the total
            ' are stored as text, not numbers.
            objtemplatefield = New CLS_Template_Fields
            ' Neither USD field is flagged mandatory, so the template does not require an exchange
            ' rate or a total.
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 240
                .Description = "Tipo Cambio USD"
                .FieldName = "Tipo Cambio USD"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 18
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 12
                .Width = 112
                .Documentation = "Tipo Cambio USD"
                NewFieldCollection.Add(objtemplatefield)
            End With

            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 260
                .Description = "Total USD"
                .FieldName = "Total USD"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 18
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 13
                .Width = 112
                .Documentation = "Total USD"
                NewFieldCollection.Add(objtemplatefield)
            End With

            ' Mandatory. Together with the first field, the two "Clave de Pedimento" fields and
            ' the party RFCs, this is one of the few fields a user must fill in.
            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 280
                .Description = "Tipo Operación Comer. Exterior"
                .FieldName = "Tipo Operación Comer. Exterior"
                .FieldType = "CHARACTER"
                .Hide = False
                ' Length 40, the same limit as the second Clave de Pedimento field that comes next
                ' at TabIndex 15.
                .Length = 40
                .isMandatory = True
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 14
                .Width = 112
                .Documentation = "Tipo Operación Comer. Exterior"
                NewFieldCollection.Add(objtemplatefield)
            End With

            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 300
                .Description = "Clave de Pedimento"
                .FieldName = "Clave de Pedimento"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 40
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
                .Width = 112
                .Documentation = "Clave de Pedimento"
                NewFieldCollection.Add(objtemplatefield)
            End With

            ' Número de Pedimento allows 13 characters and is optional, even though the first
            ' Clave de Pedimento at TabIndex 2 is mandatory.
            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 320
                .Description = "Número de Pedimento"
                .FieldName = "Número de Pedimento"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 13
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 16
                .Width = 112
                .Documentation = "Número de Pedimento"
                NewFieldCollection.Add(objtemplatefield)
            End With

            ' Incoterm Otro and the second Observaciones close the general section. The issuer
            ' block begins right after them at TabIndex 19.
            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 340
                .Description = "Incoterm Otro"
                .FieldName = "Incoterm Otro"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 18
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 17
                .Width = 112
                .Documentation = "Incoterm Otro"
                NewFieldCollection.Add(objtemplatefield)
            End With

            ' Second Observaciones, identical to the one at TabIndex 9 except for TabIndex 18 and
            ' Y 360.
            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 360
                .Description = "Observaciones"
                .FieldName = "Observaciones"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 300
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 18
                .Width = 112
                .Documentation = "Observaciones"
                NewFieldCollection.Add(objtemplatefield)
            End With

            ' The issuer block runs from TabIndex 19 to 28. Only the RFC is mandatory; the address
            ' fields are optional.
            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 380
                .Description = "Emisor RFC"
                .FieldName = "Emisor RFC"
                .FieldType = "CHARACTER"
                .Hide = False
                ' Both RFC fields, for the issuer here and for the receiver at TabIndex 33, allow
                ' 100 characters.
                .Length = 100
                .isMandatory = True
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 19
                .Width = 112
                .Documentation = "Emisor RFC"
                NewFieldCollection.Add(objtemplatefield)
            End With

            ' The issuer, receiver and addressee blocks repeat the same address lengths in the
            ' same order: Calle 55, Número exterior 55, Número interior 120, Colonia 120,
            ' Localidad 250, Municipio 120, Estado 30, Código Pais 3, Código Postal 12. Keeping
            ' the three blocks aligned means changing a limit in all three places.
            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 400
                .Description = "Emisor Calle"
                .FieldName = "Emisor Calle"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 55
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 20
                .Width = 112
                .Documentation = "Emisor Calle"
                NewFieldCollection.Add(objtemplatefield)
            End With

            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 420
                .Description = "Emisor Número exterior"
                .FieldName = "Emisor Número exterior"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 55
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 21
                .Width = 112
                .Documentation = "Emisor Número exterior"
                NewFieldCollection.Add(objtemplatefield)
            End With

            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 440
                .Description = "Emisor Número interior"
                .FieldName = "Emisor Número interior"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 120
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 22
                .Width = 112
                .Documentation = "Emisor Número interior"
                NewFieldCollection.Add(objtemplatefield)
            End With

            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 460
                .Description = "Emisor Colonia"
                .FieldName = "Emisor Colonia"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 120
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 23
                .Width = 112
                .Documentation = "Emisor Colonia"
                NewFieldCollection.Add(objtemplatefield)
            End With

            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 480
                .Description = "Emisor Localidad"
                .FieldName = "Emisor Localidad"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 250
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 24
                .Width = 112
                .Documentation = "Emisor Localidad"
                NewFieldCollection.Add(objtemplatefield)
            End With

            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 500
                .Description = "Emisor Municipio"
                .FieldName = "Emisor Municipio"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 120
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 25
                .Width = 112
                .Documentation = "Emisor Municipio"
                NewFieldCollection.Add(objtemplatefield)
            End With

            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 520
                .Description = "Emisor Estado"
                .FieldName = "Emisor Estado"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 30
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 26
                .Width = 112
                .Documentation = "Emisor Estado"
                NewFieldCollection.Add(objtemplatefield)
            End With

            ' Country codes are limited to 3 characters, the same limit used for the receiver and
            ' addressee country codes below.
            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 540
                .Description = "Emisor Código Pais"
                .FieldName = "Emisor Código Pais"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 3
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 27
                .Width = 112
                .Documentation = "Emisor Código Pais"
                NewFieldCollection.Add(objtemplatefield)
            End With

            ' Postal codes are CHARACTER with Length 12, so they are held as text, not numbers.
            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 560
                .Description = "Emisor Código Postal"
                .FieldName = "Emisor Código Postal"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 12
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 28
                .Width = 112
                .Documentation = "Emisor Código Postal"
                NewFieldCollection.Add(objtemplatefield)
            End With

            ' The owner block runs from TabIndex 29 to 32. This first field is both hidden and
            ' read-only. It sets no Length, so it keeps whatever default CLS_Template_Fields
            ' gives.
            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 580
                .Description = "Propietario de la mercancía"
                .Documentation = "Propietario de la mercancía"
                .FieldName = "Propietario de la mercancía"
                .FieldType = "LOGICAL"
                .Hide = True
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = True
                .SectionType = "E"
                .TabIndex = 29
                .Width = 112
                NewFieldCollection.Add(objtemplatefield)
            End With

            ' Coord_X 50 indents the owner fields under the heading field above them. This field
            ' is hidden and defaults to 0.
            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 50
                .Coord_Y = 600
                .Description = "Número de Identificación"
                .Documentation = "Número de Identificación"
                .FieldName = "Número de Identificación"
                ' Número de Identificación and Código Pais Propietario are LOGICAL with Length 50
                ' and a numeric default. Nombre Propietario, which follows them, is CHARACTER.
                .FieldType = "LOGICAL"
                .Hide = True
                .Length = 50
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 30
                .Width = 112
                .DefaultValue = 0
                NewFieldCollection.Add(objtemplatefield)
            End With

            ' Hidden, with default 0. It is the only field in the template whose Letter is not
            ' empty.
            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 50
                .Coord_Y = 620
                .Description = "Código Pais Propietario"
                .Documentation = "Código Pais Propietario"
                .FieldName = "Código Pais Propietario"
                .FieldType = "LOGICAL"
                .Hide = True
                .Length = 50
                .isMandatory = False
                .Letter = "C"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 31
                .Width = 112
                .DefaultValue = 0
                NewFieldCollection.Add(objtemplatefield)
            End With

            ' The only owner field that is shown, even though the fields before it in the block
            ' are hidden.
            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 50
                .Coord_Y = 640
                .Description = "Nombre Propietario"
                .Documentation = "Nombre Propietario"
                .FieldName = "Nombre Propietario"
                .FieldType = "CHARACTER"
                .Hide = False
                ' Length 100, the same limit used for the receiver and addressee names.
                .Length = 100
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 32
                .Width = 112
                NewFieldCollection.Add(objtemplatefield)
            End With

            ' The receiver block runs from TabIndex 33 to 43. RFC and name are mandatory. Most of its
            ' Documentation texts read as issuer texts, while Description and FieldName carry the
            ' receiver labels.
            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 660
                .Description = "Receptor RFC"
                .FieldName = "Receptor RFC"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 100
                .isMandatory = True
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 33
                .Width = 112
                .Documentation = "Emisor RFC"
                NewFieldCollection.Add(objtemplatefield)
            End With

            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 680
                .Description = "Receptor Calle"
                .FieldName = "Receptor Calle"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 55
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 34
                .Width = 112
                .Documentation = "Emisor Calle"
                NewFieldCollection.Add(objtemplatefield)
            End With

            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 700
                .Description = "Receptor Número exterior"
                .FieldName = "Receptor Número exterior"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 55
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 35
                .Width = 112
                .Documentation = "Emisor Número exterior"
                NewFieldCollection.Add(objtemplatefield)
            End With

            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 720
                .Description = "Receptor Número interior"
                .FieldName = "Receptor Número interior"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 120
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 36
                .Width = 112
                .Documentation = "Emisor Número interior"
                NewFieldCollection.Add(objtemplatefield)
            End With

            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 740
                .Description = "Receptor Colonia"
                .FieldName = "Receptor Colonia"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 120
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 37
                .Width = 112
                .Documentation = "Emisor Colonia"
                NewFieldCollection.Add(objtemplatefield)
            End With

            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 760
                .Description = "Receptor Localidad"
                .FieldName = "Receptor Localidad"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 250
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 38
                .Width = 112
                .Documentation = "Emisor Localidad"
                NewFieldCollection.Add(objtemplatefield)
            End With

            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 780
                .Description = "Receptor Municipio"
                .FieldName = "Receptor Municipio"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 120
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 39
                .Width = 112
                .Documentation = "Emisor Municipio"
                NewFieldCollection.Add(objtemplatefield)
            End With

            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 800
                .Description = "Receptor Estado"
                .FieldName = "Receptor Estado"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 30
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 40
                .Width = 112
                .Documentation = "Emisor Estado"
                NewFieldCollection.Add(objtemplatefield)
            End With

            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 820
                .Description = "Receptor Código Pais"
                .FieldName = "Receptor Código Pais"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 3
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 41
                .Width = 112
                .Documentation = "Emisor Código Pais"
                NewFieldCollection.Add(objtemplatefield)
            End With

            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 840
                .Description = "Receptor Código Postal"
                .FieldName = "Receptor Código Postal"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 12
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 42
                .Width = 112
                .Documentation = "Emisor Código Postal"
                NewFieldCollection.Add(objtemplatefield)
            End With

            ' Mandatory, and closes the receiver block. Note that it comes after the postal code,
            ' not first as the RFC does.
            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 860
                .Description = "Receptor Nombre"
                .FieldName = "Receptor Nombre"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 100
                .isMandatory = True
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 43
                .Width = 112
                ' This is the only field in the receiver block whose Documentation repeats its own
                ' Description; the ten fields before it carry issuer texts.
                .Documentation = "Receptor Nombre"
                NewFieldCollection.Add(objtemplatefield)
            End With

            ' The addressee block runs from TabIndex 44 to 53, and none of its fields is
            ' mandatory.
            objtemplatefield = New CLS_Template_Fields
            ' Unlike the issuer and receiver blocks, this block has no RFC field and opens
            ' directly with the street.
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 880
                .Description = "Destinatario Calle"
                .FieldName = "Destinatario Calle"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 55
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 44
                .Width = 112
                .Documentation = "Emisor Calle"
                NewFieldCollection.Add(objtemplatefield)
            End With
            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 900
                .Description = "Destinatario Número exterior"
                .FieldName = "Destinatario Número exterior"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 55
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 45
                .Width = 112
                .Documentation = "Emisor Número exterior"
                NewFieldCollection.Add(objtemplatefield)
            End With

            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 920
                .Description = "Destinatario Número interior"
                .FieldName = "Destinatario Número interior"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 120
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 46
                .Width = 112
                .Documentation = "Emisor Número interior"
                NewFieldCollection.Add(objtemplatefield)
            End With

            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 940
                .Description = "Destinatario Colonia"
                .FieldName = "Destinatario Colonia"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 120
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 47
                .Width = 112
                .Documentation = "Emisor Colonia"
                NewFieldCollection.Add(objtemplatefield)
            End With

            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 960
                .Description = "Destinatario Localidad"
                .FieldName = "Destinatario Localidad"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 250
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 48
                .Width = 112
                .Documentation = "Emisor Localidad"
                NewFieldCollection.Add(objtemplatefield)
            End With

            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 980
                .Description = "Destinatario Municipio"
                .FieldName = "Destinatario Municipio"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 120
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 49
                .Width = 112
                .Documentation = "Emisor Municipio"
                NewFieldCollection.Add(objtemplatefield)
            End With

            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 1000
                .Description = "Destinatario Estado"
                .FieldName = "Destinatario Estado"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 30
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 50
                .Width = 112
                .Documentation = "Emisor Estado"
                NewFieldCollection.Add(objtemplatefield)
            End With

            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 1020
                .Description = "Destinatario Código Pais"
                .FieldName = "Destinatario Código Pais"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 3
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 51
                .Width = 112
                .Documentation = "Emisor Código Pais"
                NewFieldCollection.Add(objtemplatefield)
            End With

            ' The addressee postal code, at TabIndex 52, is the last address field. The addressee
            ' name and the extra Receptor Calle field follow it.
            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 1040
                .Description = "Destinatario Código Postal"
                .FieldName = "Destinatario Código Postal"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 12
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 52
                .Width = 112
                .Documentation = "Emisor Código Postal"
                NewFieldCollection.Add(objtemplatefield)
            End With

            ' The addressee name comes last in its block, after the postal code.
            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 1060
                .Description = "Destinatario Nombre"
                .FieldName = "Destinatario Nombre"
                .FieldType = "CHARACTER"
                .Hide = False
                .Length = 100
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 53
                .Width = 112
                .Documentation = "Destinatario Nombre"
                NewFieldCollection.Add(objtemplatefield)
            End With

            ' Last field, at TabIndex 54 and Y 1080. Its FieldName matches the receiver street
            ' field at TabIndex 34, but it allows 100 characters instead of 55.
            objtemplatefield = New CLS_Template_Fields
            With objtemplatefield
                .Coord_X = 5
                .Coord_Y = 1080
                .Description = "Receptor Calle"
                .FieldName = "Receptor Calle"
                .FieldType = "CHARACTER"
                .Hide = False
                ' Once this field is added, the collection holds 54 entries with TabIndex 1 to 54
                ' and no gaps.
                .Length = 100
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 54
                .Width = 112
                .Documentation = "Receptor Calle"
                NewFieldCollection.Add(objtemplatefield)
            End With
            ' The collection keeps insertion order, which here matches TabIndex order.
            Return NewFieldCollection
        Catch ex As Exception
            ' Only the message text passes on from here, not the original exception.
            ' GetBookStructure then wraps it again with its own prefix.
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Changes the help of the "Clave de Moneda" field on every invoice series book. The book ids
    ''' come from CLS_OperacionDAO.GetSeriesBookId.
    ''' </summary>
    Public Sub ChangeHelpMoneda()
        ' One CLS_eFacturacion object handles every book in the loop. This method uses none of the
        ' instance's fields, so its effect does not depend on which instance runs it. "Clave de
        ' Moneda" is not one of the 54 field names built in SetFieldsTemplate; the help is changed
        ' on the series books, not on this complement's template.
        Dim objFacturacionMngr As New Facturak.BusinessLayer.AssemblyStructures.CLS_eFacturacion()
        ' CLS_OperacionDAO is used here only to fetch the series book ids; no complement data is
        ' read or written through it.
        Dim objFactura As New CLS_OperacionDAO()
        ' If no series books are returned, the loop does nothing and no help field is changed.
        Dim Factura_bookids As List(Of Integer) = objFactura.GetSeriesBookId()
        ' Ids are processed in the order GetSeriesBookId returns them. A repeated id would be
        ' passed to ChangeHelpField twice, since nothing here removes duplicates. If the call
        ' returned Nothing instead of a list, For Each would raise a NullReferenceException before
        ' any book is touched.
        For Each bookid As Integer In Factura_bookids
            ' Books are updated one at a time, and nothing here catches errors. An exception for
            ' one book stops the loop, so earlier books keep the change and later ones are left as
            ' they were.
            objFacturacionMngr.ChangeHelpField(bookid, "Clave de Moneda")

        Next

    End Sub
#End Region
End Class
End Namespace
