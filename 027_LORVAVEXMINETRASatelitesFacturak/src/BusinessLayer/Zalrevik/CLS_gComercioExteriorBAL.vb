' Builds the layout of three module books for a foreign-trade complement and sends data work to
' one DAO. GetBookStructure, GetBookStructure2 and GetBookStructure3 each fill a CLS_BookInfo and
' a CLS_Template, take the template's fields from a private builder, and wrap both in a
' CLS_BookStructure. The builders read every field key through the Overridable FieldName
' properties, which hand out the Object fields created with the instance as their typed FieldNames
' classes. Reads and the three Save_ inserts go straight to _ComercioExteriorDAO, and
' DeleteComercioExterior runs its command on the connection string held by that same DAO, so
' setting ConnectionString once points both at one database. ChangeHelpMoneda works apart from
' that DAO and applies one help key to each series book id it is given.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_eFacturaDAO
Imports LORVAVEX.EVRERA.DataAccess

Namespace BusinessLayer.Zalrevik

    ''' <summary>
    ''' Business layer for the foreign-trade complement. It builds three module books (complement
    ''' header, goods, specific description) with their field templates, and forwards reads, inserts
    ''' and deletes to CLS_gComercioExteriorDAO. The first template also carries the party and
    ''' address fields, which have no book of their own.
    ''' </summary>
    Public Class CLS_gComercioExteriorBAL
        ''' <summary>
        ''' Public and assignable, so a caller can swap in another DAO instance. ConnectionString,
        ''' the ComercioExteriorDAO property, the table names used by DeleteComercioExterior and
        ''' every read and insert all follow whatever instance this field holds at the moment of the
        ''' call.
        ''' </summary>
        Public _ComercioExteriorDAO As LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Guardata.CLS_gComercioExteriorDAO
        ''' <summary>
        ''' All three book structures share this template version and the Modulo value below.
        ''' </summary>
        Public _Version As String = p.a(917186968)
        ''' <summary>
        ''' Set once, when the instance is created. Each book reads it through the Modulo property
        ''' rather than this field, so a derived class that overrides Modulo takes precedence over
        ''' the value stored here.
        ''' </summary>
        Public _Modulo As String = m.rr()
        ''' <summary>
        ''' Stored once per instance and read through BookName; because it is Public, a new value
        ''' assigned before GetBookStructure is picked up by the next build.
        ''' </summary>
        Public _BookName As String = p.a(917052670)
        ''' <summary>
        ''' Holds the goods book name read through BookName2 by GetBookStructure2.
        ''' </summary>
        Public _BookName2 As String = p.a(917052614)
        ''' <summary>
        ''' Holds the specific description book name read through BookName3 by GetBookStructure3.
        ''' </summary>
        Public _BookName3 As String = p.a(917052601)
        ''' <summary>
        ''' The m_FieldName fields are declared as Object. The typed FieldName... properties below
        ''' hand them out as their nested FieldNames types, and the template builders read every
        ''' field key through those properties. Only the first three have a book each. FieldName4 to
        ''' FieldName10 supply keys to the first template only.
        ''' </summary>
        Public m_FieldName As Object = New CLS_ComercioExteriorInfo.FieldNames
        ''' <summary>
        ''' Its keys are used by GetTemplateFields2 alone, which takes all seven goods keys from it.
        ''' </summary>
        Public m_FieldName2 As Object = New CLS_Mercancia.FieldNames
        ''' <summary>
        ''' Its keys are used by GetTemplateFields3 alone, which takes five keys from it.
        ''' </summary>
        Public m_FieldName3 As Object = New CLS_DescripcionEspecifica.FieldNames
        ''' <summary>
        ''' The party and address objects contribute unequal numbers of keys to the header template:
        ''' FieldName4 gives only Curp, FieldName5 gives two, FieldName6 gives two, FieldName7 gives
        ''' four, and FieldName8 to FieldName10 give ten address keys each. Together with the
        ''' fifteen from m_FieldName that makes the 54 header fields.
        ''' </summary>
        Public m_FieldName4 As Object = New CLS_Emisor.FieldNames
        Public m_FieldName5 As Object = New CLS_Propietario.FieldNames
        Public m_FieldName6 As Object = New CLS_Receptor.FieldNames
        Public m_FieldName7 As Object = New CLS_Destinatario.FieldNames
        Public m_FieldName8 As Object = New CLS_DomicilioEmisor.FieldNames
        Public m_FieldName9 As Object = New CLS_DomicilioReceptor.FieldNames
        Public m_FieldName10 As Object = New CLS_DomicilioDestinatario.FieldNames

        ''' <summary>
        ''' This DAO is the single data-access object for the class; every read, insert and delete
        ''' goes through it.
        ''' </summary>
        Public Sub New()
            ' Created once per instance, with no connection string assigned here. Until
            ' ConnectionString is set on this object, the DAO keeps whatever state its own
            ' constructor leaves, and both the data calls and DeleteComercioExterior use that.
            _ComercioExteriorDAO = New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Guardata.CLS_gComercioExteriorDAO
        End Sub

        ''' <summary>
        ''' Pass-through to the DAO. No filtering, checking or caching happens here, and the list is
        ''' whatever the DAO returns for the two ids.
        ''' </summary>
        Public Function GetComplementoByOperationId(OperationBookId As Integer, OperationId As Integer) As List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_ComercioExteriorInfo)
            ' The ids go to the DAO in the order received, book id first, so ids swapped at a call
            ' site reach the query swapped as well.
            Return _ComercioExteriorDAO.GetComplementoByOperationId(OperationBookId, OperationId)
        End Function

