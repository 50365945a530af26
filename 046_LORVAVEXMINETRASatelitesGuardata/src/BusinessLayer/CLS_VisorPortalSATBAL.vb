' Wraps a data-access object for the SAT portal viewer records and offers save, lookup, search and
' delete operations, plus an eBook definition of the same records. Every data method forwards to
' the single CLS_VisorPortalSATDAL created in the constructor. The connection string lives on that
' object, so it must be set through ConnectionString before any database method runs.
' CreateVarEnvLastUpdate instead builds a second DAL on the fly with the same connection string.
' GetBookStructure assembles the book header and a template whose fields come from
' GetTemplateFieldCollection, where three fields carry formulas over letters assigned to other
' fields.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects

Namespace BusinessLayer

    ''' <summary>
    ''' Class to interact with VisorPortalSATBAL
    ''' </summary>
    Public Class CLS_VisorPortalSATBAL

        ''' <summary>
        ''' Used three times in GetBookStructure: as the book name, as its header table name and as
        ''' the template description, so changing it renames all three together.
        ''' </summary>
        Public Const BookName As String = "VisorIngresoPortalSAT"
        ''' <summary>
        ''' Stamped on the template built in GetBookStructure; changes to the field layout in
        ''' GetTemplateFieldCollection leave this value as it is unless it is edited here.
        ''' </summary>
        Private Const TemplateVersion As String = "1.0.0.0"

        ''' <summary>
        ''' Created once per instance in the constructor and shared by every data method and by
        ''' ConnectionString; being Protected, subclasses reach the same instance.
        ''' </summary>
        Protected VisorSATDAL As CLS_VisorPortalSATDAL

        ''' <summary>
        ''' Database Connection String for this DAL
        ''' </summary>
        Property ConnectionString As String
            Set(value As String)
                ' The class keeps no copy of its own; the value is stored only on the DAL, so both
                ' getting and setting depend on the constructor having run.
                VisorSATDAL.ConnectionString = value
            End Set
            Get
                Return VisorSATDAL.ConnectionString
            End Get
        End Property

        Sub New()
            ' Creating the DAL here is what makes ConnectionString usable, since the property
            ' reads and writes through this field.
            VisorSATDAL = New CLS_VisorPortalSATDAL()
        End Sub

        ''' <summary>
        ''' Creates the project variable of the general viewer's last update (COMMON/COMMON/LAST_UPDATE_VISOR_GENERAL,
        ''' which PROC_VISOR_GENERAL_LAST_UPDATE reads) when it does not exist yet; returns its Id.
        ''' </summary>
        Public Function CreateVarEnvLastUpdate() As Integer
            ' Reads ConnectionString at call time, so it must be set beforehand; the new
            ' CLS_VisoresSATDAL serves this one call and its result is returned unchanged.
            Return New CLS_VisoresSATDAL With {.ConnectionString = ConnectionString}.CreateVarEnv("LAST_UPDATE_VISOR_GENERAL", "FECHA", String.Empty, 0)
        End Function

#Region "Save"
        ''' <summary>
        ''' Save actions regarding only one object
        ''' </summary>
        ''' <param name="DataInfo">Data transfer object used to communicate with the database</param>
        ''' <returns>Integer Result</returns>
        Public Function Save(DataInfo As CLS_VisorPortalSATInfo) As Integer
            Try
                ' This throw sits inside the Try, so callers never see this text alone: it is
                ' caught below and rethrown as "Error en Save: Sin datos en el objeto".
                If DataInfo Is Nothing Then Throw New Exception("Sin datos en el objeto")

                ' An Id of 0 marks a record not yet stored; any other value, negatives included,
                ' is treated as an existing row and sent to Update.
                If (DataInfo.Id = 0) Then
                    'Insert
                    DataInfo.Id = VisorSATDAL.Insert(DataInfo)
                    ' The caller's object is changed in place, so after a new record is saved its
                    ' Id equals the returned value, and a second Save with the same object goes to
                    ' Update.
                    Return (DataInfo.Id)
                Else
                    'Update
                    Return (VisorSATDAL.Update(DataInfo))
                End If
            Catch ex As Exception
                ' Any failure in Save, from the DAL or from the check above, leaves as a plain
                ' Exception whose text is the name of the throwing method followed by the original
                ' message. The other methods here let DAL exceptions pass through unwrapped.
                Throw New Exception(String.Format("Error en {0}: {1}", ex.TargetSite.Name, ex.Message))
            End Try
        End Function

#End Region

#Region "Get"

        ''' <summary>
        ''' Retrieve Data from DataBase considering columns of simple help
        ''' </summary>
        ''' <returns>System.Data.DataTable</returns>
        Public Function GetSimpleHelpTable() As DataTable
            ' Straight pass-through with no error wrapping; the shape of the table is decided by
            ' the DAL.
            Return (VisorSATDAL.GetSimpleHelpTable)
        End Function

        ''' <summary>
        ''' Retrieve a DataInfo from a row belonging to a binding or Search table
        ''' </summary>
        ''' <returns>Data Transfer Object</returns>
        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_VisorPortalSATInfo
            ' Converts a row the caller already holds, such as one from the help table; the
            ' overload below takes only a key.
            Return (VisorSATDAL.GetEntityObject(Row))
        End Function

        ''' <summary>
        ''' Retrieve a DataInfo from database
        ''' </summary>
        ''' <param name="Id">Data Identifier</param>
        ''' <returns>Data Transfer Object</returns>
        Public Function GetEntityObject(Id As Integer) As CLS_VisorPortalSATInfo
            ' Delegates the lookup by key to the DAL; what comes back for an unknown Id is decided
            ' there.
            Return (VisorSATDAL.GetEntityObject(Id))
        End Function
