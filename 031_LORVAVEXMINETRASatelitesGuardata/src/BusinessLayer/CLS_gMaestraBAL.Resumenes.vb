' Business-layer operations on stored comprobante records, plus the report definitions and summary
' queries built on them. Most methods hand straight to a data-layer object (gMaestraDAL or
' m_gMaestraDAL); many catch failures and rethrow a new Exception carrying only the message. Save
' inserts or updates a record, then for new records looks for a PDF beside the source XML, stores
' it through CLS_FileAttach on the system connection, and updates the record again so IdPDF is
' written. The GetOrCreate methods load a CLS_ReportInfo by name or build a new one, refill its
' SQL and filter questions, and save it only when ActualizarPorChk is set. The GetResumen methods
' call stored procedures directly with a parameter Hashtable that always includes
' gUsuario.Iniciales.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects

Namespace BusinessLayer
    Partial Public Class CLS_gMaestraBAL

        ''' <summary>
        ''' gets the id of the comprobante stored in guardata by its UUID
        ''' </summary>
        ''' <param name="UUID">the UUID of the CFDI</param>
        ''' <returns>the id of the comprobante</returns>
        Public Function GetComprobanteId(ByVal UUID As String) As Integer
            Try
                ' The data layer resolves the UUID to a record id; ExistComprobante treats any
                ' value above zero as an existing record.
                Return gMaestraDAL.GetComprobanteId(UUID)
            Catch ex As Exception
                ' Only the message survives the rethrow: callers see a plain Exception, and the
                ' original exception type and inner stack trace are not attached.
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' The Boolean comes straight from the data layer; StatusComprobante is a pass-through over
        ''' this method.
        ''' </summary>
        Public Function GetComprobanteStatus(ByVal UUID As String) As Boolean
            Try
                Return gMaestraDAL.GetComprobanteStatus(UUID)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Returns all the vouchers that have not yet been sent to the accounting
        ''' </summary>
        Public Overridable Function GetEntityObjectsNoContablilizadas() As System.Collections.Generic.List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo)
            ' No Try here, so data-layer exceptions reach the caller with their original type.
            Return m_gMaestraDAL.GetEntityObjectsNoContablilizadas()
        End Function

        ''' <summary>
        ''' returns the list of vauchers for a selected Month and year
        ''' </summary>
        Public Function GetEntityObjectsbyMesAñoDt(ByVal Mes As String, ByVal Anio As Integer) As System.Data.DataTable
            Try
                ' Mes is passed as a string and Anio as an integer, without checks, and the
                ' DataTable is returned as the data layer builds it.
                Return m_gMaestraDAL.GetEntityObjectsbyMesAñoDt(Mes, Anio)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Overload that also passes a field selector. It calls gMaestraDAL, not m_gMaestraDAL as
        ''' the two-argument version does.
        ''' </summary>
        Public Function GetEntityObjectsbyMesAñoDt(ByVal Mes As String, ByVal Anio As Integer, ByVal FieldName As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo.FieldNames) As System.Data.DataTable
            Try
                Return gMaestraDAL.GetEntityObjectsbyMesAñoDt(Mes, Anio, FieldName)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' validates if a comprobante is or not already imported by its UUID
        ''' </summary>
        Public Overridable Function ExistComprobante(ByVal UUID As String) As Boolean
            Try
                ' A returned id of zero or below counts as "not imported", so a UUID with no
                ' stored record gives False instead of an error, provided the data layer returns a
                ' non-positive value.
                Return Me.GetComprobanteId(UUID) > 0
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Overridable wrapper, so a subclass can change the status rule without touching
        ''' GetComprobanteStatus.
        ''' </summary>
        Public Overridable Function StatusComprobante(ByVal UUID As String) As Boolean
            Try
                Return Me.GetComprobanteStatus(UUID)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' saves a gMaestra object
        ''' </summary>
        ''' <param name="gMaestraInfo"> is the object to save</param>
        ''' <param name="conn"> is the satellite connection string</param>
        ''' <param name="FullFileNAme"> is the complete path to the file </param>
        ''' <param name="Transaction">is the transaction, (Null value if you dont need a transaction)</param>
        Public Overridable Function Save(ByVal gMaestraInfo As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo, Optional ByVal FullFileNAme As String = "", Optional ByVal Transaction As LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction = Nothing, Optional ByVal conn As String = Nothing) As Integer
            ' When gMaestraInfo is Nothing, no branch runs and the function ends without a Return,
            ' so the caller gets 0, the Integer default.
            If gMaestraInfo IsNot Nothing Then

                ' A positive ID means the record already exists. It is only updated, and this path
                ' never looks for or attaches a PDF.
                If gMaestraInfo.ID > 0 Then
                    ' Without a transaction, the conn overload is used. conn defaults to Nothing,
                    ' so the data layer picks the connection in that case.
                    If Transaction Is Nothing Then
                        m_gMaestraDAL.Update(gMaestraInfo, conn)
                    Else
                        m_gMaestraDAL.Update(gMaestraInfo, Transaction)
                    End If

                    Return gMaestraInfo.ID
                Else
                    Dim Id As Integer = 0
                    If Transaction Is Nothing Then
                        Id = m_gMaestraDAL.Insert(gMaestraInfo, conn)
                    Else
                        ' Under a transaction, the Insert return value is ignored and Id is read
                        ' back from gMaestraInfo.ID. It stays at the non-positive value checked
                        ' above unless Insert assigns the object's ID.
                        m_gMaestraDAL.Insert(gMaestraInfo, Transaction)
                        Id = gMaestraInfo.ID

                    End If
                    ' Writing Id back makes the closing Update below target the row just inserted.
                    gMaestraInfo.ID = Id
                    'guardado del PDF
                    If Not String.IsNullOrEmpty(FullFileNAme) Then
                        ' Without a transaction, the PDF is attached only if the insert returned a
                        ' positive id. With a transaction it is always tried, because Id may still
                        ' be 0 there.
                        If Id > 0 Or Transaction IsNot Nothing Then
                            ' The swap ignores case and replaces every ".xml" in the path.
                            ' For example, "C:\in\A1.xml" is looked up as
                            ' "C:\in\A1.pdf". When no sibling PDF exists, nothing is attached and
                            ' IdPDF keeps its value.
                            Dim PdfFileName As String = System.Text.RegularExpressions.Regex.Replace(FullFileNAme, "\.xml", ".pdf", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                            If System.IO.File.Exists(PdfFileName) Then
                                Dim BalFiles As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
                                ' The attachment goes through its own business object on
                                ' CONFIG.SystemConnectionString. It is given neither conn nor
                                ' Transaction.
                                BalFiles.ConnectionString = CONFIG.SystemConnectionString
                                Dim FileAttchInfo As New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
                                FileAttchInfo.AttachDate = Now.Date
                                ' IdSec links the attachment to the comprobante id, and ProgramSec
                                ' tags it as a Guardata PDF.
                                FileAttchInfo.IdSec = Id
                                FileAttchInfo.ProgramSec = "GuardataPDF"
                                ' Keeps only the text after the last backslash, so "C:\in\A1.pdf"
                                ' is stored as "A1.pdf". A path that uses forward slashes is kept
                                ' whole.
                                FileAttchInfo.FileName = PdfFileName.Split("\"c).Last
                                ' The whole PDF is read into memory before saving, and a read
                                ' failure is not caught in this method.
                                FileAttchInfo.FileData = IO.File.ReadAllBytes(PdfFileName)
                                FileAttchInfo.ContentType = "PDF"
                                Dim idPDF As Integer = BalFiles.Save(FileAttchInfo)
                                ' IdPDF changes only when the attachment save returns a positive
                                ' id. Otherwise it keeps whatever value the caller set.
                                If idPDF > 0 Then
                                    gMaestraInfo.IdPDF = idPDF
                                End If
                            End If
                        End If
                    End If

                    ' This second Update runs on every insert, whether or not a PDF was attached,
                    ' so the stored row gets IdPDF and any other changes made after the insert.
                    If Transaction Is Nothing Then
                        m_gMaestraDAL.Update(gMaestraInfo, conn)
                    Else
                        m_gMaestraDAL.Update(gMaestraInfo, Transaction)
                    End If
                    ' Returns the new id, which can be 0 when an insert without a transaction did
                    ' not produce one.
                    Return Id
                End If
            End If
        End Function

        ''' <summary>
        ''' saves a gMaestra object
        ''' </summary>
        Public Overridable Function Save(ByVal gMaestraInfo As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo, ByVal FullFileNAme As String, ByVal Transaction As LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction) As Integer
            ' Same flow as the overload above, with two differences: the data-layer calls take no
            ' connection string, and under a transaction the Insert return value itself becomes
            ' Id.
            If gMaestraInfo IsNot Nothing Then

                If gMaestraInfo.ID > 0 Then
                    If Transaction Is Nothing Then
                        m_gMaestraDAL.Update(gMaestraInfo)
                    Else
                        m_gMaestraDAL.Update(gMaestraInfo, Transaction)
                    End If

                    Return gMaestraInfo.ID
                Else
                    Dim Id As Integer = 0
                    If Transaction Is Nothing Then
                        Id = m_gMaestraDAL.Insert(gMaestraInfo)
                    Else
                        ' Unlike the other overload, the id is taken from Insert's return value
                        ' even inside a transaction.
                        Id = m_gMaestraDAL.Insert(gMaestraInfo, Transaction)
                    End If
                    gMaestraInfo.ID = Id
                    'guardado del PDF
                    If Not String.IsNullOrEmpty(FullFileNAme) Then
                        If Id > 0 Or Transaction IsNot Nothing Then
                            ' Same case-insensitive ".xml" to ".pdf" swap as the overload above,
                            ' so only a sibling PDF with the same base name is picked up.
                            Dim PdfFileName As String = System.Text.RegularExpressions.Regex.Replace(FullFileNAme, "\.xml", ".pdf", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                            If System.IO.File.Exists(PdfFileName) Then
                                Dim BalFiles As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
                                ' As above, the attachment is saved on the system connection,
                                ' apart from the Transaction passed in.
                                BalFiles.ConnectionString = CONFIG.SystemConnectionString
                                Dim FileAttchInfo As New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
                                FileAttchInfo.AttachDate = Now.Date
                                FileAttchInfo.IdSec = Id
                                FileAttchInfo.ProgramSec = "GuardataPDF"
                                FileAttchInfo.FileName = PdfFileName.Split("\"c).Last
                                FileAttchInfo.FileData = IO.File.ReadAllBytes(PdfFileName)
                                FileAttchInfo.ContentType = "PDF"
                                Dim idPDF As Integer = BalFiles.Save(FileAttchInfo)
                                If idPDF > 0 Then
                                    gMaestraInfo.IdPDF = idPDF
                                End If
                            End If
                        End If
                    End If

                    ' The closing Update again runs on every insert, so IdPDF set above reaches
                    ' the stored row.
                    If Transaction Is Nothing Then
                        m_gMaestraDAL.Update(gMaestraInfo)
                    Else
                        m_gMaestraDAL.Update(gMaestraInfo, Transaction)
                    End If
                    Return Id
                End If
            End If
        End Function

        ''' <summary>
        ''' Update the field IdAgrupacion
        ''' </summary>
        Public Function UpdateIdAgrupaciones(ByVal newIdAgrupacion As Integer, ByVal oldIdAgrupacion As Integer, ByVal transaction As CLS_SqlCommandWithTransaction) As Integer
            Try
                ' Passes the data layer's own BookName along with the new and old grouping ids and
                ' the caller's transaction, so the change commits or rolls back with that
                ' transaction.
                Return gMaestraDAL.UpdateIdAgrupaciones(gMaestraDAL.BookName, newIdAgrupacion, oldIdAgrupacion, transaction)
            Catch ex As Exception
                ' The method name is put in front of the message so the failing call can be
                ' traced.
                Throw New Exception(String.Format("UpdateIdAgrupaciones: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' verify if there are Facturas with the IdAgrupacion
        ''' </summary>
        Public Function ExistenFacturas(ByVal IdAgrupacion As Integer) As Boolean
            Try
                ' The grouping id is passed as given; whether any rows match is decided entirely
                ' in the data layer.
                Return gMaestraDAL.ExistenFacturas(IdAgrupacion)
            Catch ex As Exception
                Throw New Exception(String.Format("ExistenFacturas: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' deletes a gMaestra object
        ''' </summary>
        Public Overridable Function Delete(ByVal Id As Integer) As Integer
            Try

                ' The integer result of the data-layer delete is returned unchanged.
                Return m_gMaestraDAL.Delete(Id)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

        End Function

        Public Overridable Sub AltergMaestra()
            Try
                ' The schema or table change happens entirely in the data layer. This wrapper adds
                ' only the rethrow below.
                m_gMaestraDAL.AltergMaestra()
            Catch ex As Exception
                ' Rethrows the same exception object, keeping its type; in Visual Basic, Throw
                ' with a variable starts the stack trace from this point.
                Throw (ex)
            End Try
        End Sub

        ''' <summary>
        ''' Retorna los comprobantes de Clientes, Proveedores y Recibos de Nomina.
        ''' </summary>
        Public Overridable Function GetRangofechas(ByVal FechaInicial As String, ByVal FechaFinal As String, ByVal MostrarCancelados As Boolean, Optional Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As System.Data.DataTable
            Try
                ' The default Origen is a list of quoted SQL string literals separated by commas,
                ' passed through unchanged with named arguments. Callers that override it must use
                ' the same quoted format.
                Return m_gMaestraDAL.GetRangofechas(FechaInicial:=FechaInicial, FechaFinal:=FechaFinal, MostrarCancelados:=MostrarCancelados, Origen:=Origen)
            Catch ex As Exception
                Throw (ex)
            End Try
        End Function

        Public Function DownloadXml(ByVal XML As String) As String
            ' Plain pass-through with no error wrapping; the returned string is whatever the data
            ' layer produces for the given XML value.
            Return m_gMaestraDAL.DownloadXml(XML)
        End Function

        ''' <summary>
        ''' Estable en false todos los campos TienePoliza para el Id 
        ''' seleccionados cuando ya fueron desmarcados en cadenaDeContabilidad. 
        ''' </summary>
        Public Overridable Function DesmarcarPoliza(ByVal Ids As List(Of String)) As Boolean
            ' Ids are passed as strings exactly as received; the Boolean result comes from the
            ' data layer.
            Return m_gMaestraDAL.DesmarcarPoliza(Ids)
        End Function

        Public Function CambiarTipoFecha(ByVal gMaestraInfo As CLS_gMaestraInfo, ByVal TipoFecha As String) As Boolean
            Try
                ' Exact, case-sensitive match. Only "Fecha de Timbrado" picks the stamping date,
                ' and any other non-empty text picks the billing date.
                If String.Equals(TipoFecha, "Fecha de Timbrado") Then
                    ' A record without a positive ID is left alone on the stamping-date path, and
                    ' the method falls through to the final Return False.
                    If gMaestraInfo.ID > 0 Then
                        ' FechaTimbrado goes through Convert.ToDateTime, and a value that cannot
                        ' be parsed throws and is rewrapped below. For example, a stamp in month 3
                        ' gives Mes "Marzo" and Año set to that stamp's year.
                        gMaestraInfo.Mes = GetNombreMes(Convert.ToDateTime(gMaestraInfo.FechaTimbrado))
                        gMaestraInfo.Año = Convert.ToDateTime(gMaestraInfo.FechaTimbrado).Year
                        gMaestraDAL.Update(gMaestraInfo)
                        Return True
                    End If
                Else

                    ' Empty or Nothing TipoFecha changes nothing and returns False. Any other text
                    ' recomputes the period from FechaFacturacion and updates the record even when
                    ' its ID is not positive.
                    If Not String.IsNullOrEmpty(TipoFecha) Then
                        gMaestraInfo.Mes = GetNombreMes(gMaestraInfo.FechaFacturacion)
                        gMaestraInfo.Año = gMaestraInfo.FechaFacturacion.Year
                        gMaestraDAL.Update(gMaestraInfo)
                        Return True
                    Else
                        Return False
                    End If
                End If

            Catch ex As Exception
                ' The message is prefixed with a fixed class and method label, and the original
                ' exception is not kept as an inner exception.
                Dim Message As String = $"gMaestraSAt_BAL.CambiarTipoFecha: {ex.Message}"
                Throw New Exception(Message)
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Maps a date's month to its Spanish name. Date.Month is always 1 to 12, so every date
        ''' hits a case and the empty default is never returned.
        ''' </summary>
        Private Function GetNombreMes(ByVal fecha As Date) As String
            Dim Mes As String = ""
            Select Case fecha.Month
                Case 1
                    Mes = "Enero"
                Case 2
                    Mes = "Febrero"
                Case 3
                    Mes = "Marzo"
                Case 4
                    Mes = "Abril"
                Case 5
                    Mes = "Mayo"
                Case 6
                    Mes = "Junio"
                Case 7
                    Mes = "Julio"
                Case 8
                    Mes = "Agosto"
                Case 9
                    Mes = "Septiembre"
                Case 10
                    Mes = "Octubre"
                Case 11
                    Mes = "Noviembre"
                Case 12
                    Mes = "Diciembre"
            End Select

            Return Mes
        End Function

        Public Overridable Function GetOrCreateResumenMensual() As Integer

            Dim Id As Integer = 0

            ' CLS_MAESTRA is used only to look up the physical header table name for
            ' "gGeneralConfig".
            Dim BalMaestra As New CoreFoundation.eBook.DataLayer.CLS_MAESTRA

            Dim TableName As String = BalMaestra.GetHeaderTableName("gGeneralConfig")

            ' The resource script holds the placeholder "@GeneralConfig@", which is replaced with
            ' that table name before the SQL is stored on the report.
            Dim SqlStatement As String = My.Resources.scr_Guardata_ResumenMensual.Replace("@GeneralConfig@", TableName)

            'GET THE REPORT
            Dim Balreports As New CLS_ReportBAL
            ' An existing report is reused when GetReport returns one with a positive Id.
            ' Otherwise a new, empty report object is built under the same name.
            Dim Report As CLS_ReportInfo = Balreports.GetReport("Guardata_ResumenMensual")
            If Report Is Nothing OrElse Not Report.Id > 0 Then
                Report = New CLS_ReportInfo
            End If
            ' Name, description, type and SQL are overwritten on every call, so the stored
            ' definition follows the current resource script whenever it is saved.
            With Report
                .Name = "Guardata_ResumenMensual"
                .Description = "Reporte resumen mensual de los comprobantes de Guardata."
                .ReportType = 1
                .SQLStatement = SqlStatement

                Dim ReportQuestions As New List(Of CLS_ReportQuestionInfo)
                Dim ReportQuestion1 As New CLS_ReportQuestionInfo
                With ReportQuestion1
                    ' These filter names match the parameter keys that GetResumenMensual passes to
                    ' its stored procedure: @ANIO, @MES, @CANCELADOS, @ORIGEN and @INICIALES.
                    .FilterName = "@ANIO"
                    .FilterPrompt = "Año"
                    .FieldType = "NUMERO"
                    .CompareOperator = "="
                End With
                ReportQuestions.Add(ReportQuestion1)

                Dim ReportQuestion2 As New CLS_ReportQuestionInfo
                With ReportQuestion2
                    .FilterName = "@MES"
                    .FilterPrompt = "Mes"
                    .FieldType = "NUMERO"
                    .CompareOperator = "="
                End With
                ReportQuestions.Add(ReportQuestion2)
                Dim ReportQuestion3 As New CLS_ReportQuestionInfo
                With ReportQuestion3
                    .FilterName = "@CANCELADOS"
                    .FilterPrompt = "Cancelados"
                    ' Declared as numeric because GetResumenMensual sends 1 or 0 for this flag.
                    .FieldType = "NUMERO"
                    .CompareOperator = "="
                End With
                ReportQuestions.Add(ReportQuestion3)

                Dim ReportQuestion4 As New CLS_ReportQuestionInfo
                With ReportQuestion4
                    .FilterName = "@ORIGEN"
                    .FilterPrompt = "Origen"
                    .FieldType = "TEXTO"
                    .CompareOperator = "="
                End With
                ReportQuestions.Add(ReportQuestion4)

                Dim ReportQuestion5 As New CLS_ReportQuestionInfo
                With ReportQuestion5
                    .FilterName = "@INICIALES"
                    .FilterPrompt = "Iniciales"
                    .FieldType = "CLAVE"
                    .CompareOperator = "="
                End With
                ReportQuestions.Add(ReportQuestion5)

                'SAVES the reports and its questions
                If .ActualizarPorChk Then
                    Id = Balreports.Save(Report, ReportQuestions)
                End If

                'id the reports has been succcesfully inserted
                If .Id > 0 Then
                    Id = .Id
                Else
                    Id = Id
                End If

            End With
            Return Id
        End Function

        Public Overridable Function GetOrCreateResumenAnual() As Integer

            Dim Id As Integer = 0

            Dim BalMaestra As New CoreFoundation.eBook.DataLayer.CLS_MAESTRA

            ' Same table-name lookup and placeholder substitution as the monthly report, applied
            ' to the annual script.
            Dim TableName As String = BalMaestra.GetHeaderTableName("gGeneralConfig")

            Dim SqlStatement As String = My.Resources.scr_ResumenAnualGuardata.Replace("@GeneralConfig@", TableName)
            Dim Balreports As New CLS_ReportBAL
            ' Same load-or-create step by name as the monthly report.
            Dim Report As CLS_ReportInfo = Balreports.GetReport("Guardata_ResumenAnual")
            If Report Is Nothing OrElse Not Report.Id > 0 Then
                Report = New CLS_ReportInfo
            End If
            With Report
                .Name = "Guardata_ResumenAnual"
                .Description = "Reporte resumen anual de los comprobantes de Guardata."
                .ReportType = 1
                .SQLStatement = SqlStatement

                ' Only three questions here, year, origin and initials, matching the keys
                ' GetResumenAnual sends.
                Dim ReportQuestions As New List(Of CLS_ReportQuestionInfo)
                Dim ReportQuestion1 As New CLS_ReportQuestionInfo
                With ReportQuestion1
                    .FilterName = "@ANIO"
                    .FilterPrompt = "Año"
                    .FieldType = "NUMERO"
                    .CompareOperator = "="
                End With
                ReportQuestions.Add(ReportQuestion1)

                Dim ReportQuestion4 As New CLS_ReportQuestionInfo
                With ReportQuestion4
                    .FilterName = "@ORIGEN"
                    .FilterPrompt = "Origen"
                    .FieldType = "TEXTO"
                    .CompareOperator = "="
                End With
                ReportQuestions.Add(ReportQuestion4)

                Dim ReportQuestion5 As New CLS_ReportQuestionInfo
                With ReportQuestion5
                    .FilterName = "@INICIALES"
                    .FilterPrompt = "Iniciales"
                    .FieldType = "Clave"
                    .CompareOperator = "="
                End With
                ReportQuestions.Add(ReportQuestion5)

                'SAVES the reports and its questions
                If .ActualizarPorChk Then
                    Id = Balreports.Save(Report, ReportQuestions)
                End If

                'id the reports has been succcesfully inserted
                If .Id > 0 Then
                    Id = .Id
                Else
                    Id = Id
                End If

            End With
            Return Id
        End Function

        ''' <summary>
        ''' Llama desde BalReporte metodo Save pasando la instancia de CLS_ReportInfo con la propiedad SqlStatement a modificar. 
        ''' </summary>
        Public Overridable Function GetOrCreateResumenMensualCancelados() As Integer

            Dim Id As Integer = 0

            Dim BalMaestra As New CoreFoundation.eBook.DataLayer.CLS_MAESTRA

            Dim TableName As String = BalMaestra.GetHeaderTableName("gGeneralConfig")

            ' This script is stored as is, with no "@GeneralConfig@" replacement, so it must not
            ' depend on that placeholder.
            Dim SqlStatement As String = My.Resources.scr_Guardata_ResumenMensualCancelados

            'GET THE REPORT
            Dim Balreports As New CLS_ReportBAL
            ' The report name comes from ResumenMensualCanceladosReportName, so the lookup and the
            ' stored name stay the same.
            Dim Report As CLS_ReportInfo = Balreports.GetReport(ResumenMensualCanceladosReportName)
            If Report Is Nothing OrElse Not Report.Id > 0 Then
                Report = New CLS_ReportInfo
            End If
            With Report
                .Name = ResumenMensualCanceladosReportName
                .Description = "Reporte resumen mensual de los comprobantes cancelados de Guardata."
                ' The type is set through the enum value here, while the monthly and annual
                ' reports assign the number 1.
                .ReportType = CLS_ReportInfo.eReportType.Store_Procedure
                .SQLStatement = SqlStatement

                ' Four questions: year, month, origin and initials. There is no cancelled flag,
                ' matching the keys sent by GetResumenMensualCancelados.
                Dim ReportQuestions As New List(Of CLS_ReportQuestionInfo)
                Dim ReportQuestion1 As New CLS_ReportQuestionInfo
                With ReportQuestion1
                    .FilterName = "@ANIO"
                    .FilterPrompt = "Año"
                    .FieldType = "NUMERO"
                    .CompareOperator = "="
                End With
                ReportQuestions.Add(ReportQuestion1)

                Dim ReportQuestion2 As New CLS_ReportQuestionInfo
                With ReportQuestion2
                    .FilterName = "@MES"
                    .FilterPrompt = "Mes"
                    .FieldType = "NUMERO"
                    .CompareOperator = "="
                End With
                ReportQuestions.Add(ReportQuestion2)

                Dim ReportQuestion4 As New CLS_ReportQuestionInfo
                With ReportQuestion4
                    .FilterName = "@ORIGEN"
                    .FilterPrompt = "Origen"
                    .FieldType = "TEXTO"
                    .CompareOperator = "="
                End With
                ReportQuestions.Add(ReportQuestion4)

                Dim ReportQuestion5 As New CLS_ReportQuestionInfo
                With ReportQuestion5
                    .FilterName = "@INICIALES"
                    .FilterPrompt = "Iniciales"
                    .FieldType = "CLAVE"
                    .CompareOperator = "="
                End With
                ReportQuestions.Add(ReportQuestion5)

                'SAVES the reports and its questions
                If .ActualizarPorChk Then
                    Id = Balreports.Save(Report, ReportQuestions)
                End If

                'id the reports has been succcesfully inserted
                If .Id > 0 Then
                    Id = .Id
                Else
                    Id = Id
                End If

            End With
            Return Id
        End Function

        Public Function GetResumenAnual(ByVal Anio As Integer, ByVal Origen As String) As System.Data.DataTable
            ' Unlike the monthly query, Origen is sent exactly as given, with no default list
            ' filled in.
            Dim Hsh As New Hashtable From {
                {"@ANIO", Anio},
                {"@ORIGEN", Origen},
                {"@INICIALES", gUsuario.Iniciales}
            }

            ' The procedure is called directly on the system connection and does not go through
            ' the stored report definition.
            Dim DtResumen As System.Data.DataTable = SqlHelper.GetTableFromStoredProcedure("USP_RPT_Guardata_ResumenAnual",
                                                           Hsh, CONFIG.SystemConnectionString)
            Return DtResumen
        End Function

        Public Overridable Function GetResumenMensual(ByVal Anio As Integer, ByVal Mes As Integer, ByVal MostrarCancelados As Boolean, ByVal Origen As String) As System.Data.DataTable

            If String.IsNullOrEmpty(Origen) Then
                ' Empty or Nothing Origen falls back to the same list of three quoted origins used
                ' as GetRangofechas' default.
                Origen = "'Clientes','Proveedores','Recibos de Nómina'"
            End If

            Dim Hsh As New Hashtable From {
                {"@ANIO", Anio},
                {"@MES", Mes},
                {"@CANCELADOS", IIf(MostrarCancelados, 1, 0)},
                {"@ORIGEN", Origen},
                {"@INICIALES", gUsuario.Iniciales}
            }

            ' The same call as the annual query, except that 9999 is passed as an extra argument.
            Dim DtResumen As System.Data.DataTable = SqlHelper.GetTableFromStoredProcedure("USP_RPT_Guardata_ResumenMensual",
                                                           Hsh, CONFIG.SystemConnectionString, 9999)
            Return DtResumen
        End Function

        Public Overridable Function GetResumenMensualCancelados(ByVal Anio As Integer, ByVal Mes As Integer, ByVal Origen As String, ByVal NombreReporte As String) As System.Data.DataTable

            If String.IsNullOrEmpty(Origen) Then
                ' The same fallback to the full origin list when Origen is empty.
                Origen = "'Clientes','Proveedores','Recibos de Nómina'"
            End If

            Dim Hsh As New Hashtable From {
                {"@ANIO", Anio},
                {"@MES", Mes},
                {"@ORIGEN", Origen},
                {"@INICIALES", gUsuario.Iniciales}
            }

            ' The procedure name is built from the caller's text, so NombreReporte "X" runs
            ' "USP_RPT_X". It must match the name of a stored procedure that exists.
            Dim DtResumen As System.Data.DataTable = SqlHelper.GetTableFromStoredProcedure($"USP_RPT_{NombreReporte}",
                                                           Hsh, CONFIG.SystemConnectionString)

            Return DtResumen
        End Function

        Public Function GetOrCreateGetGenericPayments(ByVal Satellite As Integer) As Integer

            Dim Id As Integer = 0

            Dim BalMaestra As New CoreFoundation.eBook.DataLayer.CLS_MAESTRA

            Dim SqlStringBuilder As New Text.StringBuilder
            SqlStringBuilder.AppendLine("--Tabla temporal de los pagos genérico, IMPORTANTE: NO CAMBIAR LOS NOMBRES NI LOS TIPOS DE DATOS")
            ' The temporary table fixes the column names and types of the result. Rows are never
            ' inserted, so the statement returns an empty result with that layout.
            SqlStringBuilder.AppendLine("CREATE TABLE #PAGOS (FechaPagoGenerico DATETIME, UUIDGenerico NVARCHAR(50), SerieGenerico NVARCHAR(50), FolioGenerico NVARCHAR(50), MonedaGenerico NVARCHAR(50), ")
            SqlStringBuilder.AppendLine("                     TipoCambioGenerico DECIMAL, ImporteGenerico DECIMAL, ImportePagadoGenerico DECIMAL, CanceladoGenerico INT, UUIDDoctoRelGenerico NVARCHAR(50),")
            SqlStringBuilder.AppendLine("                     PolizaGenerico NVARCHAR(100), ReferenciaGenerico NVARCHAR(4000), InfoAdicionalGenerico NVARCHAR(MAX))")
            ' Both branches run the same SELECT, so the result does not depend on whether @UUIDs
            ' is empty or Nothing.
            SqlStringBuilder.AppendLine("IF (ISNULL(@UUIDs,'')='') BEGIN")
            SqlStringBuilder.AppendLine("     SELECT * FROM #PAGOS ORDER BY FechaPagoGenerico ")
            SqlStringBuilder.AppendLine("END ELSE BEGIN")
            SqlStringBuilder.AppendLine("     SELECT * FROM #PAGOS ORDER BY FechaPagoGenerico ")
            SqlStringBuilder.AppendLine("END")
            ' The temporary table is dropped after the SELECT so the script can be run again in
            ' the same session.
            SqlStringBuilder.AppendLine("DROP TABLE #PAGOS")
            Dim SqlStatement As String = SqlStringBuilder.ToString

            'GET THE REPORT
            Dim Balreports As New CLS_ReportBAL
            ' Satellite 0 selects one report name and description label; any other value selects
            ' the other.
            Dim RptName As String = If(Satellite = 0, GetGenericPaymentsReportName_GDTA, GetGenericPaymentsReportName_AUD)
            Dim Report As CLS_ReportInfo = Balreports.GetReport(RptName)
            If Report Is Nothing OrElse Not Report.Id > 0 Then
                Report = New CLS_ReportInfo
            End If
            With Report
                .Name = RptName
                .Description = String.Format("Pagos Genéricos {0} (ERP)", If(Satellite = 0, "Guardata", "AuditaNET"))
                .ReportType = CLS_ReportInfo.eReportType.Store_Procedure
                .SQLStatement = SqlStatement

                Dim ReportQuestions As New List(Of CLS_ReportQuestionInfo)
                Dim ReportQuestion1 As New CLS_ReportQuestionInfo
                With ReportQuestion1
                    .FilterName = "@UUIDs"
                    .FilterPrompt = "UUIDs"
                    .FieldType = "TEXTO"
                    .CompareOperator = "="
                    ' @UUIDs is marked as not required, so the report can run without it, and the
                    ' SQL treats a missing value like an empty one.
                    .Obligatorio = False
                End With
                ReportQuestions.Add(ReportQuestion1)

                'SAVES the reports and its questions
                If .ActualizarPorChk Then
                    ' The flag is cleared before saving, so the object passed to Save carries
                    ' False. If Save stores that flag, a later call that reloads this report skips
                    ' saving.
                    .ActualizarPorChk = False
                    Id = Balreports.Save(Report, ReportQuestions)
                End If

                'id the reports has been succcesfully inserted
                If .Id > 0 Then
                    Id = .Id
                End If

            End With
            Return Id
        End Function

    End Class
End Namespace