#Region "Propiedades"
        ''' <summary>
        ''' The connection string lives only on the DAO and this property has no storage of its own.
        ''' Setting it here is what points the DAO calls and DeleteComercioExterior at a database.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return _ComercioExteriorDAO.ConnectionString
            End Get
            Set(ByVal value As String)
                ' No check is made on value here; Nothing or an empty string is handed to the DAO
                ' as given, and later calls use it as is.
                _ComercioExteriorDAO.ConnectionString = value
            End Set
        End Property
        ''' <summary>
        ''' Declared without an As clause, so it returns Object. Callers reach the DAO members only
        ''' by casting or late binding, and they get the same instance that every call in this class
        ''' uses.
        ''' </summary>
        Public Overridable ReadOnly Property ComercioExteriorDAO()
            Get
                Return _ComercioExteriorDAO
            End Get
        End Property
        ''' <summary>
        ''' Overridable, and GetBookStructure reads the name through this property for the book
        ''' name, the book description and the template description, so a derived class that
        ''' overrides it changes all three at once.
        ''' </summary>
        Public Overridable ReadOnly Property BookName() As String
            Get
                Return _BookName
            End Get
        End Property
        ''' <summary>
        ''' GetBookStructure2 reads this property for its name and both descriptions; an override
        ''' renames the goods book without touching the other two.
        ''' </summary>
        Public Overridable ReadOnly Property BookName2() As String
            Get
                Return _BookName2
            End Get
        End Property
        ''' <summary>
        ''' GetBookStructure3 reads this property for its name and both descriptions; an override
        ''' renames the specific description book alone.
        ''' </summary>
        Public Overridable ReadOnly Property BookName3() As String
            Get
                Return _BookName3
            End Get
        End Property

        Public Overridable ReadOnly Property FieldNames() As CLS_ComercioExteriorInfo
            Get
                Return m_FieldName
            End Get
        End Property

        Public Overridable ReadOnly Property FieldNames2() As CLS_Mercancia
            Get
                Return m_FieldName2
            End Get
        End Property

        Public Overridable ReadOnly Property FieldNames3() As CLS_DescripcionEspecifica
            Get
                Return m_FieldName3
            End Get
        End Property

        ''' <summary>
        ''' Hands out the Object field as CLS_ComercioExteriorInfo.FieldNames, which works because
        ''' the field was created as that type. GetTemplateFields reads fifteen keys through here on
        ''' every build, so an override supplies different keys to those fields.
        ''' </summary>
        Public Overridable ReadOnly Property FieldName() As CLS_ComercioExteriorInfo.FieldNames
            Get
                Return m_FieldName
            End Get
        End Property

        ''' <summary>
        ''' Hands out m_FieldName2 as its typed FieldNames class. GetTemplateFields2 reads all seven
        ''' goods keys through this property, so an override changes every goods field key.
        ''' </summary>
        Public Overridable ReadOnly Property FieldName2() As CLS_Mercancia.FieldNames
            Get
                Return m_FieldName2
            End Get
        End Property

        ''' <summary>
        ''' Hands out m_FieldName3 as its typed FieldNames class; GetTemplateFields3 reads its five
        ''' keys through this property.
        ''' </summary>
        Public Overridable ReadOnly Property FieldName3() As CLS_DescripcionEspecifica.FieldNames
            Get
                Return m_FieldName3
            End Get
        End Property

        ''' <summary>
        ''' Only the Emisor Curp key, at TabIndex 12, is read through this property, so an override
        ''' affects that single field.
        ''' </summary>
        Public Overridable ReadOnly Property FieldName4() As CLS_Emisor.FieldNames
            Get
                Return m_FieldName4
            End Get
        End Property

        ''' <summary>
        ''' Read for the two Propietario keys at TabIndex 53 and 54, the last two fields of the
        ''' header template.
        ''' </summary>
        Public Overridable ReadOnly Property FieldName5() As CLS_Propietario.FieldNames
            Get
                Return m_FieldName5
            End Get
        End Property

        ''' <summary>
        ''' Read for the Receptor Curp and NumRegIdTrib keys at TabIndex 13 and 14.
        ''' </summary>
        Public Overridable ReadOnly Property FieldName6() As CLS_Receptor.FieldNames
            Get
                Return m_FieldName6
            End Get
        End Property

        ''' <summary>
        ''' Read for four Destinatario keys, NumRegIdTrib, Rfc, Curp and Nombre, at TabIndex 15 to
        ''' 18.
        ''' </summary>
        Public Overridable ReadOnly Property FieldName7() As CLS_Destinatario.FieldNames
            Get
                Return m_FieldName7
            End Get
        End Property

        ''' <summary>
        ''' An override of this property changes the keys of the ten Emisor address fields, TabIndex
        ''' 33 to 42.
        ''' </summary>
        Public Overridable ReadOnly Property FieldName8() As CLS_DomicilioEmisor.FieldNames
            Get
                Return m_FieldName8
            End Get
        End Property

        ''' <summary>
        ''' An override of this property changes the keys of the ten Receptor address fields,
        ''' TabIndex 43 to 52.
        ''' </summary>
        Public Overridable ReadOnly Property FieldName9() As CLS_DomicilioReceptor.FieldNames
            Get
                Return m_FieldName9
            End Get
        End Property

        ''' <summary>
        ''' An override of this property changes the keys of the ten Destinatario address fields,
        ''' TabIndex 19 to 28, which come before the Emisor and Receptor address blocks in tab
        ''' order.
        ''' </summary>
        Public Overridable ReadOnly Property FieldName10() As CLS_DomicilioDestinatario.FieldNames
            Get
                Return m_FieldName10
            End Get
        End Property

        ''' <summary>
        ''' Each of the three book builders sets ModuleName from this property, so an override moves
        ''' all three books to another module together.
        ''' </summary>
        Public Overridable ReadOnly Property Modulo() As String
            Get
                Return _Modulo
            End Get
        End Property

#End Region

#Region "Metodos"

