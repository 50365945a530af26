' Builds the definition of the used-vehicle complement book for the Facturak module, and reads
' stored complement records through CLS_VehiculosUsadosDAO. The constructor creates the DAO that
' GetComplementoByOperationId delegates to, so lookups need only a constructed instance.
' GetBookStructure fills a CLS_BookInfo and a CLS_Template. It takes the template's fields from
' CreateTemplateFields and its version from the Version field, then wraps both in a
' CLS_BookStructure. The _BookName field supplies both the book's Name and the template's
' Description. Failures in field creation reach callers through GetBookStructure's wrapped
' exception.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Namespace BusinessLayer.Complementos
Public Class CLS_VehiculosUsadosBAL

    ''' <summary>
    ''' Created once in the constructor and reused by every lookup on this instance; the class never
    ''' replaces it.
    ''' </summary>
    Private oVehiculosUsadosDAO As CLS_VehiculosUsadosDAO

#Region "Propiedades"

    ''' <summary>
    ''' Assigned to the template's Version in GetBookStructure; this is the only value the class
    ''' uses for the template version.
    ''' </summary>
    Private Version As String = "3.3.0.21"

    ''' <summary>
    ''' Public and writable, and read on each GetBookStructure call. A caller that assigns it
    ''' beforehand therefore changes both the book Name and the template Description. Its initial
    ''' value is taken from the DAO's BookName when the instance is created.
    ''' </summary>
    Public _BookName As String = LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos.CLS_VehiculosUsadosDAO.BookName

#End Region

#Region "Constructor"

    Public Sub New()
        oVehiculosUsadosDAO = New CLS_VehiculosUsadosDAO
    End Sub

#End Region

#Region "Métodos"

    ''' <summary>
    ''' Passes both ids straight to the DAO without any checks, so results for an unknown pair, and
    ''' any exception, come from the DAO.
    ''' </summary>
    Public Function GetComplementoByOperationId(OperationBookId As Integer, OperationId As Integer) As CLS_VehiculoUsadoInfo
        Return oVehiculosUsadosDAO.GetComplementoByOperationId(OperationBookId, OperationId)
    End Function

    ''' <summary>
    ''' Builds a new structure on each call, including a new field collection, so separate calls do
    ''' not share field objects. AssemblyName is handed unchanged to the CLS_BookStructure
    ''' constructor.
    ''' </summary>
    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        Dim _BookStructure As CLS_BookStructure = Nothing
        Try

            Dim oBookInfo As New CLS_BookInfo
            With oBookInfo
                .Description = "Complemento DGII Vehículo Usado"
                .IsForModule = True
                .ModuleName = ModuleInformation.Facturak
                .Name = _BookName
            End With

            Dim oTemplateInfo As New CLS_Template
            With oTemplateInfo
                .Description = _BookName
                .Fields = CreateTemplateFields()
                .Version = Version
            End With

            ' The third argument repeats the same literal used above for the book Description.
            _BookStructure = New CLS_BookStructure(AssemblyName, oBookInfo, "Complemento DGII Vehículo Usado", oTemplateInfo)

        Catch ex As Exception
            ' Any failure is rethrown with a prefix and the original kept as InnerException. This
            ' includes a failure already rewrapped by CreateTemplateFields. For example, a message
            ' X reaches the caller as "GetBookStructure => Message => X".
            Throw New Exception(String.Format("GetBookStructure => Message => {0}", ex.Message), ex)
        End Try
        ' Reached only when no exception was thrown, so on this path the structure built above is
        ' returned.
        Return _BookStructure
    End Function

    ''' <summary>
    ''' Returns the fields in the order they are added, and every field uses SectionType "E". The
    ''' visible rows sit at Coord_X 5, stepping Coord_Y by 20 from 20 to 300. From 20 through 220,
    ''' TabIndex equals Coord_Y divided by 4; for example, Km at Coord_Y 220 has TabIndex 55.
    ''' </summary>
    Private Function CreateTemplateFields() As CLS_Template_Field_Collection
        Dim oField As CLS_Template_Fields
        Dim _Fields As CLS_Template_Field_Collection
        Try
            _Fields = New CLS_Template_Field_Collection
            oField = New CLS_Template_Fields

            ' Hidden, read-only and mandatory, with the fixed DefaultValue "VehiculosUsados"
            ' naming this complement's modality.
            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 20
            oField.Description = "ModalidadComplemento"
            oField.FieldName = "ModalidadComplemento"
            oField.FieldType = cDatatype.String
            oField.Hide = True
            oField.Length = 50
            oField.isMandatory = True
            oField.Letter = String.Empty
            oField.Read_Only = True
            oField.SectionType = "E"
            oField.TabIndex = 5
            oField.Width = 112
            oField.DefaultValue = "VehiculosUsados"
            oField.Documentation = "Modalidad del Complemento."
            _Fields.Add(oField)

            ' In this template, numeric fields pair Letter "0" with DefaultValue 0, while string
            ' fields use an empty Letter and an empty DefaultValue.
            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 40
            oField.Description = "Codigo"
            oField.Documentation = "Código del Complemento DGII."
            oField.FieldName = "Codigo"
            oField.FieldType = cDatatype.Numeric
            oField.Hide = False
            oField.Length = 50
            oField.isMandatory = False
            oField.Letter = "0"
            oField.Read_Only = False
            oField.SectionType = "E"
            oField.TabIndex = 10
            oField.Width = 112
            oField.DefaultValue = 0
            _Fields.Add(oField)

            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 60
            oField.Description = "Tipo"
            oField.Documentation = "Tipo del Vehículo usado, camión, vehículo de motor."
            oField.FieldName = "Tipo"
            oField.FieldType = cDatatype.Numeric
            oField.Hide = False
            oField.Length = 50
            oField.isMandatory = False
            oField.Letter = "0"
            oField.Read_Only = False
            oField.SectionType = "E"
            oField.TabIndex = 15
            oField.Width = 112
            oField.DefaultValue = 0
            _Fields.Add(oField)

            ' VIN is the only field capped at Length 30. The other fields allow 50, and
            ' Observaciones allows 500.
            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 80
            oField.Description = "VIN"
            oField.Documentation = "Número de Identificación del Vehículo usado."
            oField.FieldName = "VIN"
            oField.FieldType = cDatatype.String
            oField.Hide = False
            oField.Length = 30
            oField.isMandatory = False
            oField.Letter = String.Empty
            oField.Read_Only = False
            oField.SectionType = "E"
            oField.TabIndex = 20
            oField.Width = 112
            oField.DefaultValue = String.Empty
            _Fields.Add(oField)

            ' Width is 250 for LocacionCarro and Observaciones and 150 for Color, PlacaOMatricula
            ' and EstadoVehiculo; every other field uses 112.
            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 100
            oField.Description = "LocacionCarro"
            oField.Documentation = "Lugar donde se encuentra el carro."
            oField.FieldName = "LocacionCarro"
            oField.FieldType = cDatatype.String
            oField.Hide = False
            oField.Length = 50
            oField.isMandatory = False
            oField.Letter = String.Empty
            oField.Read_Only = False
            oField.SectionType = "E"
            oField.TabIndex = 25
            oField.Width = 250
            oField.DefaultValue = String.Empty
            _Fields.Add(oField)

            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 120
            oField.Description = "Marca"
            oField.Documentation = "Marca del Vehículo usado"
            oField.FieldName = "Marca"
            oField.FieldType = cDatatype.String
            oField.Hide = False
            oField.Length = 50
            oField.isMandatory = False
            oField.Letter = String.Empty
            oField.Read_Only = False
            oField.SectionType = "E"
            oField.TabIndex = 30
            oField.Width = 112
            oField.DefaultValue = String.Empty
            _Fields.Add(oField)

            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 140
            oField.Description = "Modelo"
            oField.Documentation = "Modelo del Vehículo usado"
            oField.FieldName = "Modelo"
            oField.FieldType = cDatatype.String
            oField.Hide = False
            oField.Length = 50
            oField.isMandatory = False
            oField.Letter = String.Empty
            oField.Read_Only = False
            oField.SectionType = "E"
            oField.TabIndex = 35
            oField.Width = 112
            oField.DefaultValue = String.Empty
            _Fields.Add(oField)

            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 160
            oField.Description = "Color"
            oField.Documentation = "Color del Vehículo usado"
            oField.FieldName = "Color"
            oField.FieldType = cDatatype.String
            oField.Hide = False
            oField.Length = 50
            oField.isMandatory = False
            oField.Letter = String.Empty
            oField.Read_Only = False
            oField.SectionType = "E"
            oField.TabIndex = 40
            oField.Width = 150
            oField.DefaultValue = String.Empty
            _Fields.Add(oField)

            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 180
            oField.Description = "PlacaOMatricula"
            oField.Documentation = "Placa o Matricula del Vehículo usado"
            oField.FieldName = "PlacaOMatricula"
            oField.FieldType = cDatatype.String
            oField.Hide = False
            oField.Length = 50
            oField.isMandatory = False
            oField.Letter = String.Empty
            oField.Read_Only = False
            oField.SectionType = "E"
            oField.TabIndex = 45
            oField.Width = 150
            oField.DefaultValue = String.Empty
            _Fields.Add(oField)

            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 200
            oField.Description = "EstadoVehiculo"
            oField.Documentation = "Estado del Vehículo usado"
            oField.FieldName = "EstadoVehiculo"
            oField.FieldType = cDatatype.String
            oField.Hide = False
            oField.Length = 50
            oField.isMandatory = False
            oField.Letter = String.Empty
            oField.Read_Only = False
            oField.SectionType = "E"
            oField.TabIndex = 50
            oField.Width = 150
            oField.DefaultValue = String.Empty
            _Fields.Add(oField)


            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 220
            oField.Description = "Km"
            oField.Documentation = "Kilómetros recorridos por el Vehículo usado"
            oField.FieldName = "Km"
            oField.FieldType = cDatatype.Numeric
            oField.Hide = False
            oField.Length = 50
            oField.isMandatory = False
            oField.Letter = "0"
            oField.Read_Only = False
            oField.SectionType = "E"
            oField.TabIndex = 55
            oField.Width = 112
            oField.DefaultValue = 0
            _Fields.Add(oField)

            ' This field and the next two are hidden numeric amounts placed in a second column at
            ' Coord_X 50. They share Coord_Y 260 and 280 with the visible
            ' MontoDepreciacionAcumulada and ComplementoSubsanacionDGII rows, which stay at
            ' Coord_X 5.
            oField = New CLS_Template_Fields
            oField.Coord_X = 50
            oField.Coord_Y = 240
            oField.Description = "ValorDeAdquisicion"
            oField.Documentation = "Precio o Costo de Adquisición."
            oField.FieldName = "ValorDeAdquisicion"
            oField.FieldType = cDatatype.Numeric
            oField.Hide = True
            oField.Length = 50
            oField.isMandatory = False
            oField.Letter = "0"
            oField.Read_Only = False
            oField.SectionType = "E"
            oField.TabIndex = 60
            oField.Width = 112
            oField.DefaultValue = 0
            _Fields.Add(oField)

            oField = New CLS_Template_Fields
            oField.Coord_X = 50
            oField.Coord_Y = 260
            oField.Description = "OtrosCargos"
            oField.Documentation = "Transporte, seguros, etc."
            oField.FieldName = "OtrosCargos"
            oField.FieldType = cDatatype.Numeric
            oField.Hide = True
            oField.Length = 50
            oField.isMandatory = False
            oField.Letter = "0"
            oField.Read_Only = False
            oField.SectionType = "E"
            oField.TabIndex = 65
            oField.Width = 112
            oField.DefaultValue = 0
            _Fields.Add(oField)

            ' TabIndex 75 puts this hidden amount after MontoDepreciacionAcumulada (70) in tab
            ' order, even though it is added earlier.
            oField = New CLS_Template_Fields
            oField.Coord_X = 50
            oField.Coord_Y = 280
            oField.Description = "MontoFacturado"
            oField.Documentation = "Monto de Depreciación Acumulada generado en el Comprobante Fiscal."
            oField.FieldName = "MontoFacturado"
            oField.FieldType = cDatatype.Numeric
            oField.Hide = True
            oField.Length = 50
            oField.isMandatory = False
            oField.Letter = "0"
            oField.Read_Only = False
            oField.SectionType = "E"
            oField.TabIndex = 75
            oField.Width = 112
            oField.DefaultValue = 0
            _Fields.Add(oField)


            ' TabIndex 70 places this row between OtrosCargos (65) and MontoFacturado (75), so tab
            ' order does not follow the order the fields are added in.
            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 260
            oField.Description = "MontoDepreciacionAcumulada"
            oField.Documentation = "Monto de Depreciación Acumulada"
            oField.FieldName = "MontoDepreciacionAcumulada"
            oField.FieldType = cDatatype.String
            oField.Hide = False
            oField.Length = 50
            oField.isMandatory = False
            oField.Letter = String.Empty
            oField.Read_Only = False
            oField.SectionType = "E"
            oField.TabIndex = 70
            oField.Width = 112
            oField.DefaultValue = String.Empty
            _Fields.Add(oField)

            ' A YesNo field with no DefaultValue assigned, so it keeps the value a new
            ' CLS_Template_Fields starts with.
            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 280
            oField.Description = "ComplementoSubsanacionDGII"
            oField.Documentation = "Control para saber si el Complemento es una Subsanación o no."
            oField.FieldName = "ComplementoSubsanacionDGII"
            oField.FieldType = CLS_Template.cDatatype.YesNo
            oField.Hide = False
            oField.Length = 50
            oField.isMandatory = False
            oField.Letter = String.Empty
            oField.Read_Only = False
            oField.SectionType = "E"
            oField.TabIndex = 75
            oField.Width = 112
            _Fields.Add(oField)

            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 300
            oField.Description = "Observaciones"
            oField.Documentation = "Observaciones del Complemento."
            oField.FieldName = "Observaciones"
            oField.FieldType = cDatatype.String
            oField.Hide = False
            oField.Length = 500
            oField.isMandatory = False
            oField.Letter = String.Empty
            oField.Read_Only = False
            oField.SectionType = "E"
            oField.TabIndex = 80
            oField.Width = 250
            oField.DefaultValue = String.Empty
            _Fields.Add(oField)

            ' The collection holds 17 fields, one for each Add call above.
            Return _Fields
        Catch ex As Exception
            ' Rethrows with only the original message and no inner exception, so GetBookStructure
            ' wraps this new exception rather than the original one.
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

End Class
End Namespace
