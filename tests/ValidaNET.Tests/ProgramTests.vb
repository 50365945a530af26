Imports LORVAVEX.MINETRA.Satelites.ValidaNET

''' <summary>
''' ValidaNET.exe &lt;login&gt; &lt;password&gt; &lt;code&gt;: CHKAUTO runs the installer on the project and tells
''' its host (the pipe MyApplication.Server) its progress or its error.
''' </summary>
Public Class ProgramTests

    ' The build folder's program (the runner may load a shadow copy, which has no libraries beside it).
    Private Shared ReadOnly Program As String = New Uri(GetType(MOD_General).Assembly.CodeBase).LocalPath

    ''' <summary>Runs ValidaNET.exe admin admin CHKAUTO on the pipe its start names (MyApplication.Server).</summary>
    Private Shared Function RunChkAuto() As String
        Return SatelliteProgram.RunChkAuto(Program, LORVAVEX.MINETRA.Satelites.ValidaNET.My.MyApplication.Server)
    End Function

    ''' <summary>
    ''' The installer's books all stand after the first run, and once after a second, the certificates' book with its
    ''' columns, the print templates' book with the columns their data class writes, the addendas' XML column made TEXT,
    ''' the default addenda types and mail templates once; it runs on to the basic reports' procedures (see README).
    ''' </summary>
    <Fact>
    Public Sub CHKAUTO_installs_the_books_once_and_reports_its_progress()
        Using StandIn As New SqlServerStandIn()
            CheckProject(StandIn)
            WriteConfig(StandIn, Program)
            Dim First As String = RunChkAuto()
            Assert.Contains("[PROGRESS]100", First)
            ' Its one error is the basic reports' procedures' step, whose procedure name, script marker and message are
            ' hidden text (see README): every step before it has run.
            Assert.EndsWith("[ERROR]:CLS_ChkValidaNet.ExecuteAssemblyBookStructure: ", First)
            RunChkAuto()
            Using Connection As New Data.SqlClient.SqlConnection(StandIn.ConnectionString("System")),
                  Twice As New Data.SqlClient.SqlCommand("SELECT COUNT(*) FROM (SELECT [Name] FROM CONF_BLOQ GROUP BY [Name] HAVING COUNT(*) > 1) AS T", Connection),
                  Own As New Data.SqlClient.SqlCommand("SELECT COUNT(*) FROM CONF_BLOQ WHERE [Name] IN ('HistorialEstatusPagado', 'COM_DocumentoGeneral')", Connection),
                  Certificates As New Data.SqlClient.SqlCommand("SELECT COUNT(SERIALNUMBER) + COUNT(CERTIFICATEFILE) + COUNT(PFXFILE) + COUNT(KEYFILEBYTES) FROM CERTIFICATEDB", Connection)
                Connection.Open()
                Assert.Equal(0, CInt(Twice.ExecuteScalar()))
                Assert.Equal(2, CInt(Own.ExecuteScalar()))
                ' The certificates' book has the columns its data class writes.
                Assert.Equal(0, CInt(Certificates.ExecuteScalar()))
                Dim PrintTemplates As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = StandIn.ConnectionString("System")}.GetHeaderTableName(LORVAVEX.MINETRA.Satelites.Facturak.CLS_PrintTemplateDAO.BookName)
                Using Columns As New Data.SqlClient.SqlCommand(String.Format("SELECT COUNT(TemplateName) + COUNT(ReportName) + COUNT(ReportType) + COUNT(Report) FROM [{0}]", PrintTemplates), Connection)
                    Assert.Equal(0, CInt(Columns.ExecuteScalar()))
                End Using
                Dim Maestra As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = StandIn.ConnectionString("System")}
                Using XmlColumn As New Data.SqlClient.SqlCommand("SELECT DATA_TYPE FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @Table AND COLUMN_NAME = @Column", Connection),
                      Types As New Data.SqlClient.SqlCommand(String.Format("SELECT COUNT(DISTINCT [code]) * 100 + COUNT(*) FROM [{0}]", Maestra.GetHeaderTableName(LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_AddendaTypeDAO.BookName)), Connection),
                      Templates As New Data.SqlClient.SqlCommand("SELECT COUNT(DISTINCT [Operation_Type]) * 100 + COUNT(*) FROM [cf_tb_mail_template]", Connection)
                    XmlColumn.Parameters.AddWithValue("@Table", Maestra.GetHeaderTableName(LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_AddendaDAO.BookName))
                    XmlColumn.Parameters.AddWithValue("@Column", LORVAVEX.MINETRA.Satelites.Facturak.BookDomainsIn.CAMPO_ADDENDAARCHIVOXML)
                    Assert.Equal("text", Convert.ToString(XmlColumn.ExecuteScalar()), ignoreCase:=True)
                    ' The twelve types the satellite's addenda classes name, once each.
                    Assert.Equal(1212, CInt(Types.ExecuteScalar()))
                    ' One mail template a receipt type, once each.
                    Dim Written As Integer = CInt(Templates.ExecuteScalar())
                    Assert.True(Written > 0 AndAlso Written Mod 101 = 0, Written.ToString())
                End Using
            End Using
        End Using
    End Sub

    ''' <summary>VFR &lt;UUID&gt;: the XML of a received CFDI saved in the received book, found by its UUID, is shown.</summary>
    <Fact>
    Public Sub VFR_shows_the_XML_of_a_received_CFDI_found_by_its_UUID()
        Using StandIn As New SqlServerStandIn(), Closer As New DialogCloser()
            LORVAVEX.EVRERA.GLOBAL.CONFIG = StandIn.Config()
            LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_ReceivedComprobanteDAO.BookName, New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues) From {
                New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("UUID", "0C8E2F4A-7B1D-4C5E-9A3F-6D2B8E1C4F70"),
                New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioSeries", "R"),
                New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioNumber", "17"),
                New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CFDXML", "<cfdi:Comprobante Serie=""R"" Folio=""17"" />"),
                New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("InvoiceDate", Today),
                New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CreatedOn", Today)}, Nothing, StandIn.ConnectionString("System"))
            MOD_General.VerXMLFact("0C8E2F4A-7B1D-4C5E-9A3F-6D2B8E1C4F70")
            ' The viewer of the CFDI, titled with its series and folio, and no "No existe el comprobante".
            Assert.Equal({"R17"}, Closer.Texts)
            ' The saved XML, character for character.
            Assert.Equal({"<cfdi:Comprobante Serie=""R"" Folio=""17"" />"}, Closer.Contents)
        End Using
    End Sub

    <Fact>
    Public Sub CHKAUTO_tells_its_host_the_error_of_a_project_without_the_book_catalogue()
        Using StandIn As New SqlServerStandIn()
            WriteConfig(StandIn, Program)
            Using Connection As New Data.SqlClient.SqlConnection(StandIn.ConnectionString("System")), Drop As New Data.SqlClient.SqlCommand("DROP TABLE CONF_BLOQ", Connection)
                Connection.Open()
                Drop.ExecuteNonQuery()
            End Using
            Assert.StartsWith("[ERROR]:", RunChkAuto())
        End Using
    End Sub

End Class
