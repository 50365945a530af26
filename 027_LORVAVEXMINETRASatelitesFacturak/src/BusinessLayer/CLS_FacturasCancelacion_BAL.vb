' Acts as the business layer for invoice cancellations. It describes the "eFactCancelacion" book
' and its template fields, defines the "Cancelaciones Pendientes" report, and hands every query,
' save and schema change to the CLS_FacturasCancelacion_DAL instance it holds. Each method catches
' any exception and throws a new plain Exception whose text names the method and wraps the
' original message, so callers get one exception type with readable context. The connection string
' lives on that data-layer instance, so whatever is set through ConnectionString is what every
' later data call on the same object uses. GetBookStructure builds its template by calling
' GetTemplateFields, which returns a fresh field collection each time.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace BusinessLayer
Public Class CLS_FacturasCancelacion_BAL
    ''' <summary>
    ''' Assigned as the template version in GetBookStructure.
    ''' </summary>
    Public Const TemplateVersion As String = "1.0.0.9"
    ''' <summary>
    ''' Same text as the literal book name and template description written in GetBookStructure,
    ''' which do not read this constant, so renaming the book means changing those literals as well.
    ''' </summary>
    Public Const BookName As String = "eFactCancelacion"
    ''' <summary>
    ''' Each business object creates its own data-layer instance, and every data method below
    ''' delegates to it. Replacing this public field from outside also replaces the connection
    ''' string that ConnectionString reads and writes.
    ''' </summary>
    Public FacturasCancelacionDAL As New CLS_FacturasCancelacion_DAL
