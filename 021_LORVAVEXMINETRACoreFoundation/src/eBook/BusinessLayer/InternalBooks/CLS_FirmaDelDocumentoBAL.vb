' Business-layer wrapper for document signature records that passes reads, deletes and lookups to
' a single CLS_FirmaDelDocumentoDAL instance, adding logic of its own in three places. Save first
' looks for a matching cancel record by cycle, document and group order, and reuses that row's id,
' encrypted signature and signing date so the write becomes an update instead of an insert.
' CreateDefaultTrigger_A registers either an insert/update trigger definition or a delete trigger
' definition, and only when its configuration does not exist yet. CreateFirma and CreateFirmaWF
' build unsaved signature objects whose encrypted value is computed from document id, initials,
' cycle and signing time. The IBook members expose the constants and a fixed field template
' describing the record's columns.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Imports LORVAVEX.EVRERA.BusinessLayer

Namespace eBook.BusinessLayer.InternalBooks
    Public Class CLS_FirmaDelDocumentoBAL
        Inherits CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' Besides being returned by BookName, this name is written into BookNameTrigger when
        ''' CreateDefaultTrigger_A registers a trigger, linking the trigger row to this book.
        ''' </summary>
        Public Const m_BookName As String = "iFirmaDelDocumento"
        Public Const m_BookDescription As String = "Firmas del documento."
        Public Const m_Version As String = "4.4.6.3"


        ''' <summary>
        ''' Every query and write in this class goes through this one data-access object, so its
        ''' connection string must be set through ConnectionString before any other member is
        ''' called.
        ''' </summary>
        Private bdd As CLS_FirmaDelDocumentoDAL
        Public Const m_FixedTableName As Boolean = True

#Region "Constructores"
        ''' <summary>
        ''' Only the data-access object is created here; no connection string is assigned, so the
        ''' instance cannot reach the database until ConnectionString is set.
        ''' </summary>
        Public Sub New()
            Me.bdd = New CLS_FirmaDelDocumentoDAL
        End Sub
#End Region

        'Propiedades de la conexión
#Region "Propiedades de la conexión"
        ''' <summary>
        ''' No copy is kept in this class; both accessors read and write the data-access object's
        ''' own ConnectionString.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return Me.bdd.ConnectionString
            End Get
            Set(ByVal Value As String)
                Me.bdd.ConnectionString = Value
            End Set
        End Property