#Region "Estructuras e instalacion del modulo"
        ''' <summary>
        ''' Builds the module book for the complement header. Book name, book description and
        ''' template description all come from BookName, and the fields come from GetTemplateFields.
        ''' Any failure, including one raised while building the fields, is rethrown inside a
        ''' formatted message with the original kept as the inner exception.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' Starts as Nothing, but the method reaches Return only after the constructor has
            ' assigned it, because every failure in the Try leaves through the Throw in the Catch.
            Dim oBIN As CLS_BookStructure = Nothing
            Try
                ' A fresh book, template and field collection are built on every call; nothing is
                ' cached, so repeated calls give separate objects built from the same values.
                Dim oBook As New CLS_BookInfo
                With oBook
                    ' IsForModule marks this as a module book, and ModuleName ties it to Modulo,
                    ' which all three books share.
                    .Description = BookName
                    .IsForModule = True
                    .Name = BookName
                    .IsForModule = True
                    .ModuleName = Modulo
                End With
                Dim oTemplate As New CLS_Template
                With oTemplate
                    .Description = BookName
                    ' The full 54-field build runs at this line, so any exception raised while
                    ' reading a key or setting a field surfaces here and is wrapped by the Catch
                    ' below.
                    .Fields = GetTemplateFields()
                    ' Read from the field, not through a property, so the Version comes from
                    ' whatever _Version holds when this line runs.
                    .Version = _Version
                End With
                ' AssemblyName is passed through unchanged; nothing in this method checks it for
                ' Nothing or an empty string.
                oBIN = New CLS_BookStructure(AssemblyName, oBook, p.a(917231343), oTemplate)
            Catch ex As Exception
                ' When the failure happened while building fields, the inner exception kept here
                ' is the message-only exception created by GetTemplateFields, not the first one
                ' raised; a failure elsewhere in the Try keeps the original exception as inner.
                Throw New Exception(String.Format(p.a(917075995), ex.Message), ex)
            End Try

            Return oBIN
        End Function
        ''' <summary>
        ''' Builds the 54 fields of the complement header book. TabIndex follows the order of Add,
        ''' and Coord_Y is 20 times TabIndex. For example, TabIndex 30 sits at Coord_Y 600, and the
        ''' last field, TabIndex 54, sits at 1080. A field appended at the end keeps this layout
        ''' with TabIndex 55 at Coord_Y 1100. Every field uses Width 112 and SectionType "E".
        ''' </summary>
        Private Function GetTemplateFields() As CLS_Template_Field_Collection
            Try
                ' Fields are appended in TabIndex order, so the order of Add calls and the
                ' TabIndex values agree from 1 to 54 in this collection.
                Dim oFCol As New CLS_Template_Field_Collection
                Dim oField As New CLS_Template_Fields
                ' The Version field is read-only yet mandatory, so its value comes from
                ' DefaultValue rather than from the user.
                With oField
                    .Coord_X = 5
                    .Coord_Y = 20
                    ' Description and FieldName receive the same key in every field of all three
                    ' templates in this class.
                    .Description = FieldName.Version
                    .FieldName = FieldName.Version
                    ' The first of the two field type keys in this class; 47 of the 54 header
                    ' fields use it, and the other seven use the second key.
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 50
                    .isMandatory = True
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 1
                    .Width = 112
                    ' Version is the only header field with both Read_Only and isMandatory set to
                    ' True, and the only one whose DefaultValue comes from a key rather than the
                    ' number 0.
                    .DefaultValue = p.a(917061734)
                    .Documentation = p.a(917063598)
                End With
                oFCol.Add(oField)

                Dim oField2 As New CLS_Template_Fields
                ' TipoOperacion is a one-character entry and the first mandatory field the user
                ' actually fills in.
                With oField2
                    .Coord_X = 5
                    .Coord_Y = 40
                    .Description = FieldName.TipoOperacion
                    .FieldName = FieldName.TipoOperacion
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 1
                    .isMandatory = True
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 2
                    .Width = 112
                    .Documentation = p.a(917186890)
                End With
                oFCol.Add(oField2)


                Dim oField3 As New CLS_Template_Fields
                With oField3
                    .Coord_X = 5
                    .Coord_Y = 60
                    .Description = FieldName.ClaveDePedimento
                    .FieldName = FieldName.ClaveDePedimento
                    .FieldType = p.a(917076214)
                    .Hide = False
                    ' From here to TabIndex 13 every field is optional; the next mandatory field
                    ' is the Receptor NumRegIdTrib at TabIndex 14, Coord_Y 280.
                    .Length = 2
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 3
                    .Width = 112
                    .Documentation = p.a(917186693)
                End With
                oFCol.Add(oField3)

                Dim oField4 As New CLS_Template_Fields
                ' CertificadoOrigen uses the second field type key with Length 1, the same as
                ' Subdivision at TabIndex 8.
                With oField4
                    .Coord_X = 5
                    .Coord_Y = 80
                    .Description = FieldName.CertificadoOrigen
                    .FieldName = FieldName.CertificadoOrigen
                    .FieldType = p.a(917076158)
                    .Hide = False
                    .Length = 1
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 4
                    .Width = 112
                    .Documentation = p.a(917187573)
                End With
                oFCol.Add(oField4)

                Dim oField5 As New CLS_Template_Fields
                With oField5
                    .Coord_X = 5
                    .Coord_Y = 100
                    .Description = FieldName.NumCertificadoOrigen
                    .FieldName = FieldName.NumCertificadoOrigen
                    .FieldType = p.a(917076214)
                    .Hide = False
                    ' NumCertificadoOrigen allows 40 characters, the same limit as both
                    ' NumRegIdTrib fields and as NumeroSerie in the specific description template.
                    .Length = 40
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 5
                    .Width = 112
                    .Documentation = p.a(917187327)
                End With
                oFCol.Add(oField5)

                Dim oField6 As New CLS_Template_Fields
                With oField6
                    .Coord_X = 5
                    .Coord_Y = 120
                    .Description = FieldName.NumeroExportadorConfiable
                    .FieldName = FieldName.NumeroExportadorConfiable
                    .FieldType = p.a(917076214)
                    .Hide = False
                    ' Length 50 here matches Version, TipoCambioUSD, TotalUSD and the two hidden
                    ' id fields at TabIndex 30 and 31.
                    .Length = 50
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 6
                    .Width = 112
                    .Documentation = p.a(917187135)
                End With
                oFCol.Add(oField6)

                Dim oField7 As New CLS_Template_Fields
                With oField7
                    .Coord_X = 5
                    .Coord_Y = 140
                    .Description = FieldName.Incoterm
                    .FieldName = FieldName.Incoterm
                    .FieldType = p.a(917076214)
                    .Hide = False
                    ' Incoterm is capped at 3 characters, the same limit used by the Pais field of
                    ' each address block.
                    .Length = 3
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 7
                    .Width = 112
                    .Documentation = p.a(917187912)
                End With
                oFCol.Add(oField7)

                Dim oField8 As New CLS_Template_Fields
                With oField8
                    .Coord_X = 5
                    .Coord_Y = 160
                    .Description = FieldName.Subdivision
                    .FieldName = FieldName.Subdivision
                    .FieldType = p.a(917076158)
                    .Hide = False
                    .Length = 1
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 8
                    .Width = 112
                    .Documentation = p.a(917187858)
                End With
                oFCol.Add(oField8)

                Dim oField9 As New CLS_Template_Fields
                With oField9
                    .Coord_X = 5
                    .Coord_Y = 180
                    .Description = FieldName.Observaciones
                    .FieldName = FieldName.Observaciones
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 300
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 9
                    .Width = 112
                    .Documentation = p.a(917187734)
                End With
                oFCol.Add(oField9)

                Dim oField10 As New CLS_Template_Fields
                ' TipoCambioUSD and TotalUSD use the same type key as the hidden id fields, not
                ' the key used by the text fields.
                With oField10
                    .Coord_X = 5
                    .Coord_Y = 200
                    .Description = FieldName.TipoCambioUSD
                    .FieldName = FieldName.TipoCambioUSD
                    .FieldType = p.a(917076158)
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 10
                    .Width = 112
                    .Documentation = p.a(917188578)
                End With
                oFCol.Add(oField10)

                Dim oField11 As New CLS_Template_Fields
                With oField11
                    .Coord_X = 5
                    .Coord_Y = 220
                    .Description = FieldName.TotalUSD
                    .FieldName = FieldName.TotalUSD
                    .FieldType = p.a(917076158)
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 11
                    .Width = 112
                    .Documentation = p.a(917188434)
                End With
                oFCol.Add(oField11)

                ' From here the template takes keys from the party FieldNames objects. This field
                ' is Curp from the Emisor names (FieldName4), followed by the Receptor
                ' (FieldName6) and Destinatario (FieldName7) ids. Each key is read from its own
                ' object, so a name such as Curp gives one separate field per party.
                Dim oField12 As New CLS_Template_Fields
                With oField12
                    .Coord_X = 5
                    .Coord_Y = 240
                    .Description = FieldName4.Curp
                    .FieldName = FieldName4.Curp
                    .FieldType = p.a(917076214)
                    .Hide = False
                    ' All three Curp fields, at TabIndex 12, 13 and 17, are optional and capped at
                    ' 18 characters.
                    .Length = 18
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 12
                    .Width = 112
                    .Documentation = p.a(917188349)
                End With
                oFCol.Add(oField12)

                Dim oField13 As New CLS_Template_Fields
                With oField13
                    .Coord_X = 5
                    .Coord_Y = 260
                    .Description = FieldName6.Curp
                    .FieldName = FieldName6.Curp
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 18
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 13
                    .Width = 112
                    .Documentation = p.a(917188206)
                End With
                oFCol.Add(oField13)

                ' The Receptor NumRegIdTrib is mandatory, while the Destinatario NumRegIdTrib at
                ' TabIndex 15 is optional.
                Dim oField14 As New CLS_Template_Fields
                With oField14
                    .Coord_X = 5
                    .Coord_Y = 280
                    .Description = FieldName6.NumRegIdTrib
                    .FieldName = FieldName6.NumRegIdTrib
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 40
                    .isMandatory = True
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 14
                    .Width = 112
                    .Documentation = p.a(917188096)
                End With
                oFCol.Add(oField14)

                Dim oField15 As New CLS_Template_Fields
                With oField15
                    .Coord_X = 5
                    .Coord_Y = 300
                    .Description = FieldName7.NumRegIdTrib
                    .FieldName = FieldName7.NumRegIdTrib
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 40
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 15
                    .Width = 112
                    .Documentation = p.a(917180746)
                End With
                oFCol.Add(oField15)

                Dim oField16 As New CLS_Template_Fields
                With oField16
                    .Coord_X = 5
                    .Coord_Y = 320
                    ' Rfc appears once in this template, for the Destinatario, with Length 13; no
                    ' Rfc key is read from the Emisor or Receptor names objects.
                    .Description = FieldName7.Rfc
                    .FieldName = FieldName7.Rfc
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 13
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 16
                    .Width = 112
                    .Documentation = p.a(917180603)
                End With
                oFCol.Add(oField16)

                Dim oField17 As New CLS_Template_Fields
                With oField17
                    .Coord_X = 5
                    .Coord_Y = 340
                    .Description = FieldName7.Curp
                    .FieldName = FieldName7.Curp
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 18
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 17
                    .Width = 112
                    .Documentation = p.a(917180459)
                End With
                oFCol.Add(oField17)

                ' Nombre of the Destinatario shares the largest length in this template, 300, with
                ' Observaciones.
                Dim oField18 As New CLS_Template_Fields
                With oField18
                    .Coord_X = 5
                    .Coord_Y = 360
                    .Description = FieldName7.Nombre
                    .FieldName = FieldName7.Nombre
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 300
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 18
                    .Width = 112
                    .Documentation = p.a(917181378)
                End With
                oFCol.Add(oField18)

                ' This is the address block of the Destinatario (FieldName10), TabIndex 19 to 28.
                ' The Emisor block (FieldName8, from TabIndex 33) and the Receptor block
                ' (FieldName9, from TabIndex 43) repeat the same ten fields with the same lengths
                ' and the same Documentation keys. Calle is the only mandatory field in each
                ' block.
                Dim oField19 As New CLS_Template_Fields
                With oField19
                    .Coord_X = 5
                    .Coord_Y = 380
                    .Description = FieldName10.Calle
                    .FieldName = FieldName10.Calle
                    .FieldType = p.a(917076214)
                    .Hide = False
                    ' Calle allows 100 characters. At TabIndex 19 it sits at Coord_Y 380, and its
                    ' copies at TabIndex 33 and 43 sit at Coord_Y 660 and 860.
                    .Length = 100
                    .isMandatory = True
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 19
                    .Width = 112
                    .Documentation = p.a(917181252)
                End With
                oFCol.Add(oField19)

                Dim oField20 As New CLS_Template_Fields
                With oField20
                    .Coord_X = 5
                    .Coord_Y = 400
                    .Description = FieldName10.NumeroExterior
                    .FieldName = FieldName10.NumeroExterior
                    .FieldType = p.a(917076214)
                    .Hide = False
                    ' NumeroExterior and NumeroInterior both allow 55 characters and stay optional
                    ' in each of the three address blocks.
                    .Length = 55
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 20
                    .Width = 112
                    .Documentation = p.a(917181135)
                End With
                oFCol.Add(oField20)

                Dim oField21 As New CLS_Template_Fields
                With oField21
                    .Coord_X = 5
                    .Coord_Y = 420
                    .Description = FieldName10.NumeroInterior
                    .FieldName = FieldName10.NumeroInterior
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 55
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 21
                    .Width = 112
                    .Documentation = p.a(917181007)
                End With
                oFCol.Add(oField21)

                Dim oField22 As New CLS_Template_Fields
                With oField22
                    .Coord_X = 5
                    .Coord_Y = 440
                    .Description = FieldName10.Colonia
                    .FieldName = FieldName10.Colonia
                    .FieldType = p.a(917076214)
                    .Hide = False
                    ' Colonia, Localidad and Municipio each allow 120 characters in all three
                    ' address blocks.
                    .Length = 120
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 22
                    .Width = 112
                    .Documentation = p.a(917181906)
                End With
                oFCol.Add(oField22)

                Dim oField23 As New CLS_Template_Fields
                With oField23
                    .Coord_X = 5
                    .Coord_Y = 460
                    .Description = FieldName10.Localidad
                    .FieldName = FieldName10.Localidad
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 120
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 23
                    .Width = 112
                    .Documentation = p.a(917181739)
                End With
                oFCol.Add(oField23)

                Dim oField24 As New CLS_Template_Fields
                With oField24
                    .Coord_X = 5
                    .Coord_Y = 480
                    .Description = FieldName10.Referencia
                    .FieldName = FieldName10.Referencia
                    .FieldType = p.a(917076214)
                    .Hide = False
                    ' Referencia, at 250 characters, is the longest field of each address block.
                    .Length = 250
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 24
                    .Width = 112
                    .Documentation = p.a(917181576)
                End With
                oFCol.Add(oField24)

                Dim oField25 As New CLS_Template_Fields
                With oField25
                    .Coord_X = 5
                    .Coord_Y = 500
                    .Description = FieldName10.Municipio
                    .FieldName = FieldName10.Municipio
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 120
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 25
                    .Width = 112
                    .Documentation = p.a(917182403)
                End With
                oFCol.Add(oField25)

                Dim oField26 As New CLS_Template_Fields
                With oField26
                    .Coord_X = 5
                    .Coord_Y = 520
                    .Description = FieldName10.Estado
                    .FieldName = FieldName10.Estado
                    .FieldType = p.a(917076214)
                    .Hide = False
                    ' Estado allows 30 characters; the Pais and CodigoPostal fields after it allow
                    ' 3 and 12.
                    .Length = 30
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 26
                    .Width = 112
                    .Documentation = p.a(917182243)
                End With
                oFCol.Add(oField26)

                Dim oField27 As New CLS_Template_Fields
                With oField27
                    .Coord_X = 5
                    .Coord_Y = 540
                    .Description = FieldName10.Pais
                    .FieldName = FieldName10.Pais
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 3
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 27
                    .Width = 112
                    .Documentation = p.a(917182000)
                End With
                oFCol.Add(oField27)

                Dim oField28 As New CLS_Template_Fields
                With oField28
                    .Coord_X = 5
                    .Coord_Y = 560
                    .Description = FieldName10.CodigoPostal
                    .FieldName = FieldName10.CodigoPostal
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 12
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    ' CodigoPostal at TabIndex 28, Coord_Y 560, ends the Destinatario block; the
                    ' hidden id fields begin at TabIndex 29.
                    .TabIndex = 28
                    .Width = 112
                    .Documentation = p.a(917182791)
                End With
                oFCol.Add(oField28)

                ' OperacionId is hidden and read-only, so the user never sees or edits it. No
                ' Length is assigned here, unlike the two hidden id fields after it.
                Dim oField29 As New CLS_Template_Fields
                With oField29
                    .Coord_X = 5
                    .Coord_Y = 580
                    .Description = FieldName.OperacionId
                    .Documentation = p.a(917063567)
                    .FieldName = FieldName.OperacionId
                    ' OperacionId uses the second type key, as do the two hidden id fields after
                    ' it.
                    .FieldType = p.a(917076158)
                    .Hide = True
                    .isMandatory = False
                    .Letter = String.Empty
                    ' Read_Only is True here and on Version only, so these are the two header
                    ' fields the template marks as not editable.
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 29
                    .Width = 112
                End With
                oFCol.Add(oField29)

                ' OperacionBookId and OperacionGenericId are hidden but not read-only, and both
                ' start at DefaultValue 0. These two fields and MotivoTraslado sit at Coord_X 50
                ' instead of 5, and their Coord_Y still follows 20 times TabIndex.
                Dim oField30 As New CLS_Template_Fields
                With oField30
                    .Coord_X = 50
                    .Coord_Y = 600
                    .Description = FieldName.OperacionBookId
                    .Documentation = p.a(917063461)
                    .FieldName = FieldName.OperacionBookId
                    .FieldType = p.a(917076158)
                    .Hide = True
                    .Length = 50
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 30
                    .Width = 112
                    .DefaultValue = 0
                End With
                oFCol.Add(oField30)

                Dim oField31 As New CLS_Template_Fields
                With oField31
                    .Coord_X = 50
                    .Coord_Y = 620
                    .Description = FieldName.OperacionGenericId
                    .Documentation = p.a(917063422)
                    .FieldName = FieldName.OperacionGenericId
                    .FieldType = p.a(917076158)
                    .Hide = True
                    .Length = 50
                    .isMandatory = False
                    ' This is the only field in the header template with a non-empty Letter.
                    .Letter = p.a(917063310)
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 31
                    .Width = 112
                    .DefaultValue = 0
                End With
                oFCol.Add(oField31)

                ' MotivoTraslado is visible and optional, placed between the hidden ids and the
                ' Emisor address block.
                Dim oField32 As New CLS_Template_Fields
                With oField32
                    .Coord_X = 50
                    .Coord_Y = 640
                    .Description = FieldName.MotivoTraslado
                    .Documentation = p.a(917070810)
                    .FieldName = FieldName.MotivoTraslado
                    .FieldType = p.a(917076214)
                    .Hide = False
                    ' MotivoTraslado allows 100 characters, the same as each Calle field,
                    ' NoIdentificacion in the goods template and both Propietario fields.
                    .Length = 100
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 32
                    .Width = 112
                End With
                oFCol.Add(oField32)

                ' The Emisor address block, TabIndex 33 to 42, uses the same sizes and
                ' Documentation keys as the Destinatario block above.
                Dim oField33 As New CLS_Template_Fields
                With oField33
                    ' Coord_X goes back to 5 after the three fields at 50, and TabIndex 33 gives
                    ' Coord_Y 660 by the 20 times TabIndex rule.
                    .Coord_X = 5
                    .Coord_Y = 660
                    .Description = FieldName8.Calle
                    .FieldName = FieldName8.Calle
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 100
                    .isMandatory = True
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 33
                    .Width = 112
                    .Documentation = p.a(917181252)
                End With
                oFCol.Add(oField33)

                Dim oField34 As New CLS_Template_Fields
                With oField34
                    .Coord_X = 5
                    .Coord_Y = 680
                    .Description = FieldName8.NumeroExterior
                    .FieldName = FieldName8.NumeroExterior
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 55
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 34
                    .Width = 112
                    .Documentation = p.a(917181135)
                End With
                oFCol.Add(oField34)

                Dim oField35 As New CLS_Template_Fields
                With oField35
                    .Coord_X = 5
                    .Coord_Y = 700
                    .Description = FieldName8.NumeroInterior
                    .FieldName = FieldName8.NumeroInterior
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 55
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 35
                    .Width = 112
                    .Documentation = p.a(917181007)
                End With
                oFCol.Add(oField35)

                Dim oField36 As New CLS_Template_Fields
                With oField36
                    .Coord_X = 5
                    .Coord_Y = 720
                    .Description = FieldName8.Colonia
                    .FieldName = FieldName8.Colonia
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 120
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 36
                    .Width = 112
                    .Documentation = p.a(917181906)
                End With
                oFCol.Add(oField36)

                Dim oField37 As New CLS_Template_Fields
                With oField37
                    .Coord_X = 5
                    .Coord_Y = 740
                    .Description = FieldName8.Localidad
                    .FieldName = FieldName8.Localidad
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 120
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 37
                    .Width = 112
                    .Documentation = p.a(917181739)
                End With
                oFCol.Add(oField37)

                Dim oField38 As New CLS_Template_Fields
                With oField38
                    .Coord_X = 5
                    .Coord_Y = 760
                    .Description = FieldName8.Referencia
                    .FieldName = FieldName8.Referencia
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 250
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 38
                    .Width = 112
                    .Documentation = p.a(917181576)
                End With
                oFCol.Add(oField38)

                Dim oField39 As New CLS_Template_Fields
                With oField39
                    .Coord_X = 5
                    .Coord_Y = 780
                    .Description = FieldName8.Municipio
                    .FieldName = FieldName8.Municipio
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 120
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 39
                    .Width = 112
                    .Documentation = p.a(917182403)
                End With
                oFCol.Add(oField39)

                Dim oField40 As New CLS_Template_Fields
                With oField40
                    .Coord_X = 5
                    .Coord_Y = 800
                    .Description = FieldName8.Estado
                    .FieldName = FieldName8.Estado
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 30
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 40
                    .Width = 112
                    .Documentation = p.a(917182243)
                End With
                oFCol.Add(oField40)

                Dim oField41 As New CLS_Template_Fields
                With oField41
                    .Coord_X = 5
                    .Coord_Y = 820
                    .Description = FieldName8.Pais
                    .FieldName = FieldName8.Pais
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 3
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 41
                    .Width = 112
                    .Documentation = p.a(917182000)
                End With
                oFCol.Add(oField41)

                Dim oField42 As New CLS_Template_Fields
                With oField42
                    .Coord_X = 5
                    ' CodigoPostal at TabIndex 42, Coord_Y 840, closes the Emisor block, and the
                    ' Receptor block starts directly after it at TabIndex 43.
                    .Coord_Y = 840
                    .Description = FieldName8.CodigoPostal
                    .FieldName = FieldName8.CodigoPostal
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 12
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 42
                    .Width = 112
                    .Documentation = p.a(917182791)
                End With
                oFCol.Add(oField42)

                ' The Receptor address block, TabIndex 43 to 52, follows the same pattern; only
                ' Calle is mandatory.
                Dim oField43 As New CLS_Template_Fields
                With oField43
                    .Coord_X = 5
                    .Coord_Y = 860
                    .Description = FieldName9.Calle
                    .FieldName = FieldName9.Calle
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 100
                    .isMandatory = True
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 43
                    .Width = 112
                    .Documentation = p.a(917181252)
                End With
                oFCol.Add(oField43)

                Dim oField44 As New CLS_Template_Fields
                With oField44
                    .Coord_X = 5
                    .Coord_Y = 880
                    .Description = FieldName9.NumeroExterior
                    .FieldName = FieldName9.NumeroExterior
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 55
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 44
                    .Width = 112
                    .Documentation = p.a(917181135)
                End With
                oFCol.Add(oField44)

                Dim oField45 As New CLS_Template_Fields
                With oField45
                    .Coord_X = 5
                    .Coord_Y = 900
                    .Description = FieldName9.NumeroInterior
                    .FieldName = FieldName9.NumeroInterior
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 55
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 45
                    .Width = 112
                    .Documentation = p.a(917181007)
                End With
                oFCol.Add(oField45)

                Dim oField46 As New CLS_Template_Fields
                With oField46
                    .Coord_X = 5
                    .Coord_Y = 920
                    .Description = FieldName9.Colonia
                    .FieldName = FieldName9.Colonia
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 120
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 46
                    .Width = 112
                    .Documentation = p.a(917181906)
                End With
                oFCol.Add(oField46)

                Dim oField47 As New CLS_Template_Fields
                With oField47
                    .Coord_X = 5
                    .Coord_Y = 940
                    .Description = FieldName9.Localidad
                    .FieldName = FieldName9.Localidad
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 120
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 47
                    .Width = 112
                    .Documentation = p.a(917181739)
                End With
                oFCol.Add(oField47)

                Dim oField48 As New CLS_Template_Fields
                With oField48
                    .Coord_X = 5
                    .Coord_Y = 960
                    .Description = FieldName9.Referencia
                    .FieldName = FieldName9.Referencia
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 250
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 48
                    .Width = 112
                    .Documentation = p.a(917181576)
                End With
                oFCol.Add(oField48)

                Dim oField49 As New CLS_Template_Fields
                With oField49
                    .Coord_X = 5
                    .Coord_Y = 980
                    .Description = FieldName9.Municipio
                    .FieldName = FieldName9.Municipio
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 120
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 49
                    .Width = 112
                    .Documentation = p.a(917182403)
                End With
                oFCol.Add(oField49)

                Dim oField50 As New CLS_Template_Fields
                With oField50
                    .Coord_X = 5
                    .Coord_Y = 1000
                    .Description = FieldName9.Estado
                    .FieldName = FieldName9.Estado
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 30
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 50
                    .Width = 112
                    .Documentation = p.a(917182243)
                End With
                oFCol.Add(oField50)

                Dim oField51 As New CLS_Template_Fields
                With oField51
                    .Coord_X = 5
                    .Coord_Y = 1020
                    .Description = FieldName9.Pais
                    .FieldName = FieldName9.Pais
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 3
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 51
                    .Width = 112
                    .Documentation = p.a(917182000)
                End With
                oFCol.Add(oField51)

                Dim oField52 As New CLS_Template_Fields
                With oField52
                    .Coord_X = 5
                    .Coord_Y = 1040
                    .Description = FieldName9.CodigoPostal
                    .FieldName = FieldName9.CodigoPostal
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 12
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    ' TabIndex 52 at Coord_Y 1040 closes the Receptor block, which leaves TabIndex
                    ' 53 and 54 for the two Propietario fields.
                    .TabIndex = 52
                    .Width = 112
                    .Documentation = p.a(917182791)
                End With
                oFCol.Add(oField52)

                ' The Propietario fields (FieldName5) close the template at TabIndex 53 and 54,
                ' both optional with Length 100.
                Dim oField53 As New CLS_Template_Fields
                With oField53
                    .Coord_X = 5
                    .Coord_Y = 1060
                    .Description = FieldName5.PropietarioNumRegIdTrib
                    .FieldName = FieldName5.PropietarioNumRegIdTrib
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 100
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 53
                    .Width = 112
                    .Documentation = p.a(917183188)
                End With
                oFCol.Add(oField53)

                Dim oField54 As New CLS_Template_Fields
                With oField54
                    .Coord_X = 5
                    .Coord_Y = 1080
                    .Description = FieldName5.ResidenciaFiscal
                    .FieldName = FieldName5.ResidenciaFiscal
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 100
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 54
                    .Width = 112
                    .Documentation = p.a(917068473)
                End With
                oFCol.Add(oField54)

                ' Returned only to GetBookStructure, the one caller of this private builder, which
                ' assigns the collection to its template's Fields.
                Return oFCol
            Catch ex As Exception
                ' Rethrows a new exception carrying only the message text. GetBookStructure then
                ' wraps this new exception as its inner one.
                Throw New Exception(ex.Message)
            End Try

        End Function
        ''' <summary>
        ''' Same build as GetBookStructure, but for the goods book named BookName2 with the fields
        ''' of GetTemplateFields2. It uses the same version, module and third constructor argument,
        ''' and failures are wrapped the same way.
        ''' </summary>
        Public Function GetBookStructure2(ByVal AssemblyName As String) As CLS_BookStructure
            Dim oBIN As CLS_BookStructure = Nothing
            Try
                Dim oBook As New CLS_BookInfo
                With oBook
                    .Description = BookName2
                    .IsForModule = True
                    .Name = BookName2
                    .IsForModule = True
                    .ModuleName = Modulo
                End With
                Dim oTemplate As New CLS_Template
                With oTemplate
                    .Description = BookName2
                    ' GetTemplateFields2 builds only seven fields, so this template is much
                    ' shorter than the header template of 54 fields.
                    .Fields = GetTemplateFields2()
                    .Version = _Version
                End With
                ' The same fixed third argument as the header book; across the three builders only
                ' the book info and the template differ.
                oBIN = New CLS_BookStructure(AssemblyName, oBook, p.a(917231343), oTemplate)
            Catch ex As Exception
                ' Wrapping mirrors GetBookStructure, so a caller can handle failures from all
                ' three book builders the same way, with the field-level message on the inner
                ' exception.
                Throw New Exception(String.Format(p.a(917075995), ex.Message), ex)
            End Try

            Return oBIN
        End Function
        ''' <summary>
        ''' Builds the seven fields of the goods book, TabIndex 1 to 7, with Coord_Y equal to 20
        ''' times TabIndex. For example, the last field, TabIndex 7, sits at Coord_Y 140.
        ''' NoIdentificacion and ValorDolares are the mandatory fields.
        ''' </summary>
        Private Function GetTemplateFields2() As CLS_Template_Field_Collection
            Try
                Dim oFCol As New CLS_Template_Field_Collection
                ' As in the header template, fields are added in TabIndex order starting at
                ' Coord_Y 20.
                Dim oField As New CLS_Template_Fields
                With oField
                    .Coord_X = 5
                    .Coord_Y = 20
                    .Description = FieldName2.NoIdentificacion
                    .FieldName = FieldName2.NoIdentificacion
                    .FieldType = p.a(917076214)
                    .Hide = False
                    ' NoIdentificacion, the first goods field, allows 100 characters.
                    .Length = 100
                    .isMandatory = True
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = p.a(917178355)
                End With
                oFCol.Add(oField)

                Dim oField2 As New CLS_Template_Fields
                With oField2
                    .Coord_X = 5
                    .Coord_Y = 40
                    .Description = FieldName2.FraccionArancelaria
                    .FieldName = FieldName2.FraccionArancelaria
                    .FieldType = p.a(917076214)
                    .Hide = False
                    ' FraccionArancelaria is capped at 8 characters and is optional.
                    .Length = 8
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 2
                    .Width = 112
                    .Documentation = p.a(917178153)
                End With
                oFCol.Add(oField2)

                ' CantidadAduana, ValorUnitarioAduana and ValorDolares share the second type key
                ' with Length 20. UnidadAduana is a two-character text entry.
                Dim oField3 As New CLS_Template_Fields()
                With oField3
                    .Coord_X = 5
                    .Coord_Y = 60
                    .Description = FieldName2.CantidadAduana
                    .FieldName = FieldName2.CantidadAduana
                    .FieldType = p.a(917076158)
                    .Hide = False
                    .Length = 20
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 3
                    .Width = 112
                    .Documentation = p.a(917177943)
                End With
                oFCol.Add(oField3)

                ' The variable names skip oField4, but TabIndex and Coord_Y continue without a
                ' gap.
                Dim oField5 As New CLS_Template_Fields()
                With oField5
                    .Coord_X = 5
                    .Coord_Y = 80
                    .Description = FieldName2.UnidadAduana
                    .FieldName = FieldName2.UnidadAduana
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 2
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 4
                    .Width = 112
                    .Documentation = p.a(917178729)
                End With
                oFCol.Add(oField5)

                Dim oField6 As New CLS_Template_Fields()
                With oField6
                    .Coord_X = 5
                    .Coord_Y = 100
                    .Description = FieldName2.ValorUnitarioAduana
                    .FieldName = FieldName2.ValorUnitarioAduana
                    .FieldType = p.a(917076158)
                    .Hide = False
                    .Length = 20
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 5
                    .Width = 112
                    .Documentation = p.a(917178622)
                End With
                oFCol.Add(oField6)

                Dim oField7 As New CLS_Template_Fields()
                With oField7
                    .Coord_X = 5
                    .Coord_Y = 120
                    .Description = FieldName2.ValorDolares
                    .FieldName = FieldName2.ValorDolares
                    .FieldType = p.a(917076158)
                    .Hide = False
                    .Length = 20
                    ' Unlike CantidadAduana and ValorUnitarioAduana, which share its type key and
                    ' its Length of 20, ValorDolares is mandatory.
                    .isMandatory = True
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 6
                    .Width = 112
                    .Documentation = p.a(917178456)
                End With
                oFCol.Add(oField7)

                ' The hidden, read-only OperacionId closes the goods template. It uses the same
                ' Documentation key as the OperacionId of the specific description book.
                Dim oField8 As New CLS_Template_Fields()
                With oField8
                    .Coord_X = 5
                    .Coord_Y = 140
                    .Description = FieldName2.OperacionId
                    .Documentation = p.a(917176752)
                    .FieldName = FieldName2.OperacionId
                    ' Unlike the hidden ids of the header template, this OperacionId gets neither
                    ' a Length nor a DefaultValue.
                    .FieldType = p.a(917076158)
                    .Hide = True
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 7
                    .Width = 112
                End With
                oFCol.Add(oField8)
                ' Returned only to GetBookStructure2, which assigns it to the goods template.
                Return oFCol
            Catch ex As Exception
                ' Rethrows with the message text only, the same as the other template builders.
                Throw New Exception(ex.Message)
            End Try

        End Function


        ''' <summary>
        ''' Same build as GetBookStructure, but for the specific description book named BookName3
        ''' with the fields of GetTemplateFields3.
        ''' </summary>
        Public Function GetBookStructure3(ByVal AssemblyName As String) As CLS_BookStructure
            Dim oBIN As CLS_BookStructure = Nothing
            Try
                Dim oBook As New CLS_BookInfo
                With oBook
                    .Description = BookName3
                    .IsForModule = True
                    .Name = BookName3
                    .IsForModule = True
                    .ModuleName = Modulo
                End With
                Dim oTemplate As New CLS_Template
                With oTemplate
                    .Description = BookName3
                    ' Five fields come back from GetTemplateFields3, the smallest of the three
                    ' templates.
                    .Fields = GetTemplateFields3()
                    .Version = _Version
                End With
                ' AssemblyName is passed through unchanged, as in the other two builders, and
                ' nothing here checks it.
                oBIN = New CLS_BookStructure(AssemblyName, oBook, p.a(917231343), oTemplate)
            Catch ex As Exception
                Throw New Exception(String.Format(p.a(917075995), ex.Message), ex)
            End Try

            Return oBIN
        End Function
        ''' <summary>
        ''' Builds the five fields of the specific description book, TabIndex 1 to 5, with Coord_Y
        ''' equal to 20 times TabIndex. Marca is the only mandatory field, and the hidden, read-only
        ''' OperacionId comes last.
        ''' </summary>
        Private Function GetTemplateFields3() As CLS_Template_Field_Collection
            Try
                Dim oFCol As New CLS_Template_Field_Collection
                Dim oField As New CLS_Template_Fields
                With oField
                    .Coord_X = 5
                    .Coord_Y = 20
                    .Description = FieldName3.Marca
                    .FieldName = FieldName3.Marca
                    .FieldType = p.a(917076214)
                    .Hide = False
                    ' Marca allows 35 characters.
                    .Length = 35
                    .isMandatory = True
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = p.a(917184207)
                End With
                oFCol.Add(oField)

                Dim oField2 As New CLS_Template_Fields
                With oField2
                    .Coord_X = 5
                    .Coord_Y = 40
                    .Description = FieldName3.Modelo
                    .FieldName = FieldName3.Modelo
                    .FieldType = p.a(917076214)
                    .Hide = False
                    ' Modelo allows 80 characters, SubModelo 50 and NumeroSerie 40; all three are
                    ' optional visible fields on the first type key.
                    .Length = 80
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 2
                    .Width = 112
                    .Documentation = p.a(917184152)
                End With
                oFCol.Add(oField2)


                Dim oField3 As New CLS_Template_Fields()
                With oField3
                    .Coord_X = 5
                    .Coord_Y = 60
                    .Description = FieldName3.SubModelo
                    .FieldName = FieldName3.SubModelo
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 3
                    .Width = 112
                    .Documentation = p.a(917184086)
                End With
                oFCol.Add(oField3)

                Dim oField4 As New CLS_Template_Fields()
                With oField4
                    .Coord_X = 5
                    .Coord_Y = 80
                    .Description = FieldName3.NumeroSerie
                    .FieldName = FieldName3.NumeroSerie
                    .FieldType = p.a(917076214)
                    .Hide = False
                    .Length = 40
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 4
                    .Width = 112
                    .Documentation = p.a(917176827)
                End With
                oFCol.Add(oField4)

                Dim oField5 As New CLS_Template_Fields()
                With oField5
                    .Coord_X = 5
                    .Coord_Y = 100
                    .Description = FieldName3.OperacionId
                    .Documentation = p.a(917176752)
                    .FieldName = FieldName3.OperacionId
                    ' As in the goods template, this OperacionId takes the second type key and
                    ' sets no Length or DefaultValue.
                    .FieldType = p.a(917076158)
                    .Hide = True
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 5
                    .Width = 112
                End With
                oFCol.Add(oField5)

                ' Returned only to GetBookStructure3, which assigns it to the specific description
                ' template.
                Return oFCol
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

        End Function

