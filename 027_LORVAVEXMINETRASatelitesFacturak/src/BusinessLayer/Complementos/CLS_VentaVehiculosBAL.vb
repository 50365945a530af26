' Builds the definition of the vehicle-sale complement book for the Facturak module, and reads
' stored sale complement records through CLS_VentaVehiculosDAO. The constructor creates the DAO
' that GetComplementoByOperationId delegates to. GetBookStructure fills a CLS_BookInfo and a
' CLS_Template, taking the fields from CreateTemplateFields and the version from the Version
' field, and wraps them in a CLS_BookStructure named by _BookName. Its field list is shorter than
' the used-vehicle one: VIN, EstadoVehiculo, the amounts, the subsanación flag and Observaciones.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Namespace BusinessLayer.Complementos
Public Class CLS_VentaVehiculosBAL

    ''' <summary>
    ''' Created once in the constructor and reused by every lookup on this instance.
    ''' </summary>
    Private oVentaVehiculosDAO As CLS_VentaVehiculosDAO

#Region "Propiedades"

    ''' <summary>
    ''' Assigned to the template's Version each time GetBookStructure builds the template.
    ''' </summary>
    Private Version As String = "3.2.7.1013"

    ''' <summary>
    ''' Public and writable; its value at call time becomes both the book Name and the template
    ''' Description. It starts as the DAO's BookName.
    ''' </summary>
    Public _BookName As String = LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos.CLS_VentaVehiculosDAO.BookName

#End Region

#Region "Constructor"

    Public Sub New()
        oVentaVehiculosDAO = New CLS_VentaVehiculosDAO
    End Sub

#End Region

#Region "Métodos"

    ''' <summary>
    ''' Delegates directly to the DAO without checks, so the result for an unknown id pair comes
    ''' from the DAO.
    ''' </summary>
    Public Function GetComplementoByOperationId(OperationBookId As Integer, OperationId As Integer) As CLS_VentaVehiculosInfo
        Return oVentaVehiculosDAO.GetComplementoByOperationId(OperationBookId, OperationId)
    End Function

    ''' <summary>
    ''' Builds a new structure and field collection on every call; AssemblyName is passed through
    ''' unchanged.
    ''' </summary>
    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        Dim _BookStructure As CLS_BookStructure = Nothing
        Try

            Dim oBookInfo As New CLS_BookInfo
            With oBookInfo
                .Description = "Complemento DGII Venta de Vehículos"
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

            _BookStructure = New CLS_BookStructure(AssemblyName, oBookInfo, "Complemento DGII Venta de Vehículos", oTemplateInfo)

        Catch ex As Exception
            ' Adds a prefix and keeps the original exception as InnerException; a message X
            ' becomes "GetBookStructure => Message => X".
            Throw New Exception(String.Format("GetBookStructure => Message => {0}", ex.Message), ex)
        End Try
        Return _BookStructure
    End Function

    ''' <summary>
    ''' Returns 9 fields, all with SectionType "E". Visible rows sit at Coord_X 5 from Coord_Y 20 to
    ''' 140, and hidden amounts sit at Coord_X 50 from 240 to 280. Tab order follows TabIndex rather
    ''' than position; for example, MontoDepreciacionAcumulada sits at Coord_Y 100 but has TabIndex
    ''' 70, after the hidden amounts at 60 and 65.
    ''' </summary>
    Private Function CreateTemplateFields() As CLS_Template_Field_Collection
        Dim oField As CLS_Template_Fields
        Dim _Fields As CLS_Template_Field_Collection
        Try
            _Fields = New CLS_Template_Field_Collection
            oField = New CLS_Template_Fields

            ' Hidden, read-only and mandatory, so the user does not type this value on the form.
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
            oField.DefaultValue = ""
            oField.Documentation = "Modalidad del Complemento."
            _Fields.Add(oField)


            ' VIN and EstadoVehiculo are the only visible, editable fields marked mandatory here;
            ' VIN is capped at Length 30.
            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 40
            oField.Description = "VIN"
            oField.Documentation = "Código del Complemento Venta de Vehículo DGII."
            oField.FieldName = "VIN"
            oField.FieldType = cDatatype.String
            oField.Hide = False
            oField.Length = 30
            oField.isMandatory = True
            oField.Letter = String.Empty
            oField.Read_Only = False
            oField.SectionType = "E"
            oField.TabIndex = 20
            oField.Width = 112
            oField.DefaultValue = String.Empty
            _Fields.Add(oField)


            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 60
            oField.Description = "EstadoVehiculo"
            oField.Documentation = "Nombre de Comprador."
            oField.FieldName = "EstadoVehiculo"
            oField.FieldType = cDatatype.String
            oField.Hide = False
            oField.Length = 50
            oField.isMandatory = True
            oField.Letter = String.Empty
            oField.Read_Only = False
            oField.SectionType = "E"
            oField.TabIndex = 50
            oField.Width = 150
            oField.DefaultValue = String.Empty
            _Fields.Add(oField)

            ' This field and the next two are hidden numeric amounts with Letter "0" and
            ' DefaultValue 0, laid out in the second column at Coord_X 50.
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

            oField = New CLS_Template_Fields
            oField.Coord_X = 50
            oField.Coord_Y = 280
            oField.Description = "MontoFacturado"
            oField.Documentation = "El total de la cantidad de comprobantes fiscales asociados al Complemento."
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


            ' A string field with an empty Letter and DefaultValue, shown in the visible column at
            ' Coord_Y 100.
            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 100
            oField.Description = "MontoDepreciacionAcumulada"
            oField.Documentation = "Tipo de Moneda."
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

            ' A YesNo field with no DefaultValue assigned, so it keeps the initial value of a new
            ' CLS_Template_Fields.
            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 120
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

            ' Observaciones allows 500 characters and is 250 wide, the largest length and width in
            ' this template.
            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 140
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


            Return _Fields
        Catch ex As Exception
            ' Only the message is carried forward, with no inner exception, so GetBookStructure
            ' wraps this new exception.
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

End Class
End Namespace