#Region "Infrastrucure"
    ''' <summary>
    ''' Passes straight through to the data layer, with no copy kept here, so getting and setting
    ''' always reflect the DAL field's current value.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return FacturasCancelacionDAL.ConnectionString
        End Get
        Set(ByVal value As String)
            FacturasCancelacionDAL.ConnectionString = value
        End Set
    End Property
    ''' <summary>
    ''' Assembles the book from three pieces: the book info (name, description, active status), a
    ''' template stamped with TemplateVersion and filled by GetTemplateFields, and the caller's
    ''' assembly name. Any failure along the way, including one inside GetTemplateFields, surfaces
    ''' as an Exception whose message is "GetBookStructure(" plus the original message plus ")".
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Try
            Dim BookInfo As New eBook.EntityObjects.CLS_BookInfo
            BookInfo.Name = "eFactCancelacion"         'Nombre del libro
            BookInfo.Description = "eFact Cancelaciones" 'Descripcion del libro
            BookInfo.Status = eBook.EntityObjects.CLS_BookInfo.eStatus.Active   'Estatus activo

            'Creamos la plantilla del libro
            Dim tplCancelacion As New CLS_Template
            tplCancelacion.Version = TemplateVersion             'Le asignamos una versión inicial
            tplCancelacion.Description = "eFactCancelacion"   'Descripción del Template
            ' Calls GetTemplateFields, which builds a new collection, so no two books share field
            ' objects.
            tplCancelacion.Fields = GetTemplateFields()     'Le inicializamos los campos del template

            'Retorna el libro con su template
            'Creamos el objeto del libro y le asignamos el componente ensamblado
            Dim oBook As New CLS_BookStructure(AssemblyName, BookInfo, "Universo", tplCancelacion)
            Return oBook
        Catch ex As Exception
            ' Only the message text is carried over. The original exception is not attached as the
            ' inner exception.
            Throw New Exception(String.Format("GetBookStructure({0})", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Builds the template field list in a fixed order: a hand-written header ("E") group laid out
    ''' down one column, a second header group, a detail ("D") group, then fields generated by
    ''' reflection from the entity classes, and finally the detail key. Every field uses Coord_X 5
    ''' and Width 112. In the first group Coord_Y rises by 21 per field and TabIndex by 4: Serie
    ''' sits at 5/0, Folio at 26/4, Condicion at 47/8, and so on.
    ''' </summary>
    Public Function GetTemplateFields() As CLS_Template_Field_Collection
        Dim tplFacturasCollection As New CLS_Template_Field_Collection
        'Datos del comprobante
        Dim tplFactura As New CLS_Template_Fields
        tplFactura.SectionType = "E"
        ' FieldType is assigned the literal "String" here and for several later fields, and the
        ' eFieldType member for others. Both forms go into the same property.
        tplFactura.FieldType = "String"
        ' Unlike Folio's 20, no Length is set for this field, so it keeps whatever the class gives
        ' by default.
        tplFactura.FieldName = "Serie"              'Nombre del campo: Evite usar el caracter espacio (" ")
        tplFactura.Description = "Serie"            'Descripción del campo, es el que se muestra al usuario cuando solicita un valor
        tplFactura.Coord_X = 5
        tplFactura.Coord_Y = 5
        tplFactura.Width = 112
        tplFactura.TabIndex = 0
        tplFacturasCollection.Add(tplFactura)

        tplFactura = New CLS_Template_Fields
        tplFactura.SectionType = "E"
        tplFactura.FieldType = eBook.BusinessLayer.CLS_Template_Fields.eFieldType.String
        tplFactura.FieldName = "Folio"
        tplFactura.Description = "Folio"
        tplFactura.Coord_X = 5
        tplFactura.Coord_Y = 26
        tplFactura.Width = 112
        tplFactura.TabIndex = 4
        tplFactura.Length = 20
        tplFacturasCollection.Add(tplFactura)

        tplFactura = New CLS_Template_Fields
        tplFactura.SectionType = "E"
        tplFactura.FieldType = eBook.BusinessLayer.CLS_Template_Fields.eFieldType.String
        tplFactura.FieldName = "Condicion"
        tplFactura.Description = "Condicion"
        tplFactura.Coord_X = 5
        tplFactura.Coord_Y = 47
        tplFactura.Width = 112
        tplFactura.TabIndex = 8
        tplFactura.Length = 20
        tplFacturasCollection.Add(tplFactura)

        tplFactura = New CLS_Template_Fields
        tplFactura.SectionType = "E"
        tplFactura.FieldType = eBook.BusinessLayer.CLS_Template_Fields.eFieldType.String
        tplFactura.FieldName = "Observaciones"
        tplFactura.Description = "Observaciones"
        tplFactura.Coord_X = 5
        tplFactura.Coord_Y = 68
        tplFactura.Width = 112
        tplFactura.TabIndex = 12
        ' The 500 here and on CondicionesPago matches the varchar(500) width that UpdateFields
        ' applies to those two header columns. A change to either length should be reflected in
        ' both places.
        tplFactura.Length = 500
        tplFacturasCollection.Add(tplFactura)

        tplFactura = New CLS_Template_Fields
        tplFactura.SectionType = "E"
        tplFactura.FieldType = eBook.BusinessLayer.CLS_Template_Fields.eFieldType.String
        tplFactura.FieldName = "CondicionesPago"
        tplFactura.Description = "CondicionesPago"
        tplFactura.Coord_X = 5
        tplFactura.Coord_Y = 89
        tplFactura.Width = 112
        tplFactura.TabIndex = 16
        tplFactura.Length = 500
        tplFacturasCollection.Add(tplFactura)

        tplFactura = New CLS_Template_Fields
        tplFactura.SectionType = "E"
        tplFactura.FieldType = eBook.BusinessLayer.CLS_Template_Fields.eFieldType.String
        tplFactura.FieldName = "RFC Emisor"
        tplFactura.Description = "RFC Emisor"
        tplFactura.Coord_X = 5
        tplFactura.Coord_Y = 110
        tplFactura.Width = 112
        tplFactura.TabIndex = 20
        tplFacturasCollection.Add(tplFactura)

        tplFactura = New CLS_Template_Fields
        tplFactura.SectionType = "E"
        tplFactura.FieldType = eBook.BusinessLayer.CLS_Template_Fields.eFieldType.String
        tplFactura.FieldName = "Folio Asignado SAT"
        tplFactura.Description = "Folio Asignado SAT"
        tplFactura.Coord_X = 5
        tplFactura.Coord_Y = 131
        tplFactura.Width = 112
        tplFactura.TabIndex = 24
        tplFactura.Length = 20
        tplFacturasCollection.Add(tplFactura)

        tplFactura = New CLS_Template_Fields
        tplFactura.SectionType = "E"
        tplFactura.FieldType = eBook.BusinessLayer.CLS_Template_Fields.eFieldType.String
        tplFactura.FieldName = "Fecha de Aprobacion"
        tplFactura.Description = "Fecha de Aprobacion"
        tplFactura.Coord_X = 5
        tplFactura.Coord_Y = 152
        tplFactura.Width = 112
        tplFactura.TabIndex = 28
        tplFacturasCollection.Add(tplFactura)

        tplFactura = New CLS_Template_Fields
        tplFactura.SectionType = "E"
        tplFactura.FieldType = eBook.BusinessLayer.CLS_Template_Fields.eFieldType.String
        tplFactura.FieldName = "Estatus"
        tplFactura.Description = "Estatus"
        tplFactura.Coord_X = 5
        tplFactura.Coord_Y = 173
        tplFactura.Width = 112
        tplFactura.TabIndex = 32
        tplFactura.Length = 10
        tplFacturasCollection.Add(tplFactura)

        tplFactura = New CLS_Template_Fields
        tplFactura.SectionType = "E"
        ' Declared as "Text" rather than "String", like the other free-form fields marked that way
        ' below.
        tplFactura.FieldType = "Text"
        tplFactura.FieldName = "uuid"
        tplFactura.Description = "UUID"
        tplFactura.Coord_X = 5
        tplFactura.Coord_Y = 194
        tplFactura.Width = 112
        tplFactura.TabIndex = 36
        tplFacturasCollection.Add(tplFactura)

        tplFactura = New CLS_Template_Fields
        tplFactura.SectionType = "E"
        tplFactura.FieldType = "String"
        tplFactura.FieldName = "Email Enviado"
        tplFactura.Description = "Email Enviado"
        tplFactura.Coord_X = 5
        tplFactura.Coord_Y = 215
        tplFactura.Width = 112
        tplFactura.TabIndex = 40
        tplFacturasCollection.Add(tplFactura)

        tplFactura = New CLS_Template_Fields
        tplFactura.SectionType = "E"
        tplFactura.FieldType = "String"
        tplFactura.FieldName = "Motivo"
        tplFactura.Description = "Motivo"
        tplFactura.Coord_X = 5
        tplFactura.Coord_Y = 236
        tplFactura.Width = 112
        tplFactura.TabIndex = 44
        tplFacturasCollection.Add(tplFactura)

        tplFactura = New CLS_Template_Fields
        tplFactura.SectionType = "E"
        tplFactura.FieldType = "Text"
        tplFactura.FieldName = "observaciones_cancelacion"
        tplFactura.Description = "Observaciones Cancelacion"
        tplFactura.Coord_X = 5
        tplFactura.Coord_Y = 257
        tplFactura.Width = 112
        tplFactura.TabIndex = 48
        tplFacturasCollection.Add(tplFactura)

        tplFactura = New CLS_Template_Fields
        tplFactura.SectionType = "E"
        tplFactura.FieldType = "Text"
        tplFactura.FieldName = "Motivo Cancelacion"
        tplFactura.Description = "Motivo Cancelacion"
        tplFactura.Coord_X = 5
        tplFactura.Coord_Y = 278
        tplFactura.Width = 112
        tplFactura.TabIndex = 52
        tplFacturasCollection.Add(tplFactura)

        tplFactura = New CLS_Template_Fields
        tplFactura.SectionType = "E"
        tplFactura.FieldType = "String"
        tplFactura.FieldName = "Msg Cancelacion"
        tplFactura.Description = "Msg Cancelacion"
        tplFactura.Coord_X = 5
        ' From here the column keeps stepping down by 21 (299, 320, 341, 362), while these four
        ' fields reuse TabIndex 40.
        tplFactura.Coord_Y = 299
        tplFactura.Width = 112
        tplFactura.TabIndex = 40
        tplFacturasCollection.Add(tplFactura)

        tplFactura = New CLS_Template_Fields
        tplFactura.SectionType = "E"
        tplFactura.FieldType = "String"
        tplFactura.FieldName = "Status Cancelacion"
        tplFactura.Description = "Status Cancelacion"
        tplFactura.Coord_X = 5
        tplFactura.Coord_Y = 320
        tplFactura.Width = 112
        tplFactura.TabIndex = 40
        tplFacturasCollection.Add(tplFactura)

        tplFactura = New CLS_Template_Fields
        tplFactura.SectionType = "E"
        tplFactura.FieldType = "String"
        tplFactura.FieldName = "Confirmacion Cancelacion"
        tplFactura.Description = "Confirmacion Cancelacion"
        tplFactura.Coord_X = 5
        tplFactura.Coord_Y = 341
        tplFactura.Width = 112
        tplFactura.TabIndex = 40
        tplFacturasCollection.Add(tplFactura)

        tplFactura = New CLS_Template_Fields
        tplFactura.SectionType = "E"
        tplFactura.FieldType = "String"
        tplFactura.FieldName = "Uuid Cancelacion"
        tplFactura.Description = "Uuid Cancelacion"
        tplFactura.Coord_X = 5
        tplFactura.Coord_Y = 362
        tplFactura.Width = 112
        tplFactura.TabIndex = 40
        tplFacturasCollection.Add(tplFactura)


        '############### Encabezado ############################
        'Serie
        tplFactura = New CLS_Template_Fields
        ' This group puts every field at Coord_Y 26 with TabIndex 4, so neither position nor tab
        ' order separates them. Lengths are 200 for serie, folio and uuid, and 100 for the two
        ' receptor fields.
        tplFactura.SectionType = "E"
        tplFactura.FieldType = eBook.BusinessLayer.CLS_Template_Fields.eFieldType.String
        tplFactura.FieldName = "serie"
        tplFactura.Description = "Serie"
        tplFactura.Coord_X = 5
        tplFactura.Coord_Y = 26
        tplFactura.Width = 112
        tplFactura.TabIndex = 4
        tplFactura.Length = 200
        tplFacturasCollection.Add(tplFactura)

        tplFactura = New CLS_Template_Fields
        tplFactura.SectionType = "E"
        tplFactura.FieldType = eBook.BusinessLayer.CLS_Template_Fields.eFieldType.String
        tplFactura.FieldName = "folio"
        tplFactura.Description = "Folio"
        tplFactura.Coord_X = 5
        tplFactura.Coord_Y = 26
        tplFactura.Width = 112
        tplFactura.TabIndex = 4
        tplFactura.Length = 200
        tplFacturasCollection.Add(tplFactura)

        tplFactura = New CLS_Template_Fields
        tplFactura.SectionType = "E"
        tplFactura.FieldType = eBook.BusinessLayer.CLS_Template_Fields.eFieldType.String
        tplFactura.FieldName = "uuid"    'Cambio para soportar UUIDs de 36 caracteres
        tplFactura.Description = "UUID"
        tplFactura.Coord_X = 5
        tplFactura.Coord_Y = 26
        tplFactura.Width = 112
        tplFactura.TabIndex = 4
        tplFactura.Length = 200
        tplFacturasCollection.Add(tplFactura)


        tplFactura = New CLS_Template_Fields
        tplFactura.SectionType = "E"
        tplFactura.FieldType = eBook.BusinessLayer.CLS_Template_Fields.eFieldType.String
        tplFactura.FieldName = "nombre_receptor"
        tplFactura.Description = "nombre_receptor"
        tplFactura.Coord_X = 5
        tplFactura.Coord_Y = 26
        tplFactura.Width = 112
        tplFactura.TabIndex = 4
        tplFactura.Length = 100
        tplFacturasCollection.Add(tplFactura)

        tplFactura = New CLS_Template_Fields
        tplFactura.SectionType = "E"
        tplFactura.FieldType = eBook.BusinessLayer.CLS_Template_Fields.eFieldType.String
        tplFactura.FieldName = "rfc_receptor"
        tplFactura.Description = "rfc_receptor"
        tplFactura.Coord_X = 5
        tplFactura.Coord_Y = 26
        tplFactura.Width = 112
        tplFactura.TabIndex = 4
        tplFactura.Length = 100
        tplFacturasCollection.Add(tplFactura)


        tplFactura = New CLS_Template_Fields
        ' Detail section starts here. Coord_Y resumes the header column's step at 383 (362 + 21).
        tplFactura.SectionType = "D"
        tplFactura.FieldType = "Text"
        tplFactura.FieldName = "estatus_cancelacion"
        tplFactura.Description = "Estatus Cancelacion"
        tplFactura.Coord_X = 5
        tplFactura.Coord_Y = 383
        tplFactura.Width = 112
        tplFactura.TabIndex = 44
        ' Only field given a DefaultValue. "0" is the text an empty cancellation status starts
        ' from.
        tplFactura.DefaultValue = "0"
        tplFacturasCollection.Add(tplFactura)

        tplFactura = New CLS_Template_Fields
        tplFactura.SectionType = "D"
        tplFactura.FieldType = eBook.BusinessLayer.CLS_Template_Fields.eFieldType.String
        tplFactura.FieldName = "sie_id_factura"
        tplFactura.Description = "Mensaje Cancelacion"
        tplFactura.Coord_X = 5
        tplFactura.Coord_Y = 404
        tplFactura.Width = 112
        tplFactura.TabIndex = 48
        tplFacturasCollection.Add(tplFactura)

        tplFactura = New CLS_Template_Fields
        tplFactura.SectionType = "D"
        tplFactura.FieldType = eBook.BusinessLayer.CLS_Template_Fields.eFieldType.String
        tplFactura.FieldName = "motivo"
        tplFactura.Description = "Motivo"
        tplFactura.Coord_X = 5
        tplFactura.Coord_Y = 425
        tplFactura.Width = 112
        tplFactura.TabIndex = 52
        tplFacturasCollection.Add(tplFactura)

        tplFactura = New CLS_Template_Fields
        tplFactura.SectionType = "D"
        tplFactura.FieldType = eBook.BusinessLayer.CLS_Template_Fields.eFieldType.String
        tplFactura.FieldName = "observaciones_cancelacion"
        tplFactura.Description = "Observaciones"
        tplFactura.Coord_X = 5
        tplFactura.Coord_Y = 425
        tplFactura.Width = 112
        tplFactura.TabIndex = 56
        tplFacturasCollection.Add(tplFactura)

        tplFactura = New CLS_Template_Fields
        tplFactura.SectionType = "D"
        tplFactura.FieldType = eBook.BusinessLayer.CLS_Template_Fields.eFieldType.String
        tplFactura.FieldName = "msg_cancelacion"
        tplFactura.Description = "Msg Cancelacion"
        tplFactura.Coord_X = 5
        tplFactura.Coord_Y = 446
        tplFactura.Width = 112
        tplFactura.TabIndex = 60
        tplFacturasCollection.Add(tplFactura)

        tplFactura = New CLS_Template_Fields
        tplFactura.SectionType = "D"
        tplFactura.FieldType = "String"
        ' This field's Coord_Y of 450 is only 4 below msg_cancelacion's 446 rather than the usual
        ' 21.
        tplFactura.FieldName = "ErrorSistema"
        tplFactura.Description = "ErrorSistema"
        tplFactura.Coord_X = 5
        tplFactura.Coord_Y = 450
        tplFactura.Width = 112
        tplFactura.TabIndex = 64
        tplFacturasCollection.Add(tplFactura)

        ' The columns the data class writes (CLS_FacturasCancelacion_DAL.GetFieldValues: each property
        ' of the entity but Id and Details, its lines' in the detail) and the lines' key its listing
        ' reads (GetCancelacionesDetails).
        For Each Seccion In {(Entidad:=GetType(CLS_FacturasCancelacion_Info), Tipo:="E"c), (Entidad:=GetType(CLS_FacturasCancelacion_Info.DetailsInfo), Tipo:="D"c)}
            ' Maps each property's type to a field type. Date becomes DATETIME, Integer or Double
            ' becomes DATA_ENTERO, and everything else becomes TYPE_String, including Boolean,
            ' Decimal and nullable types, since Nullable(Of Date) is not GetType(Date). Every
            ' generated field gets Length 250 and no Coord_Y or TabIndex. Type.GetProperties does
            ' not guarantee an order, so the order of these generated fields within the collection
            ' can differ between runs.
            For Each Campo In Seccion.Entidad.GetProperties().Where(Function(p) p.Name <> "Id" AndAlso p.Name <> "Details")
                tplFacturasCollection.Add(New CLS_Template_Fields With {.SectionType = Seccion.Tipo, .FieldName = Campo.Name, .Description = Campo.Name, .Length = 250, .Coord_X = 5, .Width = 112,
                    .FieldType = If(Campo.PropertyType Is GetType(Date), CLS_Template_Fields.eFieldType.DATETIME, If(Campo.PropertyType Is GetType(Integer) OrElse Campo.PropertyType Is GetType(Double), CLS_Template_Fields.DATA_ENTERO, CLS_Template_Fields.TYPE_String))})
            Next
        Next
        ' Added after the reflected detail fields as an integer column with no Length, so it is
        ' the last entry in the returned collection.
        tplFacturasCollection.Add(New CLS_Template_Fields With {.SectionType = "D"c, .FieldName = "ID_FACTURA_CANCELACION_DETALLE", .Description = "ID_FACTURA_CANCELACION_DETALLE", .FieldType = CLS_Template_Fields.DATA_ENTERO, .Coord_X = 5, .Width = 112})
        Return tplFacturasCollection
    End Function
#End Region

    ''' <summary>
    ''' Loads one cancellation by its Id through the data layer. A failure such as a timeout reaches
    ''' the caller as "GetEntityObject(Metodo: GetEntityObject) ; ERROR : (&lt;original
    ''' message&gt;)".
    ''' </summary>
    Public Function GetEntityObject(ByVal Id As Integer) As CLS_FacturasCancelacion_Info
        Try
            Return FacturasCancelacionDAL.GetEntityObject(Id)
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObject(Metodo: GetEntityObject) ; ERROR : ({0})", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Pass-through to the data layer's GetLastVerify, returning its string unchanged.
    ''' </summary>
    Public Function GetLastVerify() As String
        Try
            Return FacturasCancelacionDAL.GetLastVerify
        Catch ex As Exception
            Throw New Exception(String.Format("GetLastVerify(Metodo: GetLastVerify) ; ERROR : ({0})", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Unfiltered list of every cancellation the data layer returns.
    ''' </summary>
    Public Function GetEntityObjects() As List(Of CLS_FacturasCancelacion_Info)
        Try
            Return FacturasCancelacionDAL.GetEntityObjects
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObjects(Metodo: GetEntityObjects) ; ERROR : ({0})", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Filters by cancellation type only. All three overloads share the same error text.
    ''' </summary>
    Public Function GetEntityObjects(ByVal Tipo As CLS_FacturasCancelacion_Info.eTipoCancelacion) As List(Of CLS_FacturasCancelacion_Info)
        Try
            Return FacturasCancelacionDAL.GetEntityObjects(Tipo)
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObjects(Metodo: GetEntityObjects) ; ERROR : ({0})", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Adds a cancellation-status filter and an hour count. Horas defaults to 0 when omitted, and
    ''' the data layer alone decides what 0 and other values mean.
    ''' </summary>
    Public Function GetEntityObjects(ByVal Tipo As CLS_FacturasCancelacion_Info.eTipoCancelacion, ByVal EstatusCancelacion As CLS_ComprobanteInfo.eEstatusCancelacion, Optional ByVal Horas As Integer = 0) As List(Of CLS_FacturasCancelacion_Info)
        Try
            Return FacturasCancelacionDAL.GetEntityObjects(Tipo, EstatusCancelacion, Horas)
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObjects(Metodo: GetEntityObjects) ; ERROR : ({0})", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Looks up cancellations for a list of UUIDs, narrowed by type and status in the data layer,
    ''' and returns entity objects rather than a DataTable.
    ''' </summary>
    Public Function GetCancelacionesInfo(ByVal ListUUID As List(Of String), ByVal Tipo As CLS_FacturasCancelacion_Info.eTipoCancelacion, ByVal EstatusCancelacion As CLS_ComprobanteInfo.eEstatusCancelacion) As List(Of CLS_FacturasCancelacion_Info)
        Try
            Return FacturasCancelacionDAL.GetCancelacionesInfo(ListUUID, Tipo, EstatusCancelacion)
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelacionesInfo(Metodo: GetCancelacionesInfo) ; ERROR : ({0})", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Converts a row already read, for example from one of the DataTable methods below, into an
    ''' entity through the data layer's mapper, without a database round trip from this class.
    ''' </summary>
    Public Function GetEntityObject(ByVal EntityRow As DataRow) As CLS_FacturasCancelacion_Info
        Try
            Return FacturasCancelacionDAL.GetEntityObject(EntityRow)
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObject(Metodo: GetEntityObject) ; ERROR : ({0})", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Chooses insert or update by Id: 0 means the record is new and goes to Insert, and any other
    ''' value, negative included, goes to Update. The integer returned is whatever the chosen
    ''' data-layer call returns.
    ''' </summary>
    Public Function Save(ByVal EntityObject As CLS_FacturasCancelacion_Info) As Integer
        Try
            If Not EntityObject Is Nothing Then
                If EntityObject.Id = 0 Then
                    'Hacemos un Insert
                    Dim Affected As Integer = FacturasCancelacionDAL.Insert(EntityObject)
                    Return Affected
                Else
                    'Hacemos un Update
                    Dim Affected As Integer = FacturasCancelacionDAL.Update(EntityObject)
                    Return Affected
                End If
            Else
                ' This throw is caught by the Catch below, so a Nothing argument reaches the
                ' caller as "Save(Metodo: Save) ; ERROR : (Objeto Nulo)".
                Throw New Exception("Objeto Nulo")
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Save(Metodo: Save) ; ERROR : ({0})", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Declares no return type, so it returns Object holding whatever the data layer's
    ''' UpdateEstatusCancelacion returns, and callers must convert it themselves.
    ''' </summary>
    Public Function UpdateEstatusCancelacion(ByVal CancelacionInfo As CLS_FacturasCancelacion_Info)
        Try
            Dim UpdateRes = FacturasCancelacionDAL.UpdateEstatusCancelacion(CancelacionInfo)
            Return UpdateRes
        Catch ex As Exception
            Throw New Exception(String.Format("UpdateEstatusCancelacion(Metodo: UpdateEstatusCancelacion) ; ERROR : ({0})", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns entities for a date range and invoice type. Both Date arguments are passed
    ''' unchanged, so any inclusivity of the bounds is decided in the data layer.
    ''' </summary>
    Function GetComprobantesByRangeDate(ByVal dInicio As Date, ByVal dFinal As Date, ByVal tipoComprobante As Integer) As List(Of CLS_FacturasCancelacion_Info)
        Try
            Return FacturasCancelacionDAL.GetComprobantesByRangeDate(dInicio, dFinal, tipoComprobante)
        Catch ex As Exception
            Throw New Exception(String.Format("GetComprobantesByRangeDate(Metodo: GetComprobantesByRangeDate) ; ERROR : ({0})", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Same arguments as GetComprobantesByRangeDate but returns the raw DataTable.
    ''' </summary>
    Function GetComprobantesByDate(ByVal dInicio As Date, ByVal dFinal As Date, ByVal tipoComprobante As Integer) As DataTable
        Try
            Return FacturasCancelacionDAL.GetComprobantesByDate(dInicio, dFinal, tipoComprobante)
        Catch ex As Exception
            ' Uses the GetComprobantesByRangeDate wording, so a logged error with that text can
            ' come from either of these two methods.
            Throw New Exception(String.Format("GetComprobantesByRangeDate(Metodo: GetComprobantesByRangeDate) ; ERROR : ({0})", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' LoadOnlyInProcess defaults to False, and the flag is forwarded as given for the data layer
    ''' to apply.
    ''' </summary>
    Public Function GetCancelacionesPendientes(ByVal Tipo As CLS_FacturasCancelacion_Info.eTipoCancelacion, Optional LoadOnlyInProcess As Boolean = False) As DataTable
        Try
            Return FacturasCancelacionDAL.GetCancelacionesPendientes(Tipo, LoadOnlyInProcess)
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelacionesPendientes(Metodo: GetCancelacionesPendientes) ; ERROR : ({0})", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Same as GetCancelacionesPendientes with an added list of classifications forwarded to the
    ''' data layer.
    ''' </summary>
    Public Function GetCancelacionesPendientesPorClasificacion(ByVal Tipo As CLS_FacturasCancelacion_Info.eTipoCancelacion, ByVal Clasificaciones As List(Of String), Optional LoadOnlyInProcess As Boolean = False) As DataTable
        Try
            Return FacturasCancelacionDAL.GetCancelacionesPendientesPorClasificacion(Tipo, Clasificaciones, LoadOnlyInProcess)
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelacionesPendientesPorClasificacion(Metodo: GetCancelacionesPendientesPorClasificacion) ; ERROR : ({0})", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Returns rows for the given UUIDs as a DataTable. GetCancelacionesInfo is the
    ''' entity-returning counterpart with type and status filters.
    ''' </summary>
    Public Function GetCancelaciones(ByVal ListUUID As List(Of String)) As DataTable
        Try
            Return FacturasCancelacionDAL.GetCancelaciones(ListUUID)
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelaciones(Metodo: GetCancelaciones) ; ERROR : ({0})", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' The public name drops "RFC", but it calls the data layer's
    ''' GetCancelacionesPorResponderSinRFCEmisor.
    ''' </summary>
    Public Function GetCancelacionesPorResponderSinEmisor() As List(Of CLS_FacturasCancelacion_Info)
        Try
            Return FacturasCancelacionDAL.GetCancelacionesPorResponderSinRFCEmisor()
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelacionesPorResponderSinEmisor(Metodo: GetCancelacionesPorResponderSinEmisor) ; ERROR : ({0})", ex.Message))
        End Try
    End Function

    Public Function GetCancelacionesPorResponderSinRFCEmisorConEstatusEnProceso() As List(Of CLS_FacturasCancelacion_Info)
        Try
            Return FacturasCancelacionDAL.GetCancelacionesPorResponderSinRFCEmisorConEstatusEnProceso()
        Catch ex As Exception
            ' Shares its error text with GetCancelacionesPorResponderSinEmisor, so the logged name
            ' does not tell the two apart.
            Throw New Exception(String.Format("GetCancelacionesPorResponderSinEmisor(Metodo: GetCancelacionesPorResponderSinEmisor) ; ERROR : ({0})", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Reads detail lines for a list of header Ids, as opposed to the UUID-keyed lookups above.
    ''' </summary>
    Public Function GetCancelacionesDetails(ByVal Ids As List(Of Integer)) As DataTable
        Try
            Return FacturasCancelacionDAL.GetCancelacionesDetails(Ids)
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelacionesDetails(Metodo: GetCancelacionesDetails) ; ERROR : ({0})", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Returns the data layer's answer on whether a record exists for this UUID.
    ''' </summary>
    Public Function ExisteComprobante(ByVal UUID As String) As Boolean
        Try
            Return FacturasCancelacionDAL.ExisteComprobante(UUID)
        Catch ex As Exception
            Throw New Exception(String.Format("ExisteComprobante(Metodo: ExisteComprobante) ; ERROR : ({0})", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Single-UUID lookup returning one entity. GetCancelacionesInfo handles a list of UUIDs.
    ''' </summary>
    Public Function GetCancelacionInfo(ByVal UUID As String) As CLS_FacturasCancelacion_Info
        Try
            Return FacturasCancelacionDAL.GetCancelacionInfo(UUID)
        Catch ex As Exception
            Throw New Exception(String.Format("GetCancelacionInfo(Metodo: GetCancelacionInfo) ; ERROR : ({0})", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Widens the Observaciones and CondicionesPago columns of the data layer's header table to
    ''' varchar(500), the same length the template gives those fields. If the first call fails, the
    ''' second is not attempted.
    ''' </summary>
    Public Sub UpdateFields()
        Try
            MOD_Funciones.AlterColumnVarchar(FacturasCancelacionDAL.HeaderTableName, "Observaciones", 500)
            MOD_Funciones.AlterColumnVarchar(FacturasCancelacionDAL.HeaderTableName, "CondicionesPago", 500)
        Catch ex As Exception
            Throw New Exception(String.Format("UpdateFields(Método: UpdateFields); Error: ({0})", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Asks the data layer to create the pending-cancellations procedure and returns its integer
    ''' result.
    ''' </summary>
    Public Function CreateStoredProcedureCancelacionesPendientes() As Integer
        Try
            Return FacturasCancelacionDAL.CreateStoredProcedureCancelacionesPendientes
        Catch ex As Exception
            Throw New Exception(String.Format("CreateStoredProcedureCancelacionesPendientes(Método: CreateStoredProcedureCancelacionesPendientes); Error: ({0})", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Shared, so it neither uses nor needs the instance data layer or its connection string. Looks
    ''' up the report by name, starts a blank one if none is found or its Id is not positive, then
    ''' sets name, type and the three filter questions. It saves only when the report's
    ''' ActualizarPorChk flag is true and then returns the report's Id when positive, otherwise the
    ''' Save result. For example, an existing report with Id 7 and the flag off returns 7 without
    ''' saving, and a new report with the flag off returns 0.
    ''' </summary>
    Public Shared Function GetOrCreateReportCancelacionesPendientes() As Integer
        Dim ReportId As Integer = 0
        Dim Usuario As String = Environment.UserName.ToString

        Dim ReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim ReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = ReportBAL.GetReport("Cancelaciones Pendientes")
        If ReportInfo Is Nothing OrElse ReportInfo.Id <= 0 Then
            'Reporte no encontrado o no creado
            ReportInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        With ReportInfo
            .Name = "Cancelaciones Pendientes"
            .Description = "Cancelaciones Pendientes"
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Query
            .SQLStatement = Usuario
            Dim ReportQuestions As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)

            Dim eFolio As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            ' The filter is named "Origen" but prompted to the user as "Serie".
            eFolio.FilterName = "Origen"
            eFolio.FilterPrompt = "Serie"
            eFolio.FieldType = "String"
            eFolio.CompareOperator = "="
            ReportQuestions.Add(eFolio)

            Dim eReceptor As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            eReceptor.FilterName = "Receptor"
            eReceptor.FilterPrompt = "Receptor"
            eReceptor.FieldType = "String"
            eReceptor.CompareOperator = "="
            ReportQuestions.Add(eReceptor)

            Dim ActualizarPorChk As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            ActualizarPorChk.FilterName = "ActualizarPorChk"
            ActualizarPorChk.FilterPrompt = "ActualizarPorChk"
            ' Set from the eFieldType member, while the other two questions use the text "String".
            ActualizarPorChk.FieldType = eBook.BusinessLayer.CLS_Template_Fields.eFieldType.String
            ActualizarPorChk.CompareOperator = "="
            ReportQuestions.Add(ActualizarPorChk)

            'Guardamos el reporte
            If .ActualizarPorChk Then
                ' The question list built above is stored only through this call, so with the flag
                ' off the questions are discarded.
                ReportId = ReportBAL.Save(ReportInfo, ReportQuestions)
            End If
            'Regresamos la identificacion del reporte
            If .Id > 0 Then
                ReportId = .Id
            Else
                ReportId = ReportId
            End If
        End With
        ' Holds the existing report's Id when it had one. Otherwise it holds Save's result, or 0
        ' if nothing was saved.
        Return ReportId
    End Function
End Class
End Namespace