#End Region


        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_FirmaDelDocumentoInfo
            Return Me.bdd.GetEntityObject(Row)
        End Function

        Public Function GetEntityObject() As DataTable
            Return Me.bdd.GetEntityObject
        End Function
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_FirmaDelDocumentoInfo
            Return Me.bdd.GetEntityObject(Id)
        End Function
        ''' <summary>
        ''' The code text is converted with CInt, so non-numeric text raises an InvalidCastException
        ''' and fractional text is rounded to the nearest integer before the lookup.
        ''' </summary>
        Public Function GetEntityObject(ByVal Code As String) As CLS_FirmaDelDocumentoInfo
            Return Me.bdd.GetEntityObject(CInt(Code))
        End Function
        ''' <summary>
        ''' Returns the record id: the data layer's Insert result when the id is 0, otherwise the id
        ''' that was updated. Example: the caller passes Id 0, and a cancel record with Id 42 exists
        ''' for the same Ciclo, DocId and GrupoOrden, so Id becomes 42, Update runs and 42 is
        ''' returned. The argument's fields are read for the lookup, so it must not be Nothing.
        ''' </summary>
        Public Function Save(ByVal FirmaDelDocumentoInfo As CLS_FirmaDelDocumentoInfo) As Integer
            Dim FirmaCancelar As CLS_FirmaDelDocumentoInfo = Me.bdd.getEntityObjectByCicloDocumentoCancelar(FirmaDelDocumentoInfo.Ciclo, FirmaDelDocumentoInfo.DocId, FirmaDelDocumentoInfo.GrupoOrden)

            If Not (FirmaCancelar Is Nothing) Then
                'Si es considerado que la firma ya esta cancelada
                FirmaDelDocumentoInfo.Id = FirmaCancelar.Id
                ' The stored encrypted signature and signing date of the matched row are kept,
                ' replacing the values the caller computed; other fields such as Cancelada still
                ' come from the caller's object.
                FirmaDelDocumentoInfo.FirmaEncriptada = FirmaCancelar.FirmaEncriptada
                FirmaDelDocumentoInfo.FechaFirmado = FirmaCancelar.FechaFirmado
            End If

            ' An id of 0 marks a record that has never been stored; any other id is treated as
            ' existing and sent to Update.
            If Not FirmaDelDocumentoInfo Is Nothing AndAlso FirmaDelDocumentoInfo.Id = 0 Then
                Return Me.bdd.Insert(FirmaDelDocumentoInfo)
            Else
                Me.bdd.Update(FirmaDelDocumentoInfo)
                Return FirmaDelDocumentoInfo.Id
            End If

        End Function
        ''' <summary>
        ''' The data layer's return value is passed through unchanged.
        ''' </summary>
        Public Function Delete(ByVal Id As Integer) As Integer
            Return Me.bdd.Delete(Id)
        End Function

        ''' <summary>
        ''' The argument is passed to the data layer as the group id.
        ''' </summary>
        Public Function GetEntityObjectByGroup(ByVal code As Integer) As DataTable
            Return Me.bdd.GetEntityObjectByGrupo(code)
        End Function

        Public Function GetEntityObjectByCicloDocumento(ByVal CicloId As Integer, ByVal DocId As Integer) As DataTable
            Return Me.bdd.getEntityObjectByCicloDocumentoDataTable(CicloId, DocId)
        End Function

        Public Function GetEntityObjectByCicloGrupo(ByVal CicloId As Integer, ByVal GrupoId As Integer) As DataTable
            Return Me.bdd.getEntityObjectsbyCicloGrupo(CicloId, GrupoId)
        End Function

        ''' <summary>
        ''' Cancelado is passed to the data layer as a third filter alongside cycle and document id.
        ''' </summary>
        Public Function GetEntityObjectByIdDoc(ByVal CicloId As Integer, ByVal IdDoc As Integer, ByVal Cancelado As Integer) As DataTable
            Return Me.bdd.getEntityObjectByIdDoc(CicloId, IdDoc, Cancelado)
        End Function


        ''' <summary>
        ''' Trigger 0 selects the insert/update definition and any other value selects the delete
        ''' definition. Returns the saved trigger id; returns 0 when the configuration already
        ''' exists and also when any exception is raised, since the exception is swallowed.
        ''' </summary>
        Public Function CreateDefaultTrigger_A(ByVal trigger As Integer) As Integer

            Try

                If Me.bdd.ExistsDefaultTrigger_Config(trigger) = False Then

                    Dim triggerBal As New CLS_TriggersSQL_BAL
                    Dim triggerInfo As New CLS_TriggersSQL_Info

                    ' Decides where the script comes from: when the book already has this trigger,
                    ' its current script is read back through the data layer; otherwise the
                    ' built-in script function for the chosen kind is used.
                    Dim existeTriggerBook As Boolean = Me.bdd.ExistsBookTrigger(trigger)

                    With triggerInfo
                        .Name = If(trigger = 0, "trg_SerialDeIniciales_BIU", "trg_SerialDeIniciales_D")
                        .Description = If(trigger = 0, "Trigger Inserta y Actualiza SerialDeIniciales", "Trigger Elimina Ninitba SerialDeIniciales")
                        ' The code is the name with a prefix, for example
                        ' "_Trigger_trg_SerialDeIniciales_BIU" for trigger 0.
                        .Code = String.Format("_Trigger_{0}", .Name)
                        .TriggerScript = If(existeTriggerBook, bdd.getTriggerData(If(trigger = 0, "trg_SerialDeIniciales_BIU", "trg_SerialDeIniciales_D")), If(trigger = 0, NET_PublicCashWdg_iPCW_My_Data_SQLScript.TriggerSerialInicialesBIU(), NET_PublicCashWdg_iPCW_My_Data_SQLScript.TriggerSerialInicialesD()))
                        .BookNameTrigger = m_BookName
                        ' Trigger 0 sets the inserted and updated flags. Any other value sets
                        ' only the deleted flag.
                        .IsTriggerInserted = If(trigger = 0, 1, 0)
                        .IsTriggerUpdated = If(trigger = 0, 1, 0)
                        .IsTriggerDeleted = If(trigger = 0, 0, 1)
                    End With

                    ' A positive id means the definition was saved; anything else skips the reload
                    ' and script step but is still returned.
                    Dim TriggerId As Integer = triggerBal.Save(triggerInfo)

                    If TriggerId > 0 Then

                        ' The saved record is reloaded by id so the object passed on carries
                        ' exactly what was stored.
                        triggerInfo = triggerBal.GetEntityObjects(TriggerId)

                        ' The script is passed to UpdateSQLBDD_Trigger only when the book did not
                        ' already have the trigger; when it did, only the configuration record is
                        ' written.
                        If Not (existeTriggerBook) Then

                            triggerBal.UpdateSQLBDD_Trigger(triggerInfo)

                        End If

                    End If

                    Return TriggerId

                End If

            Catch ex As Exception
                ' Any failure in the lookups, the save or the script step ends here with 0, so
                ' callers cannot tell a failure from an existing configuration.
                Return 0
            End Try

            ' Reached when ExistsDefaultTrigger_Config reports that the configuration is already
            ' present.
            Return 0

        End Function