#End Region
#Region "Interfaz"
        ''' <summary>
        ''' Applies the same help field key to every series book id that CLS_OperacionDAO returns.
        ''' An empty list changes nothing. There is no Try here, so an exception on one id stops the
        ''' loop and leaves the later ids unchanged.
        ''' </summary>
        Public Sub ChangeHelpMoneda() 'Metodo para cambiar el Help Buscador de Moneda
            ' One design object serves the whole loop, and each series book id is passed to it in
            ' turn.
            Dim oDesign As New AssemblyStructures.CLS_eFacturacion
            ' This DAO is separate from _ComercioExteriorDAO and receives no connection string
            ' from this class.
            Dim oSeries As New CLS_OperacionDAO
            ' The id list is fetched once, before the loop starts. A Nothing list would raise as
            ' soon as For Each begins, before any id is changed.
            Dim List As List(Of Integer) = oSeries.GetSeriesBookId
            For Each SerieId As Integer In List
                ' The key is the same for every id, so running the method twice applies the same
                ' value again, and an id that appears twice in the list is changed once per
                ' occurrence.
                oDesign.ChangeHelpField(SerieId, p.a(917066874))
            Next
        End Sub
#End Region


        ''' <summary>
        ''' Returns the id produced by the DAO insert and also writes it into ComercioExterior.Id,
        ''' so the passed object carries its new id after the call.
        ''' </summary>
        Public Function Save_ComercioExterior(ByVal ComercioExterior As CLS_ComercioExteriorInfo, ByVal IdMaestra As Integer) As Integer ' Funcion para guardar los datos de Comercio Exterior
            Dim ret As Integer = 0
            ' If the insert throws, the exception leaves here before Id is assigned, so the object
            ' keeps its old Id.
            ret = _ComercioExteriorDAO.Insert_ComercioExterior(ComercioExterior)
            ' Id is overwritten with whatever the DAO returned, including 0 or a negative number;
            ' no check on the value is made here.
            ComercioExterior.Id = ret
            Return ret
        End Function

        ''' <summary>
        ''' Returns the id from the DAO insert and writes it into Mercancia.Id, so the caller's
        ''' object holds the stored id afterwards.
        ''' </summary>
        Public Function Save_Mercancia(ByVal Mercancia As EntityObjects.Complementos.CLS_Mercancia, ByVal IdComercioExterior As Integer) As Integer ' Funcion para guardar los datos de la Informacion de la Mercancia
            Dim ret As Integer = 0
            ' Same order as Save_ComercioExterior: insert first, then write back the id, so a
            ' failed insert leaves Mercancia.Id untouched.
            ret = _ComercioExteriorDAO.Insert_Mercancia(Mercancia)
            Mercancia.Id = ret
            Return ret
        End Function

        ''' <summary>
        ''' Returns the id from the DAO insert and writes it into DescripcionEspecifica.Id, so the
        ''' caller's object holds the stored id afterwards.
        ''' </summary>
        Public Function Save_DescripcionEspecifica(ByVal DescripcionEspecifica As CLS_DescripcionEspecifica, ByVal IdMercancia As Integer) As Integer ' Funcion para guardar los datos de la Descripcion Especifica
            Dim ret As Integer = 0
            ' A thrown insert skips the write-back on the next line, leaving
            ' DescripcionEspecifica.Id as it was before the call.
            ret = _ComercioExteriorDAO.Insert_DescripcionEspecifica(DescripcionEspecifica)
            DescripcionEspecifica.Id = ret
            Return ret
        End Function

        ''' <summary>
        ''' Chooses one of the DAO's three header table names by option key, runs a command
        ''' formatted with that name and Id through SqlHelper.ExecuteScalar on the current
        ''' connection string, and turns the scalar into a non-negative Integer. Every failure path
        ''' returns 0, so the result alone cannot tell a zero result apart from an error or an
        ''' unknown option.
        ''' </summary>
        Public Function DeleteComercioExterior(ByVal Opcion As String, ByVal Id As Integer) As Integer

            ' 0 is both the start value and the result for every unmatched, failed or non-positive
            ' case.
            Dim ret As Integer = 0
            ' Every exception in this block is caught and discarded, including a failed query or a
            ' scalar that CInt cannot convert. The assignment to ret then never completes, so ret
            ' stays 0 and the call returns 0 with no error raised.
            Try
                Dim oMaestra As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                ' ConnectionString reads through to the DAO, so the delete runs against whatever
                ' connection the DAO was last given.
                oMaestra.ConnectionString = ConnectionString
                ' Stays empty unless one of the Case branches below matches, and only a non-empty
                ' value lets the query run.
                Dim strTabla As String = String.Empty
                ' Each option key picks one of the DAO's three header table names. Matching is a
                ' plain string comparison against the three keys.
                Select Case Opcion
                    ' Select Case takes the first key that matches; if two of the three keys were
                    ' equal, only the first table would ever be chosen.
                    Case p.a(917231298)
                        ' The three table names are read from the DAO at call time, so a different
                        ' instance in _ComercioExteriorDAO changes which tables the command
                        ' targets.
                        strTabla = _ComercioExteriorDAO.GetHeaderTableName
                    Case p.a(917231275)
                        strTabla = _ComercioExteriorDAO.GetHeaderTableName2
                    Case p.a(917231291)
                        strTabla = _ComercioExteriorDAO.GetHeaderTableName3
                End Select

                ' The query runs only when Opcion matched one of the three keys. An unmatched,
                ' empty or differently written Opcion leaves strTabla empty, so nothing is
                ' executed and the method returns 0.
                If Not String.IsNullOrEmpty(strTabla) Then ret = CInt(SqlHelper.ExecuteScalar(String.Format(p.a(917231239), strTabla, Id), ConnectionString))

            Catch
            End Try
            ' Zero and negative results are both reported as 0. A scalar of 3 returns 3, while a
            ' scalar of -1 returns 0. The same 0 also comes back for an unknown option or a
            ' swallowed failure.
            Return CInt(IIf(ret > 0, ret, 0))

        End Function

#End Region

    End Class
End Namespace