#End Region

#Region "Find and Delete"
        ''' <summary>
        ''' Search for data using filters coded on Info objects
        ''' </summary>
        ''' <param name="DataInfo">Data transfer object used to communicate with the database</param>
        ''' <returns>Collection of data transfer objects found in database</returns>
        Public Function FindBy(DataInfo As CLS_VisorPortalSATInfo) As List(Of CLS_VisorPortalSATInfo)
            ' The filters are whatever the DAL reads from DataInfo; this layer adds no checks, so
            ' a Nothing argument reaches the DAL as is.
            Return (VisorSATDAL.FindBy(DataInfo))
        End Function

        ''' <summary>
        ''' Delete a record of the database, based on a primary key
        ''' </summary>
        ''' <param name="Id">Data Identifier</param>
        ''' <returns>Boolean Result</returns>
        Public Function Delete(Id As Integer) As Boolean
            ' Returns the DAL's Boolean unchanged; no Id validation happens here, so 0 is passed
            ' on like any other key.
            Return (VisorSATDAL.Delete(Id))
        End Function
#End Region

#Region "eBOOK"

        ''' <summary>
        ''' Regresa un objeto BookStructure con toda la información necesaria para crear el libro y la plantilla
        ''' </summary>
        ''' <param name="AssemblyName">Nombre del ensamblado del cual se reclama la información del libro contable</param>
        ''' <returns>objeto tipo BookStructure</returns>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure

            ' The same text goes on the book header and on the book structure itself.
            Dim Description As String = "Book para almacenar los ingresos del portal Visor SAT"
            Dim BookDef As New CLS_BookInfo
            With BookDef
                ' A new book starts numbering at folio 1 and is created active and flagged as
                ' belonging to a module.
                .ActualFolio = 1
                .Description = Description
                .HeaderTableName = BookName
                .IsForModule = True
                .Name = BookName
                .Status = CLS_BookInfo.eStatus.Active
            End With

            Dim template As New CLS_Template
            With template
                .Description = BookName
                ' The field list is rebuilt on each call, so each structure gets its own
                ' collection.
                .Fields = (GetTemplateFieldCollection)
                .TemplateType = CLS_TemplateInfo.eType.Ingresos
                .Version = TemplateVersion
            End With

            ' AssemblyName is passed through untouched and is the only input that varies between
            ' calls.
            Return (New CLS_BookStructure(AssemblyName, BookDef, Description, template))
        End Function


        ''' <summary>
        ''' Collection of Fields for Template Definition
        ''' </summary>
        ''' <returns>CLS_Template_Field_Collection</returns>
        Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection

            ' Fourteen fields are added in display order, all in section "E" at Coord_X 5, with
            ' Coord_Y rising by 21 from 5, so the last one sits at 5 + 13 × 21 = 278.
            Dim Fields As New CLS_Template_Field_Collection()

            Dim Field As New CLS_Template_Fields
            Field = New CLS_Template_Fields
            With Field
                .BaseField = 2
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Ejercicio (Año)"
                .FieldName = "EJERCICIO"
                .FieldType = "NUMERO"
                .isMandatory = True
                ' Only this field and PERIODO set Length; a four-digit year fits exactly, while
                ' the numeric fields further down keep the default.
                .Length = 4
                .SectionType = "E"c
                .TabIndex = 2
                .Unique = False
            End With
            Fields.Add(Field)

            Field = New CLS_Template_Fields
            With Field
                .BaseField = 4
                .Coord_X = 5
                .Coord_Y = 26
                .Description = "Periodo (Mes)"
                .FieldName = "PERIODO"
                .FieldType = "TEXTO"
                .isMandatory = True
                ' PERIODO is stored as text of up to 15 characters, although EJERCICIO above is
                ' numeric.
                .Length = 15
                .SectionType = "E"c
                .TabIndex = 4
                .Unique = False
            End With
            Fields.Add(Field)

            Field = New CLS_Template_Fields
            With Field
                .BaseField = 6
                .Coord_X = 5
                .Coord_Y = 47
                .Description = "Vigentes"
                .FieldName = "VIGENTES"
                .FieldType = "NUMERO"
                .isMandatory = True
                ' Letter gives this field a name that formulas can use; VIGENTES is A and
                ' CANCELADOS is B, the two operands of TOTAL below.
                .Letter = "A"
                .SectionType = "E"c
                .TabIndex = 6
                .Unique = False
            End With
            Fields.Add(Field)

            Field = New CLS_Template_Fields
            With Field
                .BaseField = 8
                .Coord_X = 5
                .Coord_Y = 68
                .Description = "Cancelados"
                .FieldName = "CANCELADOS"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Letter = "B"
                .SectionType = "E"c
                .TabIndex = 8
                .Unique = False
            End With
            Fields.Add(Field)

            Field = New CLS_Template_Fields
            With Field
                .BaseField = 10
                .Coord_X = 5
                .Coord_Y = 89
                .Description = "Total"
                .FieldName = "TOTAL"
                .FieldType = "NUMERO"
                .isMandatory = True
                ' Combines the fields lettered A and B, so 10 vigentes and 2 cancelados give a
                ' total of 12 when the formula is evaluated as written.
                .Formula = "A + B"
                .SectionType = "E"c
                .TabIndex = 10
                .Unique = False
            End With
            Fields.Add(Field)

            Field = New CLS_Template_Fields
            With Field
                .BaseField = 12
                .Coord_X = 5
                .Coord_Y = 110
                .Description = "Subtotal"
                .FieldName = "SUBTOTAL"
                .FieldType = "NUMERO"
                .isMandatory = True
                ' SUBTOTAL and DESCUENTO get neither a Letter nor a Formula, so none of the three
                ' formulas in this template refers to them.
                .SectionType = "E"c
                .TabIndex = 12
                .Unique = False
            End With
            Fields.Add(Field)

            Field = New CLS_Template_Fields
            With Field
                .BaseField = 14
                .Coord_X = 5
                .Coord_Y = 131
                .Description = "Descuento"
                .FieldName = "DESCUENTO"
                .FieldType = "NUMERO"
                .isMandatory = True
                .SectionType = "E"c
                .TabIndex = 14
                .Unique = False
            End With
            Fields.Add(Field)

            Field = New CLS_Template_Fields
            With Field
                .BaseField = 16
                .Coord_X = 5
                .Coord_Y = 152
                .Description = "ISR Retenido"
                .FieldName = "RET_ISR"
                .FieldType = "NUMERO"
                .isMandatory = True
                ' Letters C, D and E mark the three withheld taxes that RET_TOTAL adds up.
                .Letter = "C"
                .SectionType = "E"c
                .TabIndex = 16
                .Unique = False
            End With
            Fields.Add(Field)

            Field = New CLS_Template_Fields
            With Field
                .BaseField = 18
                .Coord_X = 5
                .Coord_Y = 173
                .Description = "IVA Retenido"
                .FieldName = "RET_IVA"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Letter = "D"
                .SectionType = "E"c
                .TabIndex = 18
                .Unique = False
            End With
            Fields.Add(Field)

            Field = New CLS_Template_Fields
            With Field
                .BaseField = 18
                .Coord_X = 5
                .Coord_Y = 194
                .Description = "IEPS Retenido"
                .FieldName = "RET_IEPS"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Letter = "E"
                .SectionType = "E"c
                .TabIndex = 18
                .Unique = False
            End With
            Fields.Add(Field)

            Field = New CLS_Template_Fields
            With Field
                .BaseField = 20
                .Coord_X = 5
                .Coord_Y = 215
                .Description = "Total Retenido"
                .FieldName = "RET_TOTAL"
                .FieldType = "NUMERO"
                .isMandatory = True
                ' Sums the withheld ISR, IVA and IEPS; with 100, 50 and 0 it yields 150.
                .Formula = "C + D + E"
                .SectionType = "E"c
                .TabIndex = 20
                .Unique = False
            End With
            Fields.Add(Field)

            Field = New CLS_Template_Fields
            With Field
                .BaseField = 22
                .Coord_X = 5
                .Coord_Y = 236
                .Description = "IVA Trasladado"
                .FieldName = "TRAS_IVA"
                .FieldType = "NUMERO"
                .isMandatory = True
                ' Letters F and G follow on after E, so the transferred taxes share no letter with
                ' the withheld ones in any formula.
                .Letter = "F"
                .SectionType = "E"c
                .TabIndex = 22
                .Unique = False
            End With
            Fields.Add(Field)

            Field = New CLS_Template_Fields
            With Field
                .BaseField = 24
                .Coord_X = 5
                .Coord_Y = 257
                .Description = "IEPS Trasladado"
                .FieldName = "TRAS_IEPS"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Letter = "G"
                .SectionType = "E"c
                .TabIndex = 24
                .Unique = False
            End With
            Fields.Add(Field)

            Field = New CLS_Template_Fields
            With Field
                .BaseField = 26
                .Coord_X = 5
                .Coord_Y = 278
                .Description = "Total Trasladado"
                .FieldName = "TRAS_TOTAL"
                .FieldType = "NUMERO"
                .isMandatory = True
                ' Adds transferred IVA (F) and IEPS (G); this is the last of the three computed
                ' totals.
                .Formula = "F + G"
                .SectionType = "E"c
                .TabIndex = 26
                .Unique = False
            End With
            Fields.Add(Field)

            ' The caller owns the returned collection; nothing is cached on the instance.
            Return (Fields)

        End Function

#End Region


    End Class

End Namespace
