' Holds one citizen record as plain String and Byte() properties that XmlSerializer maps to XML
' elements, writing and expecting them in the fixed sequence given by each Order value, from 0 at
' Acta through 134 at TomoMatrimonio. Every property runs the same path: its getter returns a
' private backing field, and its setter stores the value and then calls RaisePropertyChanged with
' a name from StringLookup.dc, which raises PropertyChanged to whatever handlers are attached. No
' member parses, validates or cross-links values, so each field is independent and may stay
' Nothing. Option Strict and Option Explicit require declared variables and explicit narrowing
' conversions throughout the file.
Option Strict On
Option Explicit On


Namespace WSConsultaCiudadano
    
    ''' <summary>
    ''' Record for one citizen lookup result, read and written by XmlSerializer under the given XML
    ''' namespace, and reporting each property assignment through PropertyChanged so bound controls
    ''' can refresh.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.registrocivil.gob.ec")>  _
    Public Class ciudadano
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Every backing field starts as Nothing. A property keeps returning Nothing until its
        ''' setter runs, either from caller code or because the matching element was present in the
        ''' XML.
        ''' </summary>
        Private actaField As String
        
        ''' <summary>
        ''' Backs ActaDefuncion. Only that property's getter and setter touch it, so XmlSerializer
        ''' reaches this value solely through them.
        ''' </summary>
        Private actaDefuncionField As String
        
        ''' <summary>
        ''' Holds a value independent of actaField and actaDefuncionField, even when all three
        ''' arrive in the same response.
        ''' </summary>
        Private actaMatrimonioField As String
        
        ''' <summary>
        ''' Stored as text only, so a year here is never range-checked or converted. An empty
        ''' element leaves an empty string in this field rather than Nothing.
        ''' </summary>
        Private anioInscripcionField As String
        
        ''' <summary>
        ''' Kept separate from nombresField and nombreField. No member splits or joins a full name
        ''' across these fields.
        ''' </summary>
        Private apellidosField As String
        
        ''' <summary>
        ''' One address part among calleField, numeroCasaField and domicilioField. Each is stored on
        ''' its own, and no member builds a combined address from them.
        ''' </summary>
        Private calleField As String
        
        ''' <summary>
        ''' Text partner of codigoCantonDomicilioField. The pair is written at Order 6 and Order 16,
        ''' so the two values are never adjacent in the XML.
        ''' </summary>
        Private cantonDomicilioField As String
        
        ''' <summary>
        ''' Stays Nothing whenever a response omits the CantonFallecimiento element, and stays that
        ''' way until a caller assigns it.
        ''' </summary>
        Private cantonFallecimientoField As String
        
        ''' <summary>
        ''' Distinct from cantonInscripcionDefuncionField and cantonInscripcionGeneroField despite
        ''' the shared prefix. Each setter writes only its own field.
        ''' </summary>
        Private cantonInscripcionField As String
        
        ''' <summary>
        ''' Backs CantonInscripcionDefuncion, written at Order 9. Its code partner is written at
        ''' Order 19.
        ''' </summary>
        Private cantonInscripcionDefuncionField As String
        
        ''' <summary>
        ''' Backs CantonInscripcionGenero. Its code partner codigoCantonInscripcionGeneroField is
        ''' written at Order 20, ten places after this one at 10.
        ''' </summary>
        Private cantonInscripcionGeneroField As String
        
        ''' <summary>
        ''' Paired by name with codigoCantonMatrimonioField, which is written ten elements later at
        ''' Order 21.
        ''' </summary>
        Private cantonMatrimonioField As String
        
        ''' <summary>
        ''' Text partner of codigoCantonNacimientoField: Order 12 for this text and Order 22 for the
        ''' code.
        ''' </summary>
        Private cantonNacimientoField As String
        
        ''' <summary>
        ''' Backs Clase and is kept apart from claseDefuncionField and claseMatrimonioField.
        ''' </summary>
        Private claseField As String
        
        ''' <summary>
        ''' Independent of claseField, so an assignment to Clase never reaches this field.
        ''' </summary>
        Private claseDefuncionField As String
        
        Private claseMatrimonioField As String
        
        ''' <summary>
        ''' Each Codigo* field is stored apart from its text partner, for example
        ''' codigoCantonDomicilioField next to cantonDomicilioField. Nothing here keeps such a pair
        ''' consistent, so setting one never clears or updates the other.
        ''' </summary>
        Private codigoCantonDomicilioField As String
        
        Private codigoCantonFallecimientoField As String
        
        Private codigoCantonInscripcionField As String
        
        Private codigoCantonInscripcionDefuncionField As String
        
        Private codigoCantonInscripcionGeneroField As String
        
        Private codigoCantonMatrimonioField As String
        
        Private codigoCantonNacimientoField As String
        
        ''' <summary>
        ''' One of two condicion codes, alongside codigoCondicionDonanteField. Each is set on its
        ''' own, and neither is derived from the other.
        ''' </summary>
        Private codigoCondicionCeduladoField As String
        
        Private codigoCondicionDonanteField As String
        
        ''' <summary>
        ''' Code for the address text in domicilioField. No member builds either one from the other.
        ''' </summary>
        Private codigoDomicilioField As String
        
        ''' <summary>
        ''' Stored beside errorField. No other member of the class reads either of the two error
        ''' strings.
        ''' </summary>
        Private codigoErrorField As String
        
        Private codigoEstadoCivilField As String
        
        ''' <summary>
        ''' Separate from codigoSexoField, so a response may fill one, both or neither.
        ''' </summary>
        Private codigoGeneroField As String
        
        Private codigoGrupoEtnicoField As String
        
        Private codigoInstruccionField As String
        
        Private codigoLugarDefuncionField As String
        
        ''' <summary>
        ''' Kept apart from codigoLugarDefuncionField, so the two lugar codes never share storage.
        ''' </summary>
        Private codigoLugarFallecimientoField As String
        
        Private codigoLugarInscripcionField As String
        
        Private codigoLugarInscripcionGeneroField As String
        
        Private codigoLugarMatrimonioField As String
        
        Private codigoLugarNacimientoField As String
        
        ''' <summary>
        ''' Holds the plain Nacionalidad code. The Madre and Padre variants below are separate
        ''' fields with separate elements.
        ''' </summary>
        Private codigoNacionalidadField As String
        
        Private codigoNacionalidadMadreField As String
        
        Private codigoNacionalidadPadreField As String
        
        ''' <summary>
        ''' First of seven codigoPais fields. They are written at Orders 40 to 46 in declaration
        ''' order.
        ''' </summary>
        Private codigoPaisDomicilioField As String
        
        Private codigoPaisFallecimientoField As String
        
        Private codigoPaisInscripcionField As String
        
        Private codigoPaisInscripcionDefuncionField As String
        
        Private codigoPaisInscripcionGeneroField As String
        
        Private codigoPaisMatrimonioField As String
        
        Private codigoPaisNacimientoField As String
        
        ''' <summary>
        ''' First of seven codigoParroquia fields, written at Orders 47 to 53.
        ''' </summary>
        Private codigoParroquiaDomicilioField As String
        
        Private codigoParroquiaFallecimientoField As String
        
        Private codigoParroquiaInscripcionField As String
        
        Private codigoParroquiaInscripcionDefuncionField As String
        
        Private codigoParroquiaInscripcionGeneroField As String
        
        Private codigoParroquiaMatrimonioField As String
        
        Private codigoParroquiaNacimientoField As String
        
        ''' <summary>
        ''' The only code between the parroquia and provincia groups, written at Order 54.
        ''' </summary>
        Private codigoProfesionField As String
        
        ''' <summary>
        ''' First of seven codigoProvincia fields, written at Orders 55 to 61.
        ''' </summary>
        Private codigoProvinciaDomicilioField As String
        
        Private codigoProvinciaFallecimientoField As String
        
        Private codigoProvinciaInscripcionField As String
        
        Private codigoProvinciaInscripcionDefuncionField As String
        
        Private codigoProvinciaInscripcionGeneroField As String
        
        Private codigoProvinciaMatrimonioField As String
        
        Private codigoProvinciaNacimientoField As String
        
        ''' <summary>
        ''' Backs CodigoSexo. It is independent of sexoField and of codigoGeneroField.
        ''' </summary>
        Private codigoSexoField As String
        
        ''' <summary>
        ''' Last codigo field, backing the element at Order 63.
        ''' </summary>
        Private codigoTipoCedulaField As String
        
        ''' <summary>
        ''' Text partner of codigoCondicionCeduladoField. The code is written at Order 23 and this
        ''' text at Order 64.
        ''' </summary>
        Private condicionCeduladoField As String
        
        ''' <summary>
        ''' Text partner of codigoCondicionDonanteField, written at Order 65 against the code's
        ''' Order 24.
        ''' </summary>
        Private condicionDonanteField As String
        
        ''' <summary>
        ''' Kept with no link to nuiConyugeField, so no member here checks the name and the number
        ''' against each other.
        ''' </summary>
        Private conyugeField As String
        
        ''' <summary>
        ''' Text partner of codigoDomicilioField. It holds a value separate from calleField and
        ''' numeroCasaField.
        ''' </summary>
        Private domicilioField As String
        
        ''' <summary>
        ''' Backs the bracketed Error property. It is unrelated in storage to codigoErrorField.
        ''' </summary>
        Private errorField As String
        
        ''' <summary>
        ''' Text partner of codigoEstadoCivilField, written at Order 69 against the code's Order 27.
        ''' </summary>
        Private estadoCivilField As String
        
        ''' <summary>
        ''' Dates are held as plain strings and nothing here parses or checks them. Their format is
        ''' whatever arrives in the XML, so any conversion to DateTime has to happen in the caller
        ''' and has to handle Nothing.
        ''' </summary>
        Private fechaActualizacionField As String
        
        Private fechaCedulacionField As String
        
        Private fechaFallecimientoField As String
        
        Private fechaInscripcionDefuncionField As String
        
        Private fechaInscripcionGeneroField As String
        
        Private fechaInscripcionNacimientoField As String
        
        Private fechaMatrimonioField As String
        
        Private fechaNacimientoField As String
        
        ''' <summary>
        ''' Byte arrays go over the wire as base64 text (see the DataType on Firma and Fotografia),
        ''' so the XML for an n-byte array is about 4·⌈n/3⌉ characters. For example, 30,000 bytes
        ''' become 40,000 characters.
        ''' </summary>
        Private firmaField() As Byte
        
        ''' <summary>
        ''' Declared as a String, unlike firmaField, so the serializer writes it as ordinary element
        ''' text with no base64 step.
        ''' </summary>
        Private firmaElectronicaField As String
        
        ''' <summary>
        ''' Kept by reference, like firmaField. A 45,000-byte photo becomes 60,000 characters of
        ''' base64 text, since 4 × ⌈45,000 / 3⌉ = 60,000.
        ''' </summary>
        Private fotografiaField() As Byte
        
        ''' <summary>
        ''' Text partner of codigoGeneroField. It is stored separately from sexoField.
        ''' </summary>
        Private generoField As String
        
        Private grupoEtnicoField As String
        
        ''' <summary>
        ''' Has no codigo partner in this class. It is a stand-alone string element at Order 83.
        ''' </summary>
        Private individualDactilarField As String
        
        Private instruccionField As String
        
        ''' <summary>
        ''' First of six lugar text fields, written at Orders 85 to 90.
        ''' </summary>
        Private lugarDefuncionField As String
        
        Private lugarFallecimientoField As String
        
        Private lugarInscripcionField As String
        
        Private lugarInscripcionGeneroField As String
        
        Private lugarMatrimonioField As String
        
        Private lugarNacimientoField As String
        
        ''' <summary>
        ''' Identity numbers are strings, not numeric types, so leading zeros and any non-digit
        ''' characters survive a round trip unchanged.
        ''' </summary>
        Private nUIField As String
        
        ''' <summary>
        ''' Backs Nacionalidad. codigoNacionalidadField holds its code separately.
        ''' </summary>
        Private nacionalidadField As String
        
        Private nacionalidadMadreField As String
        
        Private nacionalidadPadreField As String
        
        Private nombreField As String
        
        Private nombreMadreField As String
        
        Private nombrePadreField As String
        
        Private nombresField As String
        
        ''' <summary>
        ''' One of three nui fields, with nuiMadreField and nuiPadreField. Each is set only through
        ''' its own property.
        ''' </summary>
        Private nuiConyugeField As String
        
        Private nuiMadreField As String
        
        Private nuiPadreField As String
        
        ''' <summary>
        ''' Backs NumeroCasa, written at Order 102.
        ''' </summary>
        Private numeroCasaField As String
        
        ''' <summary>
        ''' Separate from observacionInstitucionField, so the two free-text notes never overwrite
        ''' each other.
        ''' </summary>
        Private observacionField As String
        
        Private observacionInstitucionField As String
        
        ''' <summary>
        ''' Backs Pagina. paginaDefuncionField and paginaMatrimonioField hold their own values.
        ''' </summary>
        Private paginaField As String
        
        Private paginaDefuncionField As String
        
        Private paginaMatrimonioField As String
        
        ''' <summary>
        ''' First of seven pais text fields, at Orders 108 to 114. Each is 68 places after its
        ''' codigoPais partner.
        ''' </summary>
        Private paisDomicilioField As String
        
        Private paisFallecimientoField As String
        
        Private paisInscripcionField As String
        
        Private paisInscripcionDefuncionField As String
        
        Private paisInscripcionGeneroField As String
        
        Private paisMatrimonioField As String
        
        Private paisNacimientoField As String
        
        ''' <summary>
        ''' First of seven parroquia text fields, at Orders 115 to 121, each 68 places after its
        ''' code.
        ''' </summary>
        Private parroquiaDomicilioField As String
        
        Private parroquiaFallecimientoField As String
        
        Private parroquiaInscripcionField As String
        
        Private parroquiaInscripcionDefuncionField As String
        
        Private parroquiaInscripcionGeneroField As String
        
        Private parroquiaMatrimonioField As String
        
        Private parroquiaNacimientoField As String
        
        ''' <summary>
        ''' Text partner of codigoProfesionField. Its Order is the code's 54 plus 68, which gives
        ''' 122.
        ''' </summary>
        Private profesionField As String
        
        ''' <summary>
        ''' First of seven provincia text fields, at Orders 123 to 129.
        ''' </summary>
        Private provinciaDomicilioField As String
        
        Private provinciaFallecimientoField As String
        
        Private provinciaInscripcionField As String
        
        Private provinciaInscripcionDefuncionField As String
        
        Private provinciaInscripcionGeneroField As String
        
        Private provinciaMatrimonioField As String
        
        Private provinciaNacimientoField As String
        
        ''' <summary>
        ''' Backs Sexo. It is paired by name with codigoSexoField and kept separate from
        ''' generoField.
        ''' </summary>
        Private sexoField As String
        
        ''' <summary>
        ''' Text partner of codigoTipoCedulaField, written at Order 131 against the code's Order 63.
        ''' </summary>
        Private tipoCedulaField As String
        
        Private tomoField As String
        
        Private tomoDefuncionField As String
        
        ''' <summary>
        ''' Last declared field. It backs TomoMatrimonio, the element with the highest Order.
        ''' </summary>
        Private tomoMatrimonioField As String
        
        ''' <summary>
        ''' Element names come from the property names, because no ElementName is given. Renaming a
        ''' property therefore renames its XML element, and the element will no longer match the one
        ''' the service sends.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property Acta() As String
            Get
                ' This returns Nothing when the element was absent in the response and the
                ' property was never set.
                Return Me.actaField
            End Get
            Set
                ' There is no equality check before the store, so assigning the current value
                ' again still raises PropertyChanged.
                Me.actaField = value
                ' The setter notifies after the field is stored, so a handler that reads Acta
                ' already sees the new value.
                Me.RaisePropertyChanged(StringLookup.dc(1078669516))
            End Set
        End Property
        
        ''' <summary>
        ''' Order 1 places ActaDefuncion directly after Acta. XmlSerializer writes elements in
        ''' ascending Order and reads them expecting that same sequence.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property ActaDefuncion() As String
            Get
                ' Step Into passes over this accessor, as over every member here, because the
                ' class carries DebuggerStepThrough.
                Return Me.actaDefuncionField
            End Get
            Set
                ' Nothing is accepted here. The next write then leaves out the ActaDefuncion
                ' element instead of writing an empty one.
                Me.actaDefuncionField = value
                ' Handlers receive whatever name StringLookup.dc returns for this key. Code that
                ' filters PropertyChanged by name has to compare against that string.
                Me.RaisePropertyChanged(StringLookup.dc(1078669507))
            End Set
        End Property
        
        ''' <summary>
        ''' Unqualified form writes this element with no namespace, even though the ciudadano type
        ''' itself uses the namespace set on the class. An incoming ActaMatrimonio placed in a
        ''' namespace is therefore not matched to this property.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property ActaMatrimonio() As String
            Get
                Return Me.actaMatrimonioField
            End Get
            Set
                Me.actaMatrimonioField = value
                ' Each setter passes its own key. Reusing another block's key would make two
                ' properties report under one name.
                Me.RaisePropertyChanged(StringLookup.dc(1078669551))
            End Set
        End Property
        
        ''' <summary>
        ''' Orders run from 0 at Acta to 134 at TomoMatrimonio with no gaps, so AnioInscripcion at
        ''' Order 3 is the fourth element written when all are set.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)>  _
        Public Property AnioInscripcion() As String
            Get
                ' XmlSerializer calls this getter when writing. A Nothing result means the element
                ' is skipped entirely, while an empty string writes <AnioInscripcion />.
                Return Me.anioInscripcionField
            End Get
            Set
                ' No conversion happens. Reading <AnioInscripcion>12</AnioInscripcion> stores the
                ' string "12", and a caller that wants a number must parse it and handle Nothing
                ' first.
                Me.anioInscripcionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078669464))
            End Set
        End Property
        
        ''' <summary>
        ''' Once one member sets Order, every element member must. A new property added without an
        ''' Order value makes XmlSerializer refuse to build a serializer for the type.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=4)>  _
        Public Property Apellidos() As String
            Get
                ' The text is returned exactly as stored. This property applies no trimming or
                ' casing of its own.
                Return Me.apellidosField
            End Get
            Set
                Me.apellidosField = value
                ' Handlers run synchronously inside this setter on the caller's thread. A throwing
                ' handler makes the assignment throw, even though apellidosField already holds the
                ' new value.
                Me.RaisePropertyChanged(StringLookup.dc(1078669442))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=5)>  _
        Public Property Calle() As String
            Get
                Return Me.calleField
            End Get
            Set
                ' Setting Calle raises one notification under its own key and leaves Domicilio and
                ' NumeroCasa untouched.
                Me.calleField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078669490))
            End Set
        End Property
        
        ''' <summary>
        ''' CantonDomicilio sits at Order 6 and CodigoCantonDomicilio at 16. A text and its code are
        ''' therefore matched by property name, never by neighbouring position in the XML.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=6)>  _
        Public Property CantonDomicilio() As String
            Get
                Return Me.cantonDomicilioField
            End Get
            Set
                ' XmlSerializer fills a newly created instance through setters like this one. That
                ' instance has no handlers yet, so notifications raised during deserialization
                ' reach no one.
                Me.cantonDomicilioField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078669478))
            End Set
        End Property
        
        ''' <summary>
        ''' The element name CantonFallecimiento comes straight from the property. XML names are
        ''' case-sensitive, so an element spelled with different casing is not read into this
        ''' property.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=7)>  _
        Public Property CantonFallecimiento() As String
            Get
                Return Me.cantonFallecimientoField
            End Get
            Set
                Me.cantonFallecimientoField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078669392))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=8)>  _
        Public Property CantonInscripcion() As String
            Get
                Return Me.cantonInscripcionField
            End Get
            Set
                Me.cantonInscripcionField = value
                ' A handler that reads CantonInscripcionDefuncion or CantonInscripcionGenero at
                ' this point sees their earlier values, since this setter changes only
                ' cantonInscripcionField.
                Me.RaisePropertyChanged(StringLookup.dc(1078669430))
            End Set
        End Property
        
        ''' <summary>
        ''' Order 9 keeps CantonInscripcionDefuncion between CantonInscripcion at 8 and
        ''' CantonInscripcionGenero at 10.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=9)>  _
        Public Property CantonInscripcionDefuncion() As String
            Get
                Return Me.cantonInscripcionDefuncionField
            End Get
            Set
                Me.cantonInscripcionDefuncionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078669342))
            End Set
        End Property
        
        ''' <summary>
        ''' CantonInscripcionGenero at Order 10 pairs with CodigoCantonInscripcionGenero at 20.
        ''' Every canton text, from 6 to 12, sits exactly ten places before its code, from 16 to 22.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=10)>  _
        Public Property CantonInscripcionGenero() As String
            Get
                Return Me.cantonInscripcionGeneroField
            End Get
            Set
                Me.cantonInscripcionGeneroField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078669375))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=11)>  _
        Public Property CantonMatrimonio() As String
            Get
                Return Me.cantonMatrimonioField
            End Get
            Set
                Me.cantonMatrimonioField = value
                ' Each attached handler keeps its target object reachable from this record until
                ' it is removed with RemoveHandler.
                Me.RaisePropertyChanged(StringLookup.dc(1078669345))
            End Set
        End Property
        
        ''' <summary>
        ''' CantonNacimiento, at Order 12, is the last canton text element. The canton codes start
        ''' at 16, after the three Clase elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=12)>  _
        Public Property CantonNacimiento() As String
            Get
                Return Me.cantonNacimientoField
            End Get
            Set
                Me.cantonNacimientoField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670280))
            End Set
        End Property
        
        ''' <summary>
        ''' Clase, ClaseDefuncion and ClaseMatrimonio are three separate elements with consecutive
        ''' Order values 13 to 15. Setting one leaves the others unchanged.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=13)>  _
        Public Property Clase() As String
            Get
                ' When this returns Nothing on write, XmlSerializer skips the element, and the
                ' next one written is ClaseDefuncion if that is set.
                Return Me.claseField
            End Get
            Set
                Me.claseField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670323))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=14)>  _
        Public Property ClaseDefuncion() As String
            Get
                Return Me.claseDefuncionField
            End Get
            Set
                Me.claseDefuncionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670311))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=15)>  _
        Public Property ClaseMatrimonio() As String
            Get
                Return Me.claseMatrimonioField
            End Get
            Set
                ' Storing Nothing here drops ClaseMatrimonio from the next write. A reader of that
                ' XML then leaves the property Nothing, just as if it had never been sent.
                Me.claseMatrimonioField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670224))
            End Set
        End Property
        
        ''' <summary>
        ''' The Codigo* properties run from Order 16 to 63 in name order. Inserting a new one in the
        ''' middle means renumbering every later property to keep the sequence strictly increasing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=16)>  _
        Public Property CodigoCantonDomicilio() As String
            Get
                Return Me.codigoCantonDomicilioField
            End Get
            Set
                ' The code stays text, so "01" and "1" remain different values here and compare
                ' unequal.
                Me.codigoCantonDomicilioField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670266))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=17)>  _
        Public Property CodigoCantonFallecimiento() As String
            Get
                Return Me.codigoCantonFallecimientoField
            End Get
            Set
                Me.codigoCantonFallecimientoField = value
                ' No lock guards the field or the event. If two threads set this property at once,
                ' whichever store ran last remains, and each call still raises its own event.
                Me.RaisePropertyChanged(StringLookup.dc(1078670174))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=18)>  _
        Public Property CodigoCantonInscripcion() As String
            Get
                Return Me.codigoCantonInscripcionField
            End Get
            Set
                Me.codigoCantonInscripcionField = value
                ' Listeners get one event per assignment. Setting a pair such as CantonInscripcion
                ' and CodigoCantonInscripcion takes two assignments and raises two events, in the
                ' order the caller makes them.
                Me.RaisePropertyChanged(StringLookup.dc(1078670206))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=19)>  _
        Public Property CodigoCantonInscripcionDefuncion() As String
            Get
                Return Me.codigoCantonInscripcionDefuncionField
            End Get
            Set
                Me.codigoCantonInscripcionDefuncionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670176))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=20)>  _
        Public Property CodigoCantonInscripcionGenero() As String
            Get
                Return Me.codigoCantonInscripcionGeneroField
            End Get
            Set
                Me.codigoCantonInscripcionGeneroField = value
                ' Attached handlers are invoked one after another in the order they were added, as
                ' with any multicast delegate.
                Me.RaisePropertyChanged(StringLookup.dc(1078670139))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=21)>  _
        Public Property CodigoCantonMatrimonio() As String
            Get
                Return Me.codigoCantonMatrimonioField
            End Get
            Set
                Me.codigoCantonMatrimonioField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670039))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=22)>  _
        Public Property CodigoCantonNacimiento() As String
            Get
                Return Me.codigoCantonNacimientoField
            End Get
            Set
                Me.codigoCantonNacimientoField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670072))
            End Set
        End Property
        
        ''' <summary>
        ''' CodigoCondicionCedulado at Order 23 and CondicionCedulado at Order 64 put 41 elements
        ''' between a code and its text. CodigoCondicionDonante at 24 and CondicionDonante at 65
        ''' have the same gap.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=23)>  _
        Public Property CodigoCondicionCedulado() As String
            Get
                Return Me.codigoCondicionCeduladoField
            End Get
            Set
                Me.codigoCondicionCeduladoField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078669981))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=24)>  _
        Public Property CodigoCondicionDonante() As String
            Get
                Return Me.codigoCondicionDonanteField
            End Get
            Set
                Me.codigoCondicionDonanteField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670015))
            End Set
        End Property
        
        ''' <summary>
        ''' CodigoDomicilio at Order 25 is the code partner of Domicilio at Order 67.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=25)>  _
        Public Property CodigoDomicilio() As String
            Get
                Return Me.codigoDomicilioField
            End Get
            Set
                Me.codigoDomicilioField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078669984))
            End Set
        End Property
        
        ''' <summary>
        ''' CodigoError is an ordinary data element. No member of this class inspects it, throws on
        ''' it or clears other fields because of it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=26)>  _
        Public Property CodigoError() As String
            Get
                ' Reading CodigoError gives only what was stored. It is not derived from Error or
                ' from any other field.
                Return Me.codigoErrorField
            End Get
            Set
                Me.codigoErrorField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078669898))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=27)>  _
        Public Property CodigoEstadoCivil() As String
            Get
                Return Me.codigoEstadoCivilField
            End Get
            Set
                Me.codigoEstadoCivilField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078669944))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=28)>  _
        Public Property CodigoGenero() As String
            Get
                Return Me.codigoGeneroField
            End Get
            Set
                Me.codigoGeneroField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078669920))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=29)>  _
        Public Property CodigoGrupoEtnico() As String
            Get
                Return Me.codigoGrupoEtnicoField
            End Get
            Set
                Me.codigoGrupoEtnicoField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078669839))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=30)>  _
        Public Property CodigoInstruccion() As String
            Get
                Return Me.codigoInstruccionField
            End Get
            Set
                Me.codigoInstruccionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078669879))
            End Set
        End Property
        
        ''' <summary>
        ''' The CodigoLugar block runs from Order 31 to 36, and the matching Lugar text block runs
        ''' from 85 to 90 in the same name order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=31)>  _
        Public Property CodigoLugarDefuncion() As String
            Get
                Return Me.codigoLugarDefuncionField
            End Get
            Set
                Me.codigoLugarDefuncionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670815))
            End Set
        End Property
        
        ''' <summary>
        ''' CodigoLugarFallecimiento at 32 and CodigoLugarDefuncion at 31 are distinct elements, so
        ''' a value in one never appears in the other.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=32)>  _
        Public Property CodigoLugarFallecimiento() As String
            Get
                Return Me.codigoLugarFallecimientoField
            End Get
            Set
                Me.codigoLugarFallecimientoField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670786))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=33)>  _
        Public Property CodigoLugarInscripcion() As String
            Get
                Return Me.codigoLugarInscripcionField
            End Get
            Set
                Me.codigoLugarInscripcionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670821))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=34)>  _
        Public Property CodigoLugarInscripcionGenero() As String
            Get
                Return Me.codigoLugarInscripcionGeneroField
            End Get
            Set
                Me.codigoLugarInscripcionGeneroField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670726))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=35)>  _
        Public Property CodigoLugarMatrimonio() As String
            Get
                Return Me.codigoLugarMatrimonioField
            End Get
            Set
                Me.codigoLugarMatrimonioField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670757))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=36)>  _
        Public Property CodigoLugarNacimiento() As String
            Get
                Return Me.codigoLugarNacimientoField
            End Get
            Set
                Me.codigoLugarNacimientoField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670665))
            End Set
        End Property
        
        ''' <summary>
        ''' CodigoNacionalidad, CodigoNacionalidadMadre and CodigoNacionalidadPadre at 37 to 39 pair
        ''' with Nacionalidad, NacionalidadMadre and NacionalidadPadre at 92 to 94.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=37)>  _
        Public Property CodigoNacionalidad() As String
            Get
                Return Me.codigoNacionalidadField
            End Get
            Set
                Me.codigoNacionalidadField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670701))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=38)>  _
        Public Property CodigoNacionalidadMadre() As String
            Get
                Return Me.codigoNacionalidadMadreField
            End Get
            Set
                Me.codigoNacionalidadMadreField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670610))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=39)>  _
        Public Property CodigoNacionalidadPadre() As String
            Get
                Return Me.codigoNacionalidadPadreField
            End Get
            Set
                Me.codigoNacionalidadPadreField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670644))
            End Set
        End Property
        
        ''' <summary>
        ''' The seven CodigoPais elements at 40 to 46 each sit 68 places before their Pais text,
        ''' which runs from 108 to 114.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=40)>  _
        Public Property CodigoPaisDomicilio() As String
            Get
                Return Me.codigoPaisDomicilioField
            End Get
            Set
                Me.codigoPaisDomicilioField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670550))
            End Set
        End Property
        
        ''' <summary>
        ''' For example, CodigoPaisFallecimiento at 41 plus 68 gives PaisFallecimiento at 109.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=41)>  _
        Public Property CodigoPaisFallecimiento() As String
            Get
                Return Me.codigoPaisFallecimientoField
            End Get
            Set
                Me.codigoPaisFallecimientoField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670588))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=42)>  _
        Public Property CodigoPaisInscripcion() As String
            Get
                Return Me.codigoPaisInscripcionField
            End Get
            Set
                Me.codigoPaisInscripcionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670494))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=43)>  _
        Public Property CodigoPaisInscripcionDefuncion() As String
            Get
                Return Me.codigoPaisInscripcionDefuncionField
            End Get
            Set
                Me.codigoPaisInscripcionDefuncionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670466))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=44)>  _
        Public Property CodigoPaisInscripcionGenero() As String
            Get
                Return Me.codigoPaisInscripcionGeneroField
            End Get
            Set
                Me.codigoPaisInscripcionGeneroField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670431))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=45)>  _
        Public Property CodigoPaisMatrimonio() As String
            Get
                Return Me.codigoPaisMatrimonioField
            End Get
            Set
                Me.codigoPaisMatrimonioField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670461))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=46)>  _
        Public Property CodigoPaisNacimiento() As String
            Get
                Return Me.codigoPaisNacimientoField
            End Get
            Set
                Me.codigoPaisNacimientoField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670432))
            End Set
        End Property
        
        ''' <summary>
        ''' The seven CodigoParroquia elements at 47 to 53 pair with the Parroquia text at 115 to
        ''' 121, again 68 places apart.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=47)>  _
        Public Property CodigoParroquiaDomicilio() As String
            Get
                Return Me.codigoParroquiaDomicilioField
            End Get
            Set
                Me.codigoParroquiaDomicilioField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670343))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=48)>  _
        Public Property CodigoParroquiaFallecimiento() As String
            Get
                Return Me.codigoParroquiaFallecimientoField
            End Get
            Set
                Me.codigoParroquiaFallecimientoField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670374))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=49)>  _
        Public Property CodigoParroquiaInscripcion() As String
            Get
                Return Me.codigoParroquiaInscripcionField
            End Get
            Set
                Me.codigoParroquiaInscripcionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078671301))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=50)>  _
        Public Property CodigoParroquiaInscripcionDefuncion() As String
            Get
                Return Me.codigoParroquiaInscripcionDefuncionField
            End Get
            Set
                Me.codigoParroquiaInscripcionDefuncionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078671330))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=51)>  _
        Public Property CodigoParroquiaInscripcionGenero() As String
            Get
                Return Me.codigoParroquiaInscripcionGeneroField
            End Get
            Set
                Me.codigoParroquiaInscripcionGeneroField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078671288))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=52)>  _
        Public Property CodigoParroquiaMatrimonio() As String
            Get
                Return Me.codigoParroquiaMatrimonioField
            End Get
            Set
                Me.codigoParroquiaMatrimonioField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078671187))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=53)>  _
        Public Property CodigoParroquiaNacimiento() As String
            Get
                Return Me.codigoParroquiaNacimientoField
            End Get
            Set
                Me.codigoParroquiaNacimientoField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078671219))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=54)>  _
        Public Property CodigoProfesion() As String
            Get
                Return Me.codigoProfesionField
            End Get
            Set
                Me.codigoProfesionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078671123))
            End Set
        End Property
        
        ''' <summary>
        ''' The seven CodigoProvincia elements at 55 to 61 pair with the Provincia text at 123 to
        ''' 129. CodigoProvinciaMatrimonio at 60 plus 68 lands on ProvinciaMatrimonio at 128.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=55)>  _
        Public Property CodigoProvinciaDomicilio() As String
            Get
                Return Me.codigoProvinciaDomicilioField
            End Get
            Set
                Me.codigoProvinciaDomicilioField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078671165))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=56)>  _
        Public Property CodigoProvinciaFallecimiento() As String
            Get
                Return Me.codigoProvinciaFallecimientoField
            End Get
            Set
                Me.codigoProvinciaFallecimientoField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078671068))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=57)>  _
        Public Property CodigoProvinciaInscripcion() As String
            Get
                Return Me.codigoProvinciaInscripcionField
            End Get
            Set
                Me.codigoProvinciaInscripcionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078671099))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=58)>  _
        Public Property CodigoProvinciaInscripcionDefuncion() As String
            Get
                Return Me.codigoProvinciaInscripcionDefuncionField
            End Get
            Set
                Me.codigoProvinciaInscripcionDefuncionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078671000))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=59)>  _
        Public Property CodigoProvinciaInscripcionGenero() As String
            Get
                Return Me.codigoProvinciaInscripcionGeneroField
            End Get
            Set
                Me.codigoProvinciaInscripcionGeneroField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078671022))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=60)>  _
        Public Property CodigoProvinciaMatrimonio() As String
            Get
                Return Me.codigoProvinciaMatrimonioField
            End Get
            Set
                Me.codigoProvinciaMatrimonioField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670921))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=61)>  _
        Public Property CodigoProvinciaNacimiento() As String
            Get
                Return Me.codigoProvinciaNacimientoField
            End Get
            Set
                Me.codigoProvinciaNacimientoField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670953))
            End Set
        End Property
        
        ''' <summary>
        ''' CodigoSexo at Order 62 is the second-to-last code. Its text partner Sexo sits at 130,
        ''' the same 68 places later.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=62)>  _
        Public Property CodigoSexo() As String
            Get
                Return Me.codigoSexoField
            End Get
            Set
                Me.codigoSexoField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670857))
            End Set
        End Property
        
        ''' <summary>
        ''' Order 63 closes the codigo block, and CondicionCedulado at 64 follows directly.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=63)>  _
        Public Property CodigoTipoCedula() As String
            Get
                Return Me.codigoTipoCedulaField
            End Get
            Set
                Me.codigoTipoCedulaField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670902))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=64)>  _
        Public Property CondicionCedulado() As String
            Get
                Return Me.condicionCeduladoField
            End Get
            Set
                ' The text is stored without comparing it to CodigoCondicionCedulado. The setter
                ' neither looks up nor derives a code.
                Me.condicionCeduladoField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078670881))
            End Set
        End Property
        
        ''' <summary>
        ''' CondicionDonante at Order 65 pairs with CodigoCondicionDonante at 24.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=65)>  _
        Public Property CondicionDonante() As String
            Get
                Return Me.condicionDonanteField
            End Get
            Set
                Me.condicionDonanteField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078675913))
            End Set
        End Property
        
        ''' <summary>
        ''' Conyuge is written at Order 66, while NuiConyuge is written much later at 99.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=66)>  _
        Public Property Conyuge() As String
            Get
                Return Me.conyugeField
            End Get
            Set
                Me.conyugeField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078675952))
            End Set
        End Property
        
        ''' <summary>
        ''' Domicilio at Order 67 is the only address text that has a codigo partner,
        ''' CodigoDomicilio at 25. Calle and NumeroCasa have none.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=67)>  _
        Public Property Domicilio() As String
            Get
                Return Me.domicilioField
            End Get
            Set
                Me.domicilioField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078675938))
            End Set
        End Property
        
        ''' <summary>
        ''' The brackets are needed because Error is a Visual Basic keyword. The serialized element
        ''' is still named Error, taken from the property name.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=68)>  _
        Public Property [Error]() As String
            Get
                Return Me.errorField
            End Get
            Set
                Me.errorField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078675858))
            End Set
        End Property
        
        ''' <summary>
        ''' EstadoCivil at Order 69 pairs with CodigoEstadoCivil at 27, 42 places earlier.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=69)>  _
        Public Property EstadoCivil() As String
            Get
                Return Me.estadoCivilField
            End Get
            Set
                Me.estadoCivilField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078675846))
            End Set
        End Property
        
        ''' <summary>
        ''' The Fecha* properties from Order 70 to 77 are strings with no format rule enforced here.
        ''' An empty string, Nothing and any text are all stored as given.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=70)>  _
        Public Property FechaActualizacion() As String
            Get
                ' Comparing two of these date strings with ordinary string comparison orders them
                ' as text. That matches time order only if the incoming format does.
                Return Me.fechaActualizacionField
            End Get
            Set
                Me.fechaActualizacionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078675892))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=71)>  _
        Public Property FechaCedulacion() As String
            Get
                Return Me.fechaCedulacionField
            End Get
            Set
                ' Any text is stored, including an ill-formed date. A later parse in the caller is
                ' where such a value would fail.
                Me.fechaCedulacionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078675805))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=72)>  _
        Public Property FechaFallecimiento() As String
            Get
                Return Me.fechaFallecimientoField
            End Get
            Set
                Me.fechaFallecimientoField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078675783))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=73)>  _
        Public Property FechaInscripcionDefuncion() As String
            Get
                Return Me.fechaInscripcionDefuncionField
            End Get
            Set
                Me.fechaInscripcionDefuncionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078675820))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=74)>  _
        Public Property FechaInscripcionGenero() As String
            Get
                Return Me.fechaInscripcionGeneroField
            End Get
            Set
                Me.fechaInscripcionGeneroField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078675724))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=75)>  _
        Public Property FechaInscripcionNacimiento() As String
            Get
                Return Me.fechaInscripcionNacimientoField
            End Get
            Set
                Me.fechaInscripcionNacimientoField = value
                ' Listeners read the new value back through the getter, so a bound control shows
                ' the raw date text unless its binding converts it.
                Me.RaisePropertyChanged(StringLookup.dc(1078675761))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=76)>  _
        Public Property FechaMatrimonio() As String
            Get
                Return Me.fechaMatrimonioField
            End Get
            Set
                Me.fechaMatrimonioField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078675662))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=77)>  _
        Public Property FechaNacimiento() As String
            Get
                ' Returns Nothing both when the element was missing and when a caller assigned
                ' Nothing. The two cases cannot be told apart here.
                Return Me.fechaNacimientoField
            End Get
            Set
                Me.fechaNacimientoField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078675704))
            End Set
        End Property
        
        ''' <summary>
        ''' base64Binary makes XmlSerializer encode the array as base64 text on write and decode it
        ''' on read. A Nothing array is left out of the output, and an empty array writes an empty
        ''' element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="base64Binary", Order:=78)>  _
        Public Property Firma() As Byte()
            Get
                ' The stored array itself is returned, not a copy. Changing bytes in place alters
                ' this record's data without raising PropertyChanged. Only assigning a new array
                ' through the setter notifies listeners.
                Return Me.firmaField
            End Get
            Set
                ' The caller's array is kept by reference. Later changes the caller makes to that
                ' same array show up here without notice.
                Me.firmaField = value
                ' Assigning New Byte() {1, 2, 3} writes the element text AQID on the next
                ' serialization. Four bytes {1, 2, 3, 4} give AQIDBA==, padded to a multiple of
                ' four characters.
                Me.RaisePropertyChanged(StringLookup.dc(1078675682))
            End Set
        End Property
        
        ''' <summary>
        ''' FirmaElectronica is a plain string element at Order 79, between the two base64 elements
        ''' Firma at 78 and Fotografia at 80.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=79)>  _
        Public Property FirmaElectronica() As String
            Get
                Return Me.firmaElectronicaField
            End Get
            Set
                Me.firmaElectronicaField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078675606))
            End Set
        End Property
        
        ''' <summary>
        ''' Fotografia follows the same rules as Firma: base64 on the wire, shared array reference,
        ''' and notification only when the whole array is replaced.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="base64Binary", Order:=80)>  _
        Public Property Fotografia() As Byte()
            Get
                ' A caller that needs an independent copy must clone the returned array itself
                ' before editing it.
                Return Me.fotografiaField
            End Get
            Set
                ' Replacing the photo raises PropertyChanged once for the property as a whole. A
                ' bound picture control has to rebuild its image from the new bytes itself.
                Me.fotografiaField = value
                ' The serializer decodes the base64 text before calling this setter. Malformed
                ' text in the Fotografia element makes deserialization fail instead of storing
                ' partial bytes here.
                Me.RaisePropertyChanged(StringLookup.dc(1078675585))
            End Set
        End Property
        
        ''' <summary>
        ''' Genero at Order 81 pairs with CodigoGenero at 28, and it is stored separately from Sexo.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=81)>  _
        Public Property Genero() As String
            Get
                Return Me.generoField
            End Get
            Set
                Me.generoField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078675630))
            End Set
        End Property
        
        ''' <summary>
        ''' GrupoEtnico at Order 82 pairs with CodigoGrupoEtnico at 29.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=82)>  _
        Public Property GrupoEtnico() As String
            Get
                Return Me.grupoEtnicoField
            End Get
            Set
                Me.grupoEtnicoField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078675619))
            End Set
        End Property
        
        ''' <summary>
        ''' IndividualDactilar has no codigo counterpart, so its text is the only form this record
        ''' holds for it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=83)>  _
        Public Property IndividualDactilar() As String
            Get
                Return Me.individualDactilarField
            End Get
            Set
                Me.individualDactilarField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078675537))
            End Set
        End Property
        
        ''' <summary>
        ''' Instruccion at Order 84 pairs with CodigoInstruccion at 30.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=84)>  _
        Public Property Instruccion() As String
            Get
                Return Me.instruccionField
            End Get
            Set
                Me.instruccionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078675574))
            End Set
        End Property
        
        ''' <summary>
        ''' LugarDefuncion at 85 opens the lugar text block. Its code CodigoLugarDefuncion is at 31,
        ''' 54 places earlier.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=85)>  _
        Public Property LugarDefuncion() As String
            Get
                Return Me.lugarDefuncionField
            End Get
            Set
                Me.lugarDefuncionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078675556))
            End Set
        End Property
        
        ''' <summary>
        ''' LugarFallecimiento at 86 and LugarDefuncion at 85 are separate elements. Filling one
        ''' leaves the other Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=86)>  _
        Public Property LugarFallecimiento() As String
            Get
                Return Me.lugarFallecimientoField
            End Get
            Set
                Me.lugarFallecimientoField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078675473))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=87)>  _
        Public Property LugarInscripcion() As String
            Get
                Return Me.lugarInscripcionField
            End Get
            Set
                Me.lugarInscripcionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078675510))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=88)>  _
        Public Property LugarInscripcionGenero() As String
            Get
                Return Me.lugarInscripcionGeneroField
            End Get
            Set
                Me.lugarInscripcionGeneroField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078675489))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=89)>  _
        Public Property LugarMatrimonio() As String
            Get
                Return Me.lugarMatrimonioField
            End Get
            Set
                Me.lugarMatrimonioField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676418))
            End Set
        End Property
        
        ''' <summary>
        ''' LugarNacimiento at Order 90 is the last lugar element, and NUI follows at 91.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=90)>  _
        Public Property LugarNacimiento() As String
            Get
                Return Me.lugarNacimientoField
            End Get
            Set
                Me.lugarNacimientoField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676460))
            End Set
        End Property
        
        ''' <summary>
        ''' NUI sits at Order 91, ahead of Nacionalidad at 92, because ordinal comparison puts the
        ''' uppercase U before the lowercase a. Reordering these by case-insensitive sort would
        ''' change the element sequence.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=91)>  _
        Public Property NUI() As String
            Get
                ' The number is returned as the exact text received, for example "0012345" keeps
                ' its leading zeros.
                Return Me.nUIField
            End Get
            Set
                ' Values are kept exactly as passed. This setter does not trim, pad or check the
                ' number.
                Me.nUIField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676374))
            End Set
        End Property
        
        ''' <summary>
        ''' Nacionalidad at Order 92 pairs with CodigoNacionalidad at 37.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=92)>  _
        Public Property Nacionalidad() As String
            Get
                Return Me.nacionalidadField
            End Get
            Set
                Me.nacionalidadField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676364))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=93)>  _
        Public Property NacionalidadMadre() As String
            Get
                Return Me.nacionalidadMadreField
            End Get
            Set
                Me.nacionalidadMadreField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676411))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=94)>  _
        Public Property NacionalidadPadre() As String
            Get
                Return Me.nacionalidadPadreField
            End Get
            Set
                Me.nacionalidadPadreField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676387))
            End Set
        End Property
        
        ''' <summary>
        ''' Nombre (Order 95) and Nombres (Order 98) are two distinct elements. Setting one never
        ''' fills the other.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=95)>  _
        Public Property Nombre() As String
            Get
                ' Returns Nothing unless the Nombre element itself was present. A response that
                ' fills only Nombres leaves this Nothing.
                Return Me.nombreField
            End Get
            Set
                Me.nombreField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078666749))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=96)>  _
        Public Property NombreMadre() As String
            Get
                Return Me.nombreMadreField
            End Get
            Set
                Me.nombreMadreField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676299))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=97)>  _
        Public Property NombrePadre() As String
            Get
                Return Me.nombrePadreField
            End Get
            Set
                Me.nombrePadreField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676345))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=98)>  _
        Public Property Nombres() As String
            Get
                ' Nombres is read independently of Apellidos at Order 4. Nothing combines the two
                ' into one name.
                Return Me.nombresField
            End Get
            Set
                Me.nombresField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676327))
            End Set
        End Property
        
        ''' <summary>
        ''' NuiConyuge, NuiMadre and NuiPadre are independent strings. Nothing here ties them to
        ''' Conyuge, NombreMadre or NombrePadre, or checks that a number and its name belong
        ''' together.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=99)>  _
        Public Property NuiConyuge() As String
            Get
                Return Me.nuiConyugeField
            End Get
            Set
                Me.nuiConyugeField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676249))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=100)>  _
        Public Property NuiMadre() As String
            Get
                Return Me.nuiMadreField
            End Get
            Set
                Me.nuiMadreField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676230))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=101)>  _
        Public Property NuiPadre() As String
            Get
                Return Me.nuiPadreField
            End Get
            Set
                Me.nuiPadreField = value
                ' Assigning NuiPadre notifies only under its own key. A view that shows
                ' NombrePadre beside it is not told to refresh.
                Me.RaisePropertyChanged(StringLookup.dc(1078676281))
            End Set
        End Property
        
        ''' <summary>
        ''' NumeroCasa is a string, so values with letters or separators keep their exact text.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=102)>  _
        Public Property NumeroCasa() As String
            Get
                ' The getter returns the stored text, which may be Nothing when the element was
                ' absent.
                Return Me.numeroCasaField
            End Get
            Set
                ' A value such as "12-A" is stored exactly as given. No numeric parsing happens
                ' here.
                Me.numeroCasaField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676264))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=103)>  _
        Public Property Observacion() As String
            Get
                ' Observacion is free text at Order 103, and any length or content is stored
                ' unchanged.
                Return Me.observacionField
            End Get
            Set
                Me.observacionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676185))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=104)>  _
        Public Property ObservacionInstitucion() As String
            Get
                ' ObservacionInstitucion at Order 104 is a separate element from Observacion, and
                ' neither setter touches the other's field.
                Return Me.observacionInstitucionField
            End Get
            Set
                Me.observacionInstitucionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676167))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=105)>  _
        Public Property Pagina() As String
            Get
                ' Pagina at Order 105 belongs with Tomo at 132 and Acta at 0. Nothing here ties
                ' the three together.
                Return Me.paginaField
            End Get
            Set
                Me.paginaField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676200))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=106)>  _
        Public Property PaginaDefuncion() As String
            Get
                Return Me.paginaDefuncionField
            End Get
            Set
                Me.paginaDefuncionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676125))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=107)>  _
        Public Property PaginaMatrimonio() As String
            Get
                Return Me.paginaMatrimonioField
            End Get
            Set
                Me.paginaMatrimonioField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676103))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=108)>  _
        Public Property PaisDomicilio() As String
            Get
                ' PaisDomicilio at Order 108 is CodigoPaisDomicilio's 40 plus 68.
                Return Me.paisDomicilioField
            End Get
            Set
                Me.paisDomicilioField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676142))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=109)>  _
        Public Property PaisFallecimiento() As String
            Get
                Return Me.paisFallecimientoField
            End Get
            Set
                Me.paisFallecimientoField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676058))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=110)>  _
        Public Property PaisInscripcion() As String
            Get
                Return Me.paisInscripcionField
            End Get
            Set
                Me.paisInscripcionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676034))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=111)>  _
        Public Property PaisInscripcionDefuncion() As String
            Get
                Return Me.paisInscripcionDefuncionField
            End Get
            Set
                Me.paisInscripcionDefuncionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676076))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=112)>  _
        Public Property PaisInscripcionGenero() As String
            Get
                Return Me.paisInscripcionGeneroField
            End Get
            Set
                Me.paisInscripcionGeneroField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078675983))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=113)>  _
        Public Property PaisMatrimonio() As String
            Get
                Return Me.paisMatrimonioField
            End Get
            Set
                Me.paisMatrimonioField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676019))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=114)>  _
        Public Property PaisNacimiento() As String
            Get
                Return Me.paisNacimientoField
            End Get
            Set
                Me.paisNacimientoField = value
                ' PaisNacimiento at Order 114 closes the pais text block and pairs with
                ' CodigoPaisNacimiento at 46.
                Me.RaisePropertyChanged(StringLookup.dc(1078676956))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=115)>  _
        Public Property ParroquiaDomicilio() As String
            Get
                ' ParroquiaDomicilio at Order 115 pairs with CodigoParroquiaDomicilio at 47.
                Return Me.parroquiaDomicilioField
            End Get
            Set
                Me.parroquiaDomicilioField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676937))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=116)>  _
        Public Property ParroquiaFallecimiento() As String
            Get
                Return Me.parroquiaFallecimientoField
            End Get
            Set
                Me.parroquiaFallecimientoField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676974))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=117)>  _
        Public Property ParroquiaInscripcion() As String
            Get
                Return Me.parroquiaInscripcionField
            End Get
            Set
                Me.parroquiaInscripcionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676883))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=118)>  _
        Public Property ParroquiaInscripcionDefuncion() As String
            Get
                Return Me.parroquiaInscripcionDefuncionField
            End Get
            Set
                Me.parroquiaInscripcionDefuncionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676918))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=119)>  _
        Public Property ParroquiaInscripcionGenero() As String
            Get
                Return Me.parroquiaInscripcionGeneroField
            End Get
            Set
                Me.parroquiaInscripcionGeneroField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676818))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=120)>  _
        Public Property ParroquiaMatrimonio() As String
            Get
                Return Me.parroquiaMatrimonioField
            End Get
            Set
                Me.parroquiaMatrimonioField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676851))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=121)>  _
        Public Property ParroquiaNacimiento() As String
            Get
                Return Me.parroquiaNacimientoField
            End Get
            Set
                Me.parroquiaNacimientoField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676761))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=122)>  _
        Public Property Profesion() As String
            Get
                ' Profesion at Order 122 sits between the parroquia and provincia text blocks,
                ' mirroring CodigoProfesion at 54 between their code blocks.
                Return Me.profesionField
            End Get
            Set
                Me.profesionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676799))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=123)>  _
        Public Property ProvinciaDomicilio() As String
            Get
                ' ProvinciaDomicilio at Order 123 pairs with CodigoProvinciaDomicilio at 55.
                Return Me.provinciaDomicilioField
            End Get
            Set
                Me.provinciaDomicilioField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676783))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=124)>  _
        Public Property ProvinciaFallecimiento() As String
            Get
                Return Me.provinciaFallecimientoField
            End Get
            Set
                Me.provinciaFallecimientoField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676692))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=125)>  _
        Public Property ProvinciaInscripcion() As String
            Get
                Return Me.provinciaInscripcionField
            End Get
            Set
                Me.provinciaInscripcionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676729))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=126)>  _
        Public Property ProvinciaInscripcionDefuncion() As String
            Get
                Return Me.provinciaInscripcionDefuncionField
            End Get
            Set
                Me.provinciaInscripcionDefuncionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676636))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=127)>  _
        Public Property ProvinciaInscripcionGenero() As String
            Get
                Return Me.provinciaInscripcionGeneroField
            End Get
            Set
                Me.provinciaInscripcionGeneroField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676664))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=128)>  _
        Public Property ProvinciaMatrimonio() As String
            Get
                Return Me.provinciaMatrimonioField
            End Get
            Set
                Me.provinciaMatrimonioField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676569))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=129)>  _
        Public Property ProvinciaNacimiento() As String
            Get
                Return Me.provinciaNacimientoField
            End Get
            Set
                Me.provinciaNacimientoField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676607))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=130)>  _
        Public Property Sexo() As String
            Get
                ' Sexo at Order 130 pairs with CodigoSexo at 62. It is independent of Genero at
                ' 81.
                Return Me.sexoField
            End Get
            Set
                Me.sexoField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676581))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=131)>  _
        Public Property TipoCedula() As String
            Get
                ' TipoCedula at Order 131 pairs with CodigoTipoCedula at 63, the last of the
                ' 68-place pairs.
                Return Me.tipoCedulaField
            End Get
            Set
                Me.tipoCedulaField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676504))
            End Set
        End Property
        
        ''' <summary>
        ''' Tomo, Pagina and Acta are separate string elements for the base record, and the
        ''' Defuncion and Matrimonio variants are separate again. Each of them notifies only under
        ''' its own name.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=132)>  _
        Public Property Tomo() As String
            Get
                ' Tomo at Order 132 starts the last three elements: Tomo, TomoDefuncion and
                ' TomoMatrimonio.
                Return Me.tomoField
            End Get
            Set
                Me.tomoField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676489))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=133)>  _
        Public Property TomoDefuncion() As String
            Get
                ' Returns only the Defuncion variant, never falling back to Tomo when this one is
                ' Nothing.
                Return Me.tomoDefuncionField
            End Get
            Set
                Me.tomoDefuncionField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078676540))
            End Set
        End Property
        
        ''' <summary>
        ''' TomoMatrimonio holds the highest Order, 134. A property added after it needs a value
        ''' above 134 to be written last.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=134)>  _
        Public Property TomoMatrimonio() As String
            Get
                ' This class declares no Equals override, so two records read from identical XML
                ' still compare unequal with Equals.
                Return Me.tomoMatrimonioField
            End Get
            Set
                ' This store is the last field write in the class by Order. After it, the only
                ' remaining step of a setter is the notification.
                Me.tomoMatrimonioField = value
                ' As with every setter here, the event is raised after the store and reaches only
                ' handlers attached at that moment.
                Me.RaisePropertyChanged(StringLookup.dc(1078676520))
            End Set
        End Property
        
        ''' <summary>
        ''' The event is declared with Global.System so the name resolves from the root and not
        ''' through any nested namespace called System.
        ''' </summary>
        Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' This is Protected so that derived classes can report changes to their own properties
        ''' under the same event.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' RaiseEvent does nothing when no handler is attached, so setting properties before
            ' any binding exists is harmless.
            RaiseEvent PropertyChanged(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