#Region "Default Book - iBook"
        ''' <summary>
        ''' Returns the constant m_BookName, the same value stored in BookNameTrigger.
        ''' </summary>
        ReadOnly Property BookName As String Implements IBook.BookName
            Get
                Return m_BookName
            End Get
        End Property

        ReadOnly Property BookDescription As String Implements IBook.BookDescription
            Get
                Return m_BookDescription
            End Get
        End Property

        ReadOnly Property Version As String Implements IBook.Version
            Get
                Return m_Version
            End Get
        End Property

        ''' <summary>
        ''' Reports the constant m_FixedTableName, which is True.
        ''' </summary>
        ReadOnly Property FixedHeaderTable As Boolean Implements IBook.FixedHeaderTable
            Get
                Return m_FixedTableName
            End Get
        End Property

        ''' <summary>
        ''' Builds a new collection of twelve field descriptors on every call, all at Coord_X 5 with
        ''' Coord_Y stepping by 20 from 5 to 225 and SectionType "E". FieldType holds the SqlDbType
        ''' name as text, so the template stores strings such as "Int", "DateTime", "Text" and
        ''' "Bit".
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IBook.GetTemplateFieldStruct
            Dim col_fields As New CLS_Template_Field_Collection
            Dim field_row As CLS_Template_Fields

            'Adición List
            field_row = New CLS_Template_Fields
            field_row.BaseField = CLS_FirmaDelDocumentoInfo.Fields.DocId
            field_row.Coord_X = 5
            field_row.Coord_Y = 5
            field_row.Description = "Id del Documento"
            field_row.FieldName = "DocId"
            ' SqlDbType.Int.ToString yields the enum member's name, "Int", not a numeric code.
            field_row.FieldType = SqlDbType.Int.ToString
            field_row.isMandatory = True
            field_row.Letter = String.Empty
            field_row.Length = 50
            field_row.Read_Only = False
            field_row.SectionType = "E"c
            field_row.TabIndex = 0
            col_fields.Add(field_row)

            field_row = New CLS_Template_Fields
            field_row.BaseField = CLS_FirmaDelDocumentoInfo.Fields.FechaFirmado
            field_row.Coord_X = 5
            field_row.Coord_Y = 25
            field_row.Description = "Fecha de la firma."
            field_row.FieldName = "FechaFirmado"
            field_row.FieldType = SqlDbType.DateTime.ToString
            field_row.isMandatory = True
            field_row.Letter = String.Empty
            field_row.Length = 50
            field_row.isMandatory = True
            field_row.Read_Only = False
            field_row.SectionType = "E"c
            field_row.TabIndex = 5
            col_fields.Add(field_row)

            field_row = New CLS_Template_Fields
            field_row.BaseField = CLS_FirmaDelDocumentoInfo.Fields.GrupoFirmante
            field_row.Coord_X = 5
            field_row.Coord_Y = 45
            field_row.Description = "GrupoFirmante"
            field_row.FieldName = "GrupoFirmante"
            field_row.FieldType = SqlDbType.Int.ToString
            field_row.isMandatory = False
            field_row.Letter = String.Empty
            field_row.Length = 50
            field_row.Read_Only = False
            field_row.SectionType = "E"c
            field_row.TabIndex = 10
            col_fields.Add(field_row)

            field_row = New CLS_Template_Fields
            field_row.BaseField = CLS_FirmaDelDocumentoInfo.Fields.Ciclo
            field_row.Coord_X = 5
            field_row.Coord_Y = 65
            field_row.Description = "Id del ciclo anual "
            field_row.FieldName = "Ciclo"
            field_row.FieldType = SqlDbType.Int.ToString
            field_row.isMandatory = True
            field_row.Letter = String.Empty
            field_row.Length = 50
            field_row.isMandatory = True
            field_row.Read_Only = False
            field_row.SectionType = "E"c
            field_row.TabIndex = 15
            col_fields.Add(field_row)

            field_row = New CLS_Template_Fields
            field_row.BaseField = CLS_FirmaDelDocumentoInfo.Fields.Iniciales
            field_row.Coord_X = 5
            field_row.Coord_Y = 85
            field_row.Description = "Iniciales del firmante"
            field_row.FieldName = "Iniciales"
            field_row.FieldType = SqlDbType.Int.ToString
            field_row.isMandatory = True
            field_row.Letter = String.Empty
            field_row.Length = 50
            field_row.Read_Only = False
            field_row.SectionType = "E"c
            field_row.TabIndex = 20
            col_fields.Add(field_row)

            field_row = New CLS_Template_Fields
            field_row.BaseField = CLS_FirmaDelDocumentoInfo.Fields.Ciclo
            field_row.Coord_X = 5
            field_row.Coord_Y = 105
            field_row.Description = "Firmante del documento encriptado"
            field_row.FieldName = "FirmaEncriptada"
            field_row.FieldType = SqlDbType.Text.ToString
            field_row.isMandatory = True
            field_row.Letter = String.Empty
            ' The encrypted signature gets a length of 1000, far larger than the 50 used by the
            ' other text and numeric fields.
            field_row.Length = 1000
            field_row.Read_Only = False
            field_row.SectionType = "E"c
            field_row.TabIndex = 25
            col_fields.Add(field_row)

            field_row = New CLS_Template_Fields
            field_row.BaseField = CLS_FirmaDelDocumentoInfo.Fields.Ciclo
            field_row.Coord_X = 5
            field_row.Coord_Y = 125
            field_row.Description = "Cancelada"
            field_row.FieldName = "Cancelada"
            ' Bit fields in this template use a length of 10 rather than 50.
            field_row.FieldType = SqlDbType.Bit.ToString
            field_row.isMandatory = False
            field_row.Letter = String.Empty
            field_row.Length = 10
            field_row.Read_Only = False
            field_row.SectionType = "E"c
            field_row.TabIndex = 30
            col_fields.Add(field_row)

            field_row = New CLS_Template_Fields
            field_row.BaseField = CLS_FirmaDelDocumentoInfo.Fields.Ciclo
            field_row.Coord_X = 5
            field_row.Coord_Y = 145
            field_row.Description = "Fecha de cancelación"
            field_row.FieldName = "FechaCancelacion"
            field_row.FieldType = SqlDbType.DateTime.ToString
            field_row.isMandatory = False
            field_row.Letter = String.Empty
            field_row.Length = 50
            field_row.Read_Only = False
            field_row.SectionType = "E"c
            field_row.TabIndex = 35
            col_fields.Add(field_row)

            field_row = New CLS_Template_Fields
            field_row.BaseField = CLS_FirmaDelDocumentoInfo.Fields.Ciclo
            field_row.Coord_X = 5
            field_row.Coord_Y = 165
            field_row.Description = "Firmante del documento"
            field_row.FieldName = "FirmanteDocumentoCiclo"
            field_row.FieldType = SqlDbType.Int.ToString
            field_row.isMandatory = False
            field_row.Letter = String.Empty
            field_row.Length = 50
            field_row.Read_Only = False
            field_row.SectionType = "E"c
            field_row.TabIndex = 40
            col_fields.Add(field_row)

            field_row = New CLS_Template_Fields
            field_row.BaseField = CLS_FirmaDelDocumentoInfo.Fields.Ciclo
            field_row.Coord_X = 5
            field_row.Coord_Y = 185
            field_row.Description = "placeholder1"
            field_row.FieldName = "placeholder1"
            field_row.FieldType = SqlDbType.Int.ToString
            field_row.isMandatory = False
            field_row.Letter = String.Empty
            field_row.Length = 50
            field_row.Read_Only = False
            field_row.SectionType = "E"c
            field_row.TabIndex = 45
            col_fields.Add(field_row)

            field_row = New CLS_Template_Fields
            field_row.BaseField = CLS_FirmaDelDocumentoInfo.Fields.Ciclo
            field_row.Coord_X = 5
            field_row.Coord_Y = 205
            field_row.Description = "placeholder2"
            field_row.FieldName = "placeholder2"
            field_row.FieldType = SqlDbType.Bit.ToString
            field_row.isMandatory = False
            field_row.Letter = String.Empty
            field_row.Length = 10
            field_row.Read_Only = False
            field_row.SectionType = "E"c
            field_row.TabIndex = 50
            col_fields.Add(field_row)

            field_row = New CLS_Template_Fields
            field_row.BaseField = CLS_FirmaDelDocumentoInfo.Fields.Ciclo
            field_row.Coord_X = 5
            field_row.Coord_Y = 225
            field_row.Description = "Place holder"
            field_row.FieldName = "placeholder3"
            field_row.FieldType = SqlDbType.DateTime.ToString
            field_row.isMandatory = False
            field_row.Letter = String.Empty
            field_row.Length = 50
            field_row.Read_Only = False
            field_row.SectionType = "E"c
            field_row.TabIndex = 35
            col_fields.Add(field_row)


            Return col_fields
        End Function
        ''' <summary>
        ''' Builds an unsaved signature object; the caller is expected to pass it to Save.
        ''' GrupoOrden and DocumentoBookId are not set here, and GrupoOrden is one of the keys Save
        ''' uses to find a cancel record.
        ''' </summary>
        Public Function CreateFirma(ByVal idCiclo As Integer, ByVal idGrupo As Integer, ByVal idDoc As Integer, ByVal iniciales As String,
                                    ByVal cancelar As Integer, ByVal id As Integer) As CLS_FirmaDelDocumentoInfo

            Dim retorno As New CLS_FirmaDelDocumentoInfo
            With retorno
                .Id = id
                .DocId = idDoc
                ' The signing time is read once and reused in the encrypted string, so the
                ' encrypted value and FechaFirmado agree to the second.
                .FechaFirmado = Date.Now
                .GrupoFirmante = idGrupo
                .Iniciales = iniciales
                .Ciclo = idCiclo
                ' The plain text is DocId, Iniciales, Ciclo and the signing time joined by pipes,
                ' for example "7|AB|3|" followed by the time in yyyy-MM-dd HH:mm:ss form.
                ' GrupoFirmante is not part of it, and fractions of a second are dropped.
                .FirmaEncriptada = CLS_Encryption.Encrypt(String.Format("{0}|{1}|{2}|{3}", .DocId, .Iniciales, .Ciclo, .FechaFirmado.ToString("yyyy-MM-dd HH:mm:ss")))
                .Cancelada = cancelar
                ' Only the value 1 sets a cancellation date; any other value leaves
                ' FechaCancelacion at whatever the new object starts with.
                If cancelar = 1 Then
                    .FechaCancelacion = Date.Now
                End If
            End With

            Return retorno
        End Function

        ''' <summary>
        ''' Same construction as CreateFirma, but it also sets the group order and the document book
        ''' id, so the result carries every key Save uses when looking up a cancel record.
        ''' </summary>
        Public Function CreateFirmaWF(ByVal idCiclo As Integer, ByVal idGrupo As Integer, ByVal idDoc As Integer, ByVal iniciales As String,
                                    ByVal cancelar As Integer, ByVal id As Integer, ByVal OrdenGrupo As Integer, ByVal DocumentoBookId As Integer) As CLS_FirmaDelDocumentoInfo

            Dim retorno As New CLS_FirmaDelDocumentoInfo
            With retorno
                .Id = id
                .DocId = idDoc
                .FechaFirmado = Date.Now
                .GrupoFirmante = idGrupo
                .Iniciales = iniciales
                .Ciclo = idCiclo
                ' The encrypted text is built exactly as in CreateFirma; neither GrupoOrden nor
                ' DocumentoBookId is part of it.
                .FirmaEncriptada = CLS_Encryption.Encrypt(String.Format("{0}|{1}|{2}|{3}", .DocId, .Iniciales, .Ciclo, .FechaFirmado.ToString("yyyy-MM-dd HH:mm:ss")))
                .Cancelada = cancelar
                If cancelar = 1 Then
                    .FechaCancelacion = Date.Now
                End If
                ' GrupoOrden, together with Ciclo and DocId, selects the cancel record that Save
                ' reuses.
                .GrupoOrden = OrdenGrupo
                .DocumentoBookId = DocumentoBookId
            End With

            Return retorno
        End Function


#End Region


    End Class


End Namespace
