' Manages the payment-complement records and the configurable grid views ("subsets") that list
' them. The three GetOrCreate functions share one pattern. Each looks up a subset by a fixed code
' and repairs it if its process list or header/detail link is empty, saving the result. If no
' subset is stored, each builds and saves a new one, but only when its report source can be found
' by name. The file also removes a payment through the data layer with optional message boxes,
' saves a stamped receipt's XML to a folder, prompts for e-mail addresses and strips non-digits
' from account numbers.
Imports DevExpress.XtraEditors
Imports System.Windows.Forms
Imports System.Xml
Imports System.IO
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos
    Partial Public Class CLS_RecepcionPagosBAL
        ''' <summary>
        ''' Data-access object created in the constructor; SuprimirPago replaces it with a fresh
        ''' instance on each call.
        ''' </summary>
        Private _RecepcionPagosDAO As DataLayer.Complementos.CLS_RecepcionPagosDAO
        Private _Version As String = "4.4.8.5"
        ''' <summary>
        ''' The book names are copied from shared members of the DAO type when each instance is
        ''' initialized.
        ''' </summary>
        Private _BookName As String = DataLayer.Complementos.CLS_RecepcionPagosDAO.BookName
        Private _BookName2 As String = DataLayer.Complementos.CLS_RecepcionPagosDAO.BookName2
        Private _BookName3 As String = DataLayer.Complementos.CLS_RecepcionPagosDAO.BookName3
        Private _BookName4 As String = DataLayer.Complementos.CLS_RecepcionPagosDAO.BookName4
        Private _BookName5 As String = DataLayer.Complementos.CLS_RecepcionPagosDAO.BookName5
        Private _BookName6 As String = DataLayer.Complementos.CLS_RecepcionPagosDAO.BookName6

        Private Const m_DefaultIntegradorCode As String = "eIntegradorPagos"
        ''' <summary>
        ''' Subset codes are the keys passed to GetSubSetConfiguration: this one identifies the
        ''' issued-payments view, and the next one the received-payments view.
        ''' </summary>
        Public Const m_DefaultSubsetCode As String = "RecepcionPagoSubset"
        Public Const m_DefaultSubsetCode2 As String = "RecepcionPagoRecibidosSubset"
        Public Const m_DefaultSubsetCodePagosProveedores As String = "ComplementosPagosRecibidosSubset"
        Public Const m_DefaultSubsetCodePagosClientes As String = "ComplementosPagosEmitidoSubset"

        Public Const ProgramName As String = "Polizas"
        Public Const SectionName As String = "Polizas"
        Public Const m_DefaultSubsetCode3 As String = "RecepcionPagoSubsetAlmacenDrogas"

        ''' <summary>
        ''' Prefix only: GetOrCreateSubsetOperacion appends "Guardata" or "AuditaNET" to form the
        ''' stored code.
        ''' </summary>
        Public Const m_DefaultSubsetOperacion As String = "SubsetOperacionGuardata"

        Private IdOperacionNueva As Integer = 0

        ''' <summary>
        ''' Labels for the payment actions, each held as a fixed string on the instance.
        ''' </summary>
        Private Proc_VisualizarPago As String = "Visualizar Pago"
        Private Proc_VerXML As String = "Ver XML"
        Private Proc_DescargarXML As String = "Descargar XML"
        Private Proc_DescargarPDF As String = "Descargar PDF"
        Private Proc_SuprimirPago As String = "Suprimir Pago"
        Private Proc_Enviar As String = "Enviar"
        Private Proc_Cancelar As String = "Cancelar"
        Private Proc_TimbrarPago As String = "Timbrar Pago"
        Private Proc_EnviarAGuardata As String = "Enviar a Guardata"
        Private Proc_UpdateEmail As String = "Actualizar correo"

        Private Proc_ExportLineal As String = "Exportación Lineal"


        Public Sub New()
            _RecepcionPagosDAO = New DataLayer.Complementos.CLS_RecepcionPagosDAO
        End Sub

#Region "Subchat"
        ''' <summary>
        ''' Mail is ByRef, so the caller receives whatever the user finally typed, even when the
        ''' function returns False.
        ''' </summary>
        Private Function InputMail(ByRef Mail As String, Optional CorreosPago As String = "", Optional ByVal RFC As String = "") As Boolean
            Dim rst As Boolean = False

            If Not String.IsNullOrEmpty(CorreosPago) Then
                Mail = InputBox("Captura Correo del Destinatario " + RFC, "Email", Mail + ";" + CorreosPago)
            Else
                Mail = InputBox("Captura Correo del Destinatario " + RFC, "Email", Mail)
            End If


            ' Cancelling the InputBox yields an empty string, so a cancel and an empty answer both
            ' end here with False.
            If String.IsNullOrEmpty(Mail) Then Return False

            If Not CLS_Email.IsValidEmailAddress(Mail) Then

                If MessageBox.Show("Correo inválido. ¿Capturar de Nuevo?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    ' The retry passes only the rejected text. The prompt is pre-filled with it,
                    ' and no second address list or RFC is added. The recursion ends when a valid
                    ' address is entered, the user cancels, or the user answers No.
                    Return InputMail(Mail)
                Else
                    Return False
                End If
            End If

            Return True

        End Function

#End Region

        ''' <summary>
        ''' Keeps only the ASCII digits 0–9 in their original order. For example, "12-34 56" becomes
        ''' "123456". A null or empty input returns an empty string, as does input with no digits.
        ''' </summary>
        Private Function SoloNumeros(ByVal NumeroCuenta As String) As String
            Dim Permitidos As String = "0123456789"
            Dim SRes As String = ""

            If Not String.IsNullOrEmpty(NumeroCuenta) Then
                Dim LstCar() As Char = NumeroCuenta.ToCharArray
                For Each Car As Char In LstCar
                    If Permitidos.Contains(Car) Then
                        SRes += Car
                    End If
                Next
            End If
            Return SRes
        End Function


        ''' <summary>
        ''' Deletes through the data layer and returns whatever id it reports. A value above zero is
        ''' treated as success. Pregunta only decides whether the outcome is shown in a message box;
        ''' the return value is the same either way.
        ''' </summary>
        Public Overridable Function SuprimirPago(ByVal idPAG As Integer, ByVal Pregunta As Boolean) As Integer
            _RecepcionPagosDAO = New DataLayer.Complementos.CLS_RecepcionPagosDAO
            Dim lnIdPAG As Integer = _RecepcionPagosDAO.SuprimirPago(idPAG)

            If lnIdPAG > 0 Then
                If Pregunta Then
                    MessageBox.Show("Se ha suprimido el pago correctamente", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                If Pregunta Then
                    MessageBox.Show("Error al suprimir el pago", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If

            Return lnIdPAG
        End Function

        ''' <summary>
        ''' Returns the received-payments subset, repairing or creating it as needed. Returns
        ''' Nothing when no subset is stored and the "Pagos-Recibidos" report id is not above zero.
        ''' </summary>
        Public Function GetOrCreateSubsetPagosRecibidos() As CLS_SubsetInfo
            Dim rst As CLS_SubsetInfo = Nothing
            Dim SubsetBAL As New CLS_SubSet
            Dim subset As CLS_SubsetInfo = SubsetBAL.GetSubSetConfiguration(m_DefaultSubsetCode2)
            If subset IsNot Nothing Then
                ' Or evaluates both sides. The two repairs below are independent: processes are
                ' added only when the list is empty, and the detail link is set only when the
                ' header field is empty. Whatever the stored subset already has is kept.
                If subset.Processes.Count = 0 Or String.IsNullOrEmpty(subset.RelationShipFieldEnc) Then
                    'This is posible because the Subset is Empty, create deatil
                    Dim ReportBAL As New CLS_ReportBAL
                    ' The detail report is looked up by name each time the repair runs, but its id
                    ' is used only if the relationship block below executes.
                    Dim SourceIdDetail As Integer = ReportBAL.GetId("Fact_Pagos-Recibidos-Subconjunto")
                    Dim Prcesses As New List(Of CLS_SubsetProcessInfo)
                    Prcesses = Conf_ProcesosPagosRecibidos()
                    If subset.Processes.Count = 0 Then
                        For Each Proc As CLS_SubsetProcessInfo In Prcesses
                            subset.Processes.Add(Proc)
                        Next
                    End If

                    ' The link joins each header row's UUID to detail rows whose UUIDP matches,
                    ' giving a master-detail view.
                    If String.IsNullOrEmpty(subset.RelationShipFieldEnc) Then
                        subset.SourceDetail = True
                        subset.SourceIdDetail = SourceIdDetail
                        subset.SourceTypeDetail = CLS_SubsetInfo.eSubSetSourceType.eTable
                        subset.RelationShipFieldEnc = "UUID"
                        subset.RelationShipFieldDet = "UUIDP"
                    End If

                    ' Save returns the stored id, and it is written back so the returned object
                    ' matches the saved record.
                    subset.Id = SubsetBAL.Save(subset)
                End If
                rst = subset
            Else
                'Crear el subconjunto, dejarlo en falso en lugar de error
                Dim ReportBAL As New CLS_ReportBAL
                Dim IdReporte As Integer = ReportBAL.GetId("Pagos-Recibidos")
                Dim IdReporteDetalle As Integer = ReportBAL.GetId("Fact_Pagos-Recibidos-Subconjunto")
                ' Only the header report id is checked before building. The detail id is assigned
                ' as returned by GetId.
                If IdReporte > 0 Then


                    subset = New CLS_SubsetInfo
                    subset.Processes = New List(Of CLS_SubsetProcessInfo)
                    With subset
                        .AllowEdit = False
                        .AllowNew = False
                        .Code = m_DefaultSubsetCode2
                        .DisplayEmailButton = False
                        .DisplayExcelButton = True
                        .DisplayPreviewButton = True
                        .MultiSelect = True
                        .SourceId = IdReporte
                        .SourceType = CLS_SubsetInfo.eSubSetSourceType.eTable
                        .Title = "Pagos Recibidos"
                        .SourceDetail = True
                        .SourceIdDetail = IdReporteDetalle
                        .SourceTypeDetail = CLS_SubsetInfo.eSubSetSourceType.eTable
                        .RelationShipFieldEnc = "UUID"
                        .RelationShipFieldDet = "UUIDP"
                    End With

                    Dim Prcesses As New List(Of CLS_SubsetProcessInfo)
                    Prcesses = Conf_ProcesosPagosRecibidos()
                    For Each Proc As CLS_SubsetProcessInfo In Prcesses
                        subset.Processes.Add(Proc)
                    Next

                    subset.Id = SubsetBAL.Save(subset)
                    rst = subset
                Else

                End If
            End If
            Return rst
        End Function

        ''' <summary>
        ''' Builds the operations subset code from Satellite: 0 gives "SubsetOperacionGuardata" and
        ''' any other value gives "SubsetOperacionAuditaNET". Any failure is rethrown as a new
        ''' Exception whose message begins with a fixed Spanish text followed directly by the
        ''' original message.
        ''' </summary>
        Public Function GetOrCreateSubsetOperacion(ByVal Satellite As Integer, ByVal Origen As String) As CLS_SubsetInfo
            Dim rst As CLS_SubsetInfo = Nothing
            Dim SP As String = "SP_RPT_Operacion"
            Dim ReportBAL As CLS_ReportBAL

            Try

                Dim SubsetBAL As New CLS_SubSet
                Dim subset As CLS_SubsetInfo = SubsetBAL.GetSubSetConfiguration($"{m_DefaultSubsetOperacion}{If(Satellite = 0, "Guardata", "AuditaNET")}")

                ' Unlike the payment subsets, the repair here fills in only an empty process list.
                ' It sets no detail source and no relationship fields, and still saves whenever
                ' either check matches.
                If subset IsNot Nothing Then
                    'Obtener la configuracion, y validar que contenga el registro del detalle asociado, por que si no un usuario pudo haberlo modificado
                    If subset.Processes.Count = 0 Or String.IsNullOrEmpty(subset.RelationShipFieldEnc) Then
                        'This is posible because the Subset is Empty, create deatil
                        ReportBAL = New CLS_ReportBAL

                        Dim Prcesses As New List(Of CLS_SubsetProcessInfo)
                        Prcesses = Conf_ProcesosPagos()
                        If subset.Processes.Count = 0 Then
                            For Each Proc As CLS_SubsetProcessInfo In Prcesses
                                subset.Processes.Add(Proc)
                            Next
                        End If

                        subset.Id = SubsetBAL.Save(subset)
                    End If
                    rst = subset
                Else

                    ReportBAL = New CLS_ReportBAL
                    Dim IdReporte As Integer = ReportBAL.GetId(SP)
                    ' Nothing is created when the "SP_RPT_Operacion" report cannot be found, and
                    ' the function returns Nothing.
                    If IdReporte > 0 Then


                        subset = New CLS_SubsetInfo
                        subset.Processes = New List(Of CLS_SubsetProcessInfo)

                        With subset
                            .AllowEdit = False
                            .AllowNew = False
                            .Code = $"{m_DefaultSubsetOperacion}{If(Satellite = 0, "Guardata", "AuditaNET")}"
                            .DisplayEmailButton = False
                            .DisplayExcelButton = True
                            .DisplayPreviewButton = True
                            .MultiSelect = True
                            .SourceId = IdReporte
                            .SourceType = CLS_SubsetInfo.eSubSetSourceType.eTable
                            ' The title ends with the same suffix as the code, e.g. Satellite 1
                            ' gives "Operaciones (Pre-Facturas) AuditaNET".
                            .Title = $"{ "Operaciones (Pre-Facturas) "}{If(Satellite = 0, "Guardata", "AuditaNET")}"
                        End With

                        Dim Prcesses As New List(Of CLS_SubsetProcessInfo)
                        Prcesses = Conf_ProcesosPagos()
                        For Each Proc As CLS_SubsetProcessInfo In Prcesses
                            subset.Processes.Add(Proc)
                        Next

                        subset.Id = SubsetBAL.Save(subset)
                        rst = subset
                    Else

                    End If
                End If

            Catch ex As Exception
                Dim message As String = "Error al Crear Subconjunto Operaciones (Prefacturas)" & ex.Message
                Console.Write("CLS_RecepcionPagosBAL.GetOrCreateSubsetOperacion.(LN_1035)")
                Throw New Exception(message)
            End Try

            Return rst

        End Function

        ''' <summary>
        ''' Same get-repair-create flow as GetOrCreateSubsetPagosRecibidos, but for issued payments.
        ''' It uses the "Pagos-Subconjunto" and "Fact_Pagos-Subconjunto" reports, the
        ''' Conf_ProcesosPagos process list and the title "Pagos Emitidos".
        ''' </summary>
        Public Function GetOrCreateSubset() As CLS_SubsetInfo
            Dim rst As CLS_SubsetInfo = Nothing
            Dim SubsetBAL As New CLS_SubSet
            Dim subset As CLS_SubsetInfo = SubsetBAL.GetSubSetConfiguration(m_DefaultSubsetCode)
            If subset IsNot Nothing Then
                ' A stored subset with both processes and a relationship field is returned
                ' unchanged without saving.
                If subset.Processes.Count = 0 Or String.IsNullOrEmpty(subset.RelationShipFieldEnc) Then
                    'This is posible because the Subset is Empty, create deatil
                    Dim ReportBAL As New CLS_ReportBAL
                    Dim SourceIdDetail As Integer = ReportBAL.GetId("Fact_Pagos-Subconjunto")
                    Dim Prcesses As New List(Of CLS_SubsetProcessInfo)
                    Prcesses = Conf_ProcesosPagos()
                    If subset.Processes.Count = 0 Then
                        For Each Proc As CLS_SubsetProcessInfo In Prcesses
                            subset.Processes.Add(Proc)
                        Next
                    End If

                    If String.IsNullOrEmpty(subset.RelationShipFieldEnc) Then
                        subset.SourceDetail = True
                        subset.SourceIdDetail = SourceIdDetail
                        subset.SourceTypeDetail = CLS_SubsetInfo.eSubSetSourceType.eTable
                        subset.RelationShipFieldEnc = "UUID"
                        subset.RelationShipFieldDet = "UUIDP"
                    End If

                    subset.Id = SubsetBAL.Save(subset)
                End If
                rst = subset
            Else
                'Crear el subconjunto, dejarlo en falso en lugar de error
                Dim ReportBAL As New CLS_ReportBAL
                ' Both report ids are looked up by name before the check, so the detail lookup
                ' runs even when creation is skipped.
                Dim IdReporte As Integer = ReportBAL.GetId("Pagos-Subconjunto")
                Dim IdReporteDetalle As Integer = ReportBAL.GetId("Fact_Pagos-Subconjunto")
                If IdReporte > 0 Then


                    subset = New CLS_SubsetInfo
                    subset.Processes = New List(Of CLS_SubsetProcessInfo)
                    With subset
                        .AllowEdit = False
                        .AllowNew = False
                        .Code = m_DefaultSubsetCode
                        .DisplayEmailButton = False
                        .DisplayExcelButton = True
                        .DisplayPreviewButton = True
                        .MultiSelect = True
                        .SourceId = IdReporte
                        .SourceType = CLS_SubsetInfo.eSubSetSourceType.eTable
                        .Title = "Pagos Emitidos"
                        .SourceDetail = True
                        .SourceIdDetail = IdReporteDetalle
                        .SourceTypeDetail = CLS_SubsetInfo.eSubSetSourceType.eTable
                        .RelationShipFieldEnc = "UUID"
                        .RelationShipFieldDet = "UUIDP"
                    End With

                    Dim Prcesses As New List(Of CLS_SubsetProcessInfo)
                    Prcesses = Conf_ProcesosPagos()
                    For Each Proc As CLS_SubsetProcessInfo In Prcesses
                        subset.Processes.Add(Proc)
                    Next

                    subset.Id = SubsetBAL.Save(subset)
                    rst = subset
                Else

                End If
            End If
            Return rst
        End Function

        ' Se Exporta los recibos timbrados a una ruta especificada
        Public Function ExportToXML(ByVal folio As Integer, ByVal folder As String)

            Dim da As New DataLayer.Complementos.CLS_RecepcionPagosDAO
            ' Fetches the row holding the stamped document for the given operation id. Its CFDXML
            ' column carries the full XML text.
            Dim dr As DataRow = da.GetXMLByOperationID(folio)

            Dim xml As New XmlDocument
            ' The text is parsed twice: as an XmlDocument so it can be saved as-is, and below as a
            ' DataSet so header attributes can be read as table columns.
            xml.LoadXml(dr("CFDXML").ToString)

            Dim Reader As StringReader
            Reader = New StringReader(dr("CFDXML").ToString)
            Dim ds As New DataSet
            ds.ReadXml(Reader)

            ' The file name joins the Serie and Folio attributes of the first Comprobante row,
            ' e.g. Serie "A" and Folio "15" give "A15.xml". If either attribute is absent from the
            ' XML, the column lookup fails.
            Dim nombre As String = $"{ds.Tables("Comprobante").Rows(0)("Serie").ToString}{ds.Tables("Comprobante").Rows(0)("Folio").ToString + ".xml"}"
            Dim file As String = Path.Combine(folder, nombre)


            ' XmlDocument.Save overwrites any existing file of the same name in the folder.
            xml.Save(file)

            ' Only the file name is returned, not the full path, so callers must combine it with
            ' folder themselves.
            Return nombre


        End Function

    End Class
End Namespace
