' Turns CFDI payroll receipts into payroll entities, copies their key values onto a gMaestra
' record, and registers a default receipts report with its print template.
' CreateReceptorNominaObject walks a list of XML elements. It loads each matching Receptor, Emisor
' or cfdi:Nomina element into a DataSet and copies the attribute columns onto a Nomina12 entity.
' The FillgMaestraObjectWithRecibo overloads get a payroll entity from a file path, a parsed
' DataSet or an entity already built. They write the payroll type, a generated key, the pay
' periodicity and the pay date onto the ByRef record, and the 1.2 variants loaded from a file also
' set the totals. GetOrCreateDefaultFormatPrint upserts a report definition by name and attaches
' an .rpt file to its Id, and the last three methods hand off to the data layer held in db.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports CFDLib.Entities
Imports CFDLib.Entities.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation
Namespace Business
 Partial Public Class CLS_ReciboBAL

    ''' <summary>
    ''' Builds the Nomina12 entity from the complement's child elements; a null or empty list yields
    ''' an entity with no Receptor or Emisor. Elements are handled in list order, and each match
    ''' replaces the Receptor or Emisor set by an earlier one, so with several matching elements the
    ''' last one wins.
    ''' </summary>
    Public Function CreateReceptorNominaObject(ByVal Any As List(Of System.Xml.XmlElement)) As CFDLib.Entities.Complementos.Nomina12.NominaEntity
        Try
            CreateReceptorNominaObject = New CFDLib.Entities.Complementos.Nomina12.NominaEntity
            Dim Entity As CFDLib.Entities.Complementos.Nomina12.NominaEntity = CreateReceptorNominaObject
            Dim dtNomina As DataTable
            Dim xml As System.Xml.XmlElement
            If Not Any Is Nothing Then
                If Any.Count > 0 Then
                    For Each xml In Any
                        ' GetElementsByTagName searches all descendants by qualified name, and
                        ' only the first Receptor it returns is read.
                        If xml.GetElementsByTagName("Receptor").Count > 0 Then
                            Entity.Receptor = New CFDLib.Entities.Complementos.Nomina12.ReceptorEntity
                            Dim node As System.Xml.XmlNode = xml.GetElementsByTagName("Receptor").Item(0)
                            ' Parsing the node's OuterXml in element fragment mode lets
                            ' DataSet.ReadXml infer a schema from this one element. Its attributes
                            ' become columns of the first table, and repeated child elements such
                            ' as SubContratacion get tables of their own.
                            Dim txtReader As New System.Xml.XmlTextReader(node.OuterXml, System.Xml.XmlNodeType.Element, Nothing)
                            Dim ds As New DataSet
                            ds.ReadXml(txtReader)
                            dtNomina = New DataTable
                            ' The first inferred table holds the Receptor element itself. Each
                            ' column is tested before it is read because an attribute absent from
                            ' the XML produces no column at all, and reading an absent column
                            ' through row.Item would throw.
                            dtNomina = ds.Tables(0)
                            For Each row As DataRow In dtNomina.Rows
                                If dtNomina.Columns.Contains("ClaveEntFed") Then
                                    ' Values are assigned by implicit conversion from the row's
                                    ' Object, so a value that does not convert to the property's
                                    ' type raises here and ends in the Catch below.
                                    Entity.Receptor.ClaveEntFed = row.Item("ClaveEntFed")
                                End If
                                If dtNomina.Columns.Contains("SalarioDiarioIntegrado") Then
                                    Entity.Receptor.SalarioDiarioIntegrado = row.Item("SalarioDiarioIntegrado")
                                End If
                                If dtNomina.Columns.Contains("SalarioBaseCotApor") Then
                                    Entity.Receptor.SalarioBaseCotApor = row.Item("SalarioBaseCotApor")
                                End If
                                If dtNomina.Columns.Contains("Banco") Then
                                    Entity.Receptor.Banco = row.Item("Banco")
                                End If
                                If dtNomina.Columns.Contains("PeriodicidadPago") Then
                                    Entity.Receptor.PeriodicidadPago = row.Item("PeriodicidadPago")
                                End If
                                If dtNomina.Columns.Contains("RiesgoPuesto") Then
                                    Entity.Receptor.RiesgoPuesto = row.Item("RiesgoPuesto")
                                End If
                                If dtNomina.Columns.Contains("Puesto") Then
                                    Entity.Receptor.Puesto = row.Item("Puesto")
                                End If
                                If dtNomina.Columns.Contains("Departamento") Then
                                    Entity.Receptor.Departamento = row.Item("Departamento")
                                End If
                                If dtNomina.Columns.Contains("NumEmpleado") Then
                                    Entity.Receptor.NumEmpleado = row.Item("NumEmpleado")
                                End If
                                If dtNomina.Columns.Contains("TipoRegimen") Then
                                    Entity.Receptor.TipoRegimen = row.Item("TipoRegimen")
                                End If

                                If dtNomina.Columns.Contains("TipoJornada") Then
                                    Entity.Receptor.TipoJornada = row.Item("TipoJornada")
                                End If
                                If dtNomina.Columns.Contains("Sindicalizado") Then
                                    Entity.Receptor.Sindicalizado = row.Item("Sindicalizado")
                                End If
                                If dtNomina.Columns.Contains("TipoContrato") Then
                                    Entity.Receptor.TipoContrato = row.Item("TipoContrato")
                                End If
                                If dtNomina.Columns.Contains("Antigüedad") Then
                                    Entity.Receptor.Antigüedad = row.Item("Antigüedad")
                                End If
                                If dtNomina.Columns.Contains("FechaInicioRelLaboral") Then
                                    Entity.Receptor.FechaInicioRelLaboral = row.Item("FechaInicioRelLaboral")
                                End If
                                If dtNomina.Columns.Contains("NumSeguridadSocial") Then
                                    Entity.Receptor.NumSeguridadSocial = row.Item("NumSeguridadSocial")
                                End If
                                If dtNomina.Columns.Contains("Curp") Then
                                    Entity.Receptor.Curp = row.Item("Curp")
                                End If
                                If dtNomina.Columns.Contains("CuentaBancaria") Then
                                    Entity.Receptor.CuentaBancaria = row.Item("CuentaBancaria")
                                End If
                            Next
                            ' SubContratacion children form their own table, and the list is
                            ' created only when that table exists, so Receptor.SubContrataciones
                            ' stays unset for receipts without subcontracting. Example: two
                            ' SubContratacion elements give two entries, each holding RfcLabora
                            ' and PorcentajeTiempo when those attributes appear.
                            If ds.Tables.Contains("SubContratacion") Then
                                Entity.Receptor.SubContrataciones = New List(Of CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity)
                                For Each row As DataRow In ds.Tables("SubContratacion").Rows
                                    Dim subC As New CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity
                                    If ds.Tables("SubContratacion").Columns.Contains("RfcLabora") Then
                                        subC.RfcLabora = row.Item("RfcLabora")
                                    End If
                                    If ds.Tables("SubContratacion").Columns.Contains("PorcentajeTiempo") Then
                                        subC.PorcentajeTiempo = row.Item("PorcentajeTiempo")
                                    End If

                                    Entity.Receptor.SubContrataciones.Add(subC)
                                Next

                            End If
                        End If
                        If xml.GetElementsByTagName("Emisor").Count > 0 Then
                            Entity.Emisor = New CFDLib.Entities.Complementos.Nomina12.EmisorEntity
                            Dim node As System.Xml.XmlNode = xml.GetElementsByTagName("Emisor").Item(0)
                            Dim txtReader As New System.Xml.XmlTextReader(node.OuterXml, System.Xml.XmlNodeType.Element, Nothing)
                            Dim ds As New DataSet
                            ds.ReadXml(txtReader)
                            ' Unlike the Receptor branch, this checks that ReadXml produced a
                            ' table before reading Tables(0); with no table, the new Emisor stays
                            ' empty.
                            If Not ds Is Nothing Then
                                If ds.Tables.Count > 0 Then
                                    dtNomina = New DataTable
                                    dtNomina = ds.Tables(0)
                                    For Each row As DataRow In dtNomina.Rows
                                        If dtNomina.Columns.Contains("RegistroPatronal") Then
                                            ' Every row writes the same property, so when there
                                            ' are several rows the last RegistroPatronal read is
                                            ' the one kept.
                                            Entity.Emisor.RegistroPatronal = row.Item("RegistroPatronal")
                                        End If

                                    Next
                                End If
                            End If
                        End If
                        ' A cfdi:Nomina element is read whole, and the Receptor table is picked by
                        ' name from the tables inferred for all its descendants. This replaces any
                        ' Receptor built above, including its SubContrataciones list.
                        If xml.Name = "cfdi:Nomina" Then


                            Entity.Receptor = New CFDLib.Entities.Complementos.Nomina12.ReceptorEntity
                            Dim txtReader As New System.Xml.XmlTextReader(xml.OuterXml, System.Xml.XmlNodeType.Element, Nothing)
                            Dim ds2 As New DataSet
                            ds2.ReadXml(txtReader)
                            dtNomina = New DataTable
                            ' Requires a Receptor table in the parsed element; when none is
                            ' inferred, dtNomina is Nothing and the loop below fails into the
                            ' Catch.
                            dtNomina = ds2.Tables("Receptor")
                            For Each row As DataRow In dtNomina.Rows
                                If dtNomina.Columns.Contains("ClaveEntFed") Then
                                    Entity.Receptor.ClaveEntFed = row.Item("ClaveEntFed")
                                End If
                                If dtNomina.Columns.Contains("SalarioDiarioIntegrado") Then
                                    Entity.Receptor.SalarioDiarioIntegrado = row.Item("SalarioDiarioIntegrado")
                                End If
                                If dtNomina.Columns.Contains("SalarioBaseCotApor") Then
                                    Entity.Receptor.SalarioBaseCotApor = row.Item("SalarioBaseCotApor")
                                End If
                                If dtNomina.Columns.Contains("Banco") Then
                                    Entity.Receptor.Banco = row.Item("Banco")
                                End If
                                If dtNomina.Columns.Contains("PeriodicidadPago") Then
                                    Entity.Receptor.PeriodicidadPago = row.Item("PeriodicidadPago")
                                End If
                                If dtNomina.Columns.Contains("RiesgoPuesto") Then
                                    Entity.Receptor.RiesgoPuesto = row.Item("RiesgoPuesto")
                                End If
                                If dtNomina.Columns.Contains("Puesto") Then
                                    Entity.Receptor.Puesto = row.Item("Puesto")
                                End If
                                If dtNomina.Columns.Contains("Departamento") Then
                                    Entity.Receptor.Departamento = row.Item("Departamento")
                                End If
                                If dtNomina.Columns.Contains("NumEmpleado") Then
                                    Entity.Receptor.NumEmpleado = row.Item("NumEmpleado")
                                End If
                                If dtNomina.Columns.Contains("TipoRegimen") Then
                                    Entity.Receptor.TipoRegimen = row.Item("TipoRegimen")
                                End If

                                If dtNomina.Columns.Contains("TipoJornada") Then
                                    Entity.Receptor.TipoJornada = row.Item("TipoJornada")
                                End If
                                If dtNomina.Columns.Contains("Sindicalizado") Then
                                    Entity.Receptor.Sindicalizado = row.Item("Sindicalizado")
                                End If
                                If dtNomina.Columns.Contains("TipoContrato") Then
                                    Entity.Receptor.TipoContrato = row.Item("TipoContrato")
                                End If
                                If dtNomina.Columns.Contains("Antigüedad") Then
                                    Entity.Receptor.Antigüedad = row.Item("Antigüedad")
                                End If
                                If dtNomina.Columns.Contains("FechaInicioRelLaboral") Then
                                    Entity.Receptor.FechaInicioRelLaboral = row.Item("FechaInicioRelLaboral")
                                End If
                                If dtNomina.Columns.Contains("NumSeguridadSocial") Then
                                    Entity.Receptor.NumSeguridadSocial = row.Item("NumSeguridadSocial")
                                End If
                                If dtNomina.Columns.Contains("Curp") Then
                                    Entity.Receptor.Curp = row.Item("Curp")
                                End If
                                If dtNomina.Columns.Contains("CuentaBancaria") Then
                                    Entity.Receptor.CuentaBancaria = row.Item("CuentaBancaria")
                                End If
                                ' Here RegistroPatronal is read from the Receptor table. A fresh
                                ' Emisor is created for each row that has the column, replacing
                                ' any Emisor built from an Emisor element.
                                If dtNomina.Columns.Contains("RegistroPatronal") Then
                                    Entity.Emisor = New CFDLib.Entities.Complementos.Nomina12.EmisorEntity
                                    Entity.Emisor.RegistroPatronal = row.Item("RegistroPatronal")
                                End If

                            Next

                        End If
                    Next
                End If
            End If
            ' Clearing the local alias leaves the result intact, because the returned object is
            ' held in the function-name variable.
            Entity = Nothing
        Catch ex As Exception
            ' Callers receive a plain Exception whose message joins the original message and stack
            ' trace with "|"; the original exception type is not kept.
            Throw New Exception(ex.Message & "|" & ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' File-based overload for the 3.2 schema; the payroll data comes from ObtenerNominaDeXml. The
    ''' first Concepto's description serves as the payroll type and as input to the key, so the
    ''' receipt needs at least one Concepto. The key also uses the record's uuid as it stands when
    ''' the method is called.
    ''' </summary>
    Public Sub FillgMaestraObjectWithRecibo(ByRef gMaestraInfo As Entity.CLS_gMaestraInfo, ByVal FileName As String)
        Dim Nomina As NominaEntity = Me.ObtenerNominaDeXml(FileName)
        Dim Comprobante As EntityObjects.cfdv3_2.Comprobante = EntityObjects.cfdv3_2.Comprobante.LoadFromFile(FileName)

        gMaestraInfo.TipoNomina = Comprobante.Conceptos(0).descripcion
        gMaestraInfo.ClaveNomina = CreateClavenomina(Comprobante.Receptor.rfc, Nomina.NumEmpleado, Nomina.FechaInicialPago, Nomina.FechaFinalPago, Comprobante.Conceptos(0).descripcion, gMaestraInfo.uuid)
        gMaestraInfo.PeriodicidadPago = Nomina.PeriodicidadPago
        gMaestraInfo.FechaPago = Nomina.FechaPago
    End Sub

    ''' <summary>
    ''' Same steps as the 3.2 file overload, but it loads the 3.3 Comprobante type, whose members
    ''' are spelled Descripcion and Rfc.
    ''' </summary>
    Public Sub FillgMaestraObjectWithRecibo3_3(ByRef gMaestraInfo As Entity.CLS_gMaestraInfo, ByVal FileName As String)
        Dim Nomina As NominaEntity = Me.ObtenerNominaDeXml(FileName)
        Dim Comprobante As EntityObjects.cfdv3_3.Comprobante = EntityObjects.cfdv3_3.Comprobante.LoadFromFile(FileName)

        gMaestraInfo.TipoNomina = Comprobante.Conceptos(0).Descripcion
        gMaestraInfo.ClaveNomina = CreateClavenomina(Comprobante.Receptor.Rfc, Nomina.NumEmpleado, Nomina.FechaInicialPago, Nomina.FechaFinalPago, Comprobante.Conceptos(0).Descripcion, gMaestraInfo.uuid)
        gMaestraInfo.PeriodicidadPago = Nomina.PeriodicidadPago
        gMaestraInfo.FechaPago = Nomina.FechaPago
    End Sub

    ''' <summary>
    ''' Works from a Comprobante and DataSet that are already parsed instead of a file. It takes the
    ''' UUID as a parameter rather than reading it from gMaestraInfo.
    ''' </summary>
    Public Sub FillgMaestraObjectWithRecibo(ByRef gMaestraInfo As Entity.CLS_gMaestraInfo, _
                                            ByVal Comprobante As EntityObjects.cfdv3_2.Comprobante, _
                                            ByVal DsComprobante As DataSet, _
                                            ByVal UUID As String)
        Dim Nomina As NominaEntity = Me.CreateNominaEntity(DsComprobante)

        gMaestraInfo.TipoNomina = Comprobante.Conceptos(0).descripcion
        gMaestraInfo.ClaveNomina = CreateClavenomina(Comprobante.Receptor.rfc, Nomina.NumEmpleado, Nomina.FechaInicialPago, Nomina.FechaFinalPago, Comprobante.Conceptos(0).descripcion, UUID)
        gMaestraInfo.PeriodicidadPago = Nomina.PeriodicidadPago
        gMaestraInfo.FechaPago = Nomina.FechaPago
    End Sub

    ''' <summary>
    ''' Payroll 1.2 on a 3.2 receipt: the employee number and periodicity come from Nomina.Receptor,
    ''' and the key is built with CreateClavenomina12.
    ''' </summary>
    Public Sub FillgMaestraObjectWithRecibo12(ByRef gMaestraInfo As Entity.CLS_gMaestraInfo, ByVal FileName As String)
        Dim Comprobante As EntityObjects.cfdv3_2.Comprobante = EntityObjects.cfdv3_2.Comprobante.LoadFromFile(FileName)
        Dim Nomina As CFDLib.Entities.Complementos.Nomina12.NominaEntity = Me.GetNomina12Entity(FileName, Comprobante)

        gMaestraInfo.TipoNomina = Comprobante.Conceptos(0).descripcion
        gMaestraInfo.ClaveNomina = CreateClavenomina12(Comprobante.Receptor.rfc, Nomina.Receptor.NumEmpleado, Nomina.FechaInicialPago, Nomina.FechaFinalPago, Comprobante.Conceptos(0).descripcion, gMaestraInfo.uuid)
        gMaestraInfo.PeriodicidadPago = Nomina.Receptor.PeriodicidadPago
        gMaestraInfo.FechaPago = Nomina.FechaPago
        ' The amounts are derived from the complement totals. Example: TotalPercepciones 1000,
        ' TotalOtrosPagos 200 and TotalDeducciones 150 give Total 1050, Subtotal 1200 and
        ' Descuento 150.
        gMaestraInfo.Total = Convert.ToDouble(Nomina.TotalPercepciones + Nomina.TotalOtrosPagos - Nomina.TotalDeducciones)
        gMaestraInfo.Subtotal = Convert.ToDouble(Nomina.TotalPercepciones + Nomina.TotalOtrosPagos)
        gMaestraInfo.Descuento = Convert.ToDouble(Nomina.TotalDeducciones)
    End Sub

    Public Sub FillgMaestraObjectWithRecibo12_3_3(ByRef gMaestraInfo As Entity.CLS_gMaestraInfo, ByVal FileName As String)
        ' Declared As Object, so Conceptos, Descripcion, Receptor and Rfc are resolved by late
        ' binding at run time, and a missing member surfaces as a run-time error rather than at
        ' compile time.
        Dim Comprobante As Object = EntityObjects.cfdv3_3.Comprobante.LoadFromFile(FileName)
        Dim Nomina As CFDLib.Entities.Complementos.Nomina12.NominaEntity = Me.GetNomina12ObjectV3_3(FileName, Comprobante)

        gMaestraInfo.TipoNomina = Comprobante.Conceptos(0).Descripcion
        gMaestraInfo.ClaveNomina = CreateClavenomina12(Comprobante.Receptor.Rfc, Nomina.Receptor.NumEmpleado, Nomina.FechaInicialPago, Nomina.FechaFinalPago, Comprobante.Conceptos(0).Descripcion, gMaestraInfo.uuid)
        gMaestraInfo.PeriodicidadPago = Nomina.Receptor.PeriodicidadPago
        gMaestraInfo.FechaPago = Nomina.FechaPago
        gMaestraInfo.Total = Convert.ToDouble(Nomina.TotalPercepciones + Nomina.TotalOtrosPagos - Nomina.TotalDeducciones)
        gMaestraInfo.Subtotal = Convert.ToDouble(Nomina.TotalPercepciones + Nomina.TotalOtrosPagos)
        gMaestraInfo.Descuento = Convert.ToDouble(Nomina.TotalDeducciones)
    End Sub

    ''' <summary>
    ''' For an entity already built, such as one item of a list. TipoNomina comes from the
    ''' complement rather than from a Concepto, the key is left empty, and no totals are set.
    ''' </summary>
    Public Sub FillgMaestraObjectWithRecibo12_3_3_List(ByRef gMaestraInfo As Entity.CLS_gMaestraInfo, ByVal Nomina As CFDLib.Entities.Complementos.Nomina12.NominaEntity)
        gMaestraInfo.TipoNomina = Nomina.TipoNomina
        gMaestraInfo.ClaveNomina = String.Empty
        gMaestraInfo.PeriodicidadPago = Nomina.Receptor.PeriodicidadPago
        gMaestraInfo.FechaPago = Nomina.FechaPago
    End Sub

    ''' <summary>
    ''' DataSet overload for 1.2 on a 3.2 receipt. It builds the entity with
    ''' CreateNomina12Object3_3, reads the key's uuid from gMaestraInfo, and leaves Total, Subtotal
    ''' and Descuento untouched.
    ''' </summary>
    Public Sub FillgMaestraObjectWithRecibo12(ByRef gMaestraInfo As Entity.CLS_gMaestraInfo, _
                                            ByVal Comprobante As EntityObjects.cfdv3_2.Comprobante, _
                                            ByVal DsComprobante As DataSet)
        Dim Nomina As CFDLib.Entities.Complementos.Nomina12.NominaEntity = Me.CreateNomina12Object3_3(DsComprobante, Comprobante)

        gMaestraInfo.TipoNomina = Comprobante.Conceptos(0).descripcion
        gMaestraInfo.ClaveNomina = CreateClavenomina12(Comprobante.Receptor.rfc, Nomina.Receptor.NumEmpleado, Nomina.FechaInicialPago, Nomina.FechaFinalPago, Comprobante.Conceptos(0).descripcion, gMaestraInfo.uuid)
        gMaestraInfo.PeriodicidadPago = Nomina.Receptor.PeriodicidadPago
        gMaestraInfo.FechaPago = Nomina.FechaPago
    End Sub


    ''' <summary>
    ''' Ensures a report named Reporte de Recibos is defined and returns its Id; a report found by
    ''' that name is updated in place, otherwise a new definition is built. Its SQL selects every
    ''' column of tReciboXML, and it carries one date filter on FechaDeCreacion with the &gt;=
    ''' operator.
    ''' </summary>
    Public Overridable Function GetOrCreateDefaultFormatPrint() As Integer
        Dim intCIDRIDR As Integer = 0
        Dim fileAttachInfo As CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
        Dim sqlInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        Dim reportBal As CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim lstQuestions As List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
        Dim questionInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo

        Dim sqlStatement As String = "" &
                                     "SELECT " &
                                     "  tReciboXML.* " &
                                     "FROM " &
                                     "  tReciboXML " &
                                     ""

        reportBal = New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        sqlInfo = reportBal.GetReport("Reporte de Recibos")
        ' An Id of zero or below counts as not found, so the settings below go into a fresh
        ' object.
        If sqlInfo Is Nothing OrElse sqlInfo.Id <= 0 Then
            sqlInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        With sqlInfo
            .Name = "Reporte de Recibos"
            .Description = "Reporte de Recibos"
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL
            .SQLStatement = sqlStatement

            lstQuestions = New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            questionInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            With questionInfo
                .FilterName = "FechaDeCreacion"
                .FilterPrompt = "Fecha"
                .FieldType = "Fecha"
                .CompareOperator = ">="
            End With
            lstQuestions.Add(questionInfo)

            ' Saving happens only when the report's ActualizarPorChk flag is set; otherwise
            ' nothing is written, and the result depends on .Id alone.
            If .ActualizarPorChk Then
                intCIDRIDR = reportBal.Save(sqlInfo, lstQuestions)
            End If
            ' An existing Id takes precedence over the value returned by Save. Example: a report
            ' found with Id 7 returns 7. When .Id is still not positive, the result is the value
            ' from Save, or 0 when nothing was saved.
            If .Id > 0 Then
                intCIDRIDR = .Id
            Else
                'En este punto se tendria que consultar el Reporte insertado, para recuperar el Id correcto 
                'pero se asuni que se genero el mismo Id que viene en reportInfo.Id
                intCIDRIDR = intCIDRIDR
            End If
        End With

        ' The attachment is written under the same ActualizarPorChk condition as the report, and
        ' only when the report file stands beside the program; otherwise the stored one is kept.
        Dim fileName As String = "Reporte_de_Recibos.rpt"
        ' The template is looked for in the application's base directory, not in the current
        ' working directory.
        Dim filePath As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, fileName)
        If sqlInfo.ActualizarPorChk AndAlso System.IO.File.Exists(filePath) Then
            Dim fileAttachBal As CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
            Dim fileBytes As Byte() = System.IO.File.ReadAllBytes(filePath)

            fileAttachBal = New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
            ' The attachment is looked up by the receipt program's PROGRAM_SEC and the report Id,
            ' so an attachment already stored for this report is reused. When none is found, a new
            ' record is given those two keys.
            fileAttachInfo = fileAttachBal.GetFileAttach(Entity.CLS_ReciboInfo.PROGRAM_SEC, intCIDRIDR, False)
            If fileAttachInfo Is Nothing OrElse fileAttachInfo.Id <= 0 Then
                fileAttachInfo = New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
                fileAttachInfo.ProgramSec = Entity.CLS_ReciboInfo.PROGRAM_SEC
                fileAttachInfo.IdSec = intCIDRIDR
            End If
            ' The date, name and bytes are set again on every save, so the stored attachment
            ' follows the .rpt file beside the program.
            fileAttachInfo.AttachDate = Now
            fileAttachInfo.FileName = fileName
            fileAttachInfo.FileData = fileBytes

            fileAttachBal.Save(fileAttachInfo)
        End If

        ' Returns 0 when no report Id was found or produced.
        Return intCIDRIDR
    End Function

    ''' <summary>
    ''' Delegates to the data layer in db, where the search criteria are applied and the results
    ''' mapped.
    ''' </summary>
    Public Overridable Function FindBy(ByVal ReciboInfo As Entity.CLS_ReciboInfo) As System.Collections.Generic.List(Of Entity.CLS_ReciboInfo)
        Return db.FindBy(ReciboInfo)
    End Function

    ''' <summary>
    ''' Index creation is delegated to db, and the Boolean passed back is whatever the data layer
    ''' reports.
    ''' </summary>
    Public Overridable Function CreateIdComprobanteIndex() As Boolean
        Return db.CreateIdComprobanteIndex()
    End Function

    ''' <summary>
    ''' Same delegation as the index above, for the ClaveNomina index.
    ''' </summary>
    Public Overridable Function CreateClaveNominaIndex() As Boolean
        Return db.CreateClaveNominaIndex()
    End Function


 End Class
End Namespace
