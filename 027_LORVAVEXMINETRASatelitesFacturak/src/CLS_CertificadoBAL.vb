' Manages signing certificates for invoicing on top of a certificate data-access object. It saves
' or soft-deletes certificate records, builds a record from a private key file, a certificate file
' and a password through an external cryptography component, and writes stored certificate bytes
' back to files under a temp folder. It also checks a certificate number against a SAT certificate
' list for an RFC, either locally or through a web-service proxy, and downloads that list by FTP
' and loads it into tables. It defines the configuration book layout and sends at most one expiry
' email per day. Most methods share the DAO held in Fe.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Public Class CLS_CertificadoBAL
    ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
    Private Const CertificadoSATFTP As String = "CertificadoSATFTP"
    ''' <summary>
    ''' Shared DAO that ConnectionString reads and writes. Many methods put a new instance here
    ''' before calling it, and this class does not copy ConnectionString onto that new instance, so
    ''' the property reflects whichever instance Fe holds at the time.
    ''' </summary>
    Dim Fe As CLS_CertificadoDAO
    ''' <summary>
    ''' GetCertificateBookStructure sets the template version with a literal of the same text rather
    ''' than this constant, so editing one leaves the other unchanged.
    ''' </summary>
    Public Const TemplateVersion As String = "4.0.8.3"

    ''' <summary>
    ''' Creates the DAO at construction so the ConnectionString property can be used straight away.
    ''' </summary>
    Public Sub New()
        Fe = New CLS_CertificadoDAO
    End Sub

    ''' <summary>
    ''' Establece la cadena de conexion
    ''' </summary>
    ''' <remarks>Al establecer la cadena de conexion asigna la misma al objeto
    ''' DAO responsable de cargar los datos</remarks>
    Public Property ConnectionString() As String
        Get
            ' No copy is kept here; the value lives only on the current DAO instance.
            Return Fe.ConnectionString
        End Get
        Set(ByVal Value As String)
            Fe.ConnectionString = Value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to the Windows Forms startup folder, read when the object is constructed; restored
    ''' certificate files and the downloaded SAT list go under this folder.
    ''' </summary>
    Private _TempPath As String = System.Windows.Forms.Application.StartupPath
    Public Property TempPath() As String
        Get
            Return _TempPath
        End Get
        Set(value As String)
            _TempPath = value
        End Set
    End Property


    ''' <summary>
    ''' Works as an upsert keyed on serial number. IsThereSameCertificado writes the stored Id into
    ''' the caller's object, or 0 when the serial is absent. For example, a serial already stored
    ''' with Id 7 leaves Id = 7 and runs Update, while an unknown serial leaves Id = 0 and runs
    ''' Insert. The caller receives the DAO's integer result unchanged.
    ''' </summary>
    Public Function Save(ByVal CertificadoInfo As CLS_CertificadoInfo) As Integer
        Try
            If Not IsThereSameCertificado(CertificadoInfo) Then
                Return Fe.Insert(CertificadoInfo)
            Else
                Return Fe.Update(CertificadoInfo)
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function SatCertificateTableExists() As Boolean
        Return Fe.SatCertificateTableExists()
    End Function

    ''' <summary>
    ''' Soft delete: the row stays, and the record is rewritten through Update with a negated Id and
    ''' Active = False. For example, Id 12 becomes -12. The caller's object is changed in place, so
    ''' passing the same object twice turns the Id back to 12.
    ''' </summary>
    Public Function Delete(ByVal CertificadoInfo As CLS_CertificadoInfo) As Integer
        Try
            Fe = New CLS_CertificadoDAO
            CertificadoInfo.Id = CertificadoInfo.Id * -1
            ' Lo marcamos como inactivo
            CertificadoInfo.Active = False
            Return Fe.Update(CertificadoInfo)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' The choice of which certificate counts as active for the invoice date is made entirely in
    ''' the DAO.
    ''' </summary>
    Public Function GetCertificadoActivo(ByVal InvoiceDate As DateTime) As CLS_CertificadoInfo
        Try
            Return Fe.GetCertificadoActivo(InvoiceDate)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function GetCertificado(ByVal IdCertificado As Integer) As CLS_CertificadoInfo
        Try
            Fe = New CLS_CertificadoDAO

            Return Fe.GetCertificado(IdCertificado)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetCertificadosTable() As DataTable
        Try
            Fe = New CLS_CertificadoDAO
            Return Fe.GetCetificadosTable
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the table of SAT-published certificates loaded by CreateCertfSATDatabaseTables, as
    ''' the DAO supplies it.
    ''' </summary>
    Public Function GetCertificadosSATTable() As DataTable
        Try
            Fe = New CLS_CertificadoDAO
            Return Fe.GetListadoCertificatesSAT()
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Determina si ya se ha insertado un certificado en la base de datos
    ''' </summary>
    ''' <param name="CertificadoInfo">Objeto de tipo certificado que se desea comprobar si ya esta en la base de datos</param>
    ''' <returns>True si existe, Falso en caso contrario</returns>
    ''' <remarks>Se determina por el campo Serial</remarks>
    Private Function IsThereSameCertificado(ByVal CertificadoInfo As CLS_CertificadoInfo) As Boolean
        Try
            Dim CertificadoInfoInDb As CLS_CertificadoInfo
            Fe = New CLS_CertificadoDAO
            ' A lookup by serial alone decides whether the certificate exists; other fields are
            ' not compared.
            CertificadoInfoInDb = Fe.GetCertificadoBySerial(CertificadoInfo.SerialNumber)
            If CertificadoInfoInDb IsNot Nothing Then
                ' Copying the stored Id lets Save's Update target the existing row.
                CertificadoInfo.Id = CertificadoInfoInDb.Id
                Return True
            Else
                ' Resetting to 0 discards any Id the caller had set, so Insert always starts from
                ' a new record.
                CertificadoInfo.Id = 0
                Return False
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Runs three blank checks first: key path, certificate path and password, each trimmed, and
    ''' each failure throws a Spanish message. It then calls the cryptography component and, on a
    ''' Successful state, copies its results into a new record together with the original paths, the
    ''' password and the raw bytes of both files. Each known failure state is mapped to a specific
    ''' exception. Any other state, including Successful, returns the new record, which stays
    ''' Nothing when the state was not Successful.
    ''' </summary>
    Public Function ProcessCertificatePrivateFile(ByVal CertificadoInfo As CLS_CertificadoInfo) As CLS_CertificadoInfo
        Dim CertBll As Cryptography.Components.FirebirdCryptography
        Dim CertificadoDll As Cryptography.Entities.CertificateInfo
        Dim Certificado As CLS_CertificadoInfo = Nothing
        Try
            CertBll = New Cryptography.Components.FirebirdCryptography
            Dim KeyFile As String = CertificadoInfo.KeyFile
            Dim CertificateFile As String = CertificadoInfo.CetificateFile
            Dim Pass As String = CertificadoInfo.Password
            If CertificadoInfo.KeyFile.Trim = String.Empty Then
                Throw New Exception("Se requiere capturar la direccion donde se encuentra el archivo de la llave privada del certificado")
            End If
            If CertificadoInfo.CetificateFile.Trim = String.Empty Then
                Throw New Exception("Se requiere capturar la direccion donde se encuentra el archivo del certificado")
            End If
            If CertificadoInfo.Password.Trim = String.Empty Then
                Throw New Exception("Se requiere capturar la contraseña de la llave privada")
            End If
            ' Receives the raw key path, password and certificate path; only the checks above trim
            ' these values, and the fourth argument is passed as Nothing.
            CertificadoDll = CertBll.ExtractAndEncryptPrivateKeyEx(KeyFile, Pass, CertificateFile, Nothing)
            If CertificadoDll IsNot Nothing Then
                If CertificadoDll.State = Cryptography.Enums.CertificateInfoState.Successful Then
                    Certificado = New CLS_CertificadoInfo
                    Certificado.SerialNumber = CertificadoDll.SerialNumber
                    Certificado.ValidFrom = CertificadoDll.ValidFrom
                    Certificado.ValidTo = CertificadoDll.ValidTo
                    Certificado.Data = CertificadoDll.Data
                    Certificado.Active = CertificadoDll.Active
                    Certificado.ResultKeyFile = CertificadoDll.ResultKeyFile
                    Certificado.PfxFile = CertificadoDll.PfxFile
                    ' The PFX password is set to the same password that unlocks the private key.
                    Certificado.PfxPassword = Pass
                    Certificado.KeyFile = CertificadoInfo.KeyFile
                    Certificado.CetificateFile = CertificadoInfo.CetificateFile
                    Certificado.Password = CertificadoInfo.Password
                    ' The file contents are read from the trimmed paths so the record carries the
                    ' bytes themselves as well as the paths.
                    Certificado.CetificateFileBytes = PROCNASA.BusinessLayer.CLS_FileAccess.GetFileAsByteArray(CertificadoInfo.CetificateFile.Trim)
                    Certificado.KeyFileBytes = PROCNASA.BusinessLayer.CLS_FileAccess.GetFileAsByteArray(CertificadoInfo.KeyFile.Trim)
                    Certificado.PrivateKeyLength = CertificadoDll.PrivateKeyLength
                End If
            End If
            ' The state is tested again after the copy, so a failed extraction never returns a
            ' partial record: each listed state throws instead.
            Select Case CertificadoDll.State
                Case Cryptography.Enums.CertificateInfoState.FileNotFound
                    Throw New Exception("El archivo especificado en la direccion especificada no existe!")
                Case Cryptography.Enums.CertificateInfoState.InvalidFile
                    Throw New Exception("El archivo seleccionado no es un certificado valido")
                Case Cryptography.Enums.CertificateInfoState.InvalidPrivateKeyFile
                    Throw New Exception("El archivo seleccionado de la llave privada no es una llave privada valida")
                Case Cryptography.Enums.CertificateInfoState.InvalidSatPath
                    Throw New Exception("La configuracion del Satelite Facturak no esta configurada correctamente, verifique que la ruta del  directorio de Archivos SAT estan configurados correctamente")
                Case Cryptography.Enums.CertificateInfoState.CantGetSerialFromFile
                    Throw New Exception("Ocurrio un error al obtener el numero de serie del certificado, verifique que el archivo proporcionado es un archivo de Certificado SAT")
                Case Cryptography.Enums.CertificateInfoState.CantExtractPrivateKey
                    Throw New Exception("Ocurrio un error al extraer el archivo de clave privada, Verifique que el archivo de clave proporcionado es correcto")
                Case Cryptography.Enums.CertificateInfoState.InvalidPrivateKeyPassword
                    Throw New Exception("La contraseña proporcionada de la llave privada es incorrecta")
                Case Cryptography.Enums.CertificateInfoState.CantReadFileContent
                    Throw New Exception("Ocurrio un error al leer el archivo de llave privada, verifique que el archivo de llave privada sea correcto")
                Case Else
                    Return Certificado
            End Select
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Requires a company record to exist before doing anything else. It ensures TempPath exists
    ''' and names the file from the serial number followed by the Id, so serial "ABC" with Id 5
    ''' gives "ABC5.cer". An existing file with that name is returned without reading the database.
    ''' When the DAO returns no bytes, the path of "Null.cer" in TempPath is returned and nothing is
    ''' written. Any error is rethrown as a new exception that contains the original message.
    ''' </summary>
    Public Function RestoreCertificadoFileFromDb(ByVal CertificadoInfo As CLS_CertificadoInfo) As String
        Try
            ' The company lookup uses this class's ConnectionString, so it reaches the same
            ' database as the DAO held in Fe when Fe still has it.
            Dim CBll As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL With {.ConnectionString = ConnectionString}
            Dim Compania = CBll.GetCompaniaInfo
            If Compania Is Nothing Then
                Throw New Exception("No existe una Compania!")
            End If
            Dim Path As String
            Dim CertificateBytes() As Byte
            If Not IO.Directory.Exists(TempPath) Then
                IO.Directory.CreateDirectory(TempPath)
            End If
            Path = IO.Path.Combine(TempPath, String.Format("{0}{1}.cer", CertificadoInfo.SerialNumber, CertificadoInfo.Id.ToString))
            If Not IO.File.Exists(Path) Then
                CertificateBytes = Fe.GetCertificadoFileFromDb(CertificadoInfo)
                If Not CertificateBytes Is Nothing Then
                    PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(Path, CertificateBytes)
                Else
                    Path = IO.Path.Combine(TempPath, "Null.cer")
                End If
            End If
            Return Path
        Catch ex As Exception
            Throw New Exception(String.Format("Ocurrio un Error al restaurar el archivo del Certificados, Por el siguiente Motivo: {0}", ex.Message))
        End Try
    End Function

    Public Function CheckIfBookExists() As Boolean
        Try
            Dim ExistBooks As Boolean = True
            Dim CertificatesBook As String = String.Format("{0}", CLS_CertificadoDAO.BookName)
            ' Checks the book named by the DAO's BookName, using this class's connection string.
            ExistBooks = (New CoreFoundation.eBook.BusinessLayer.CLS_Book() With {.ConnectionString = ConnectionString}).ChkifBookExists(CertificatesBook)
            Return ExistBooks
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Creates the certificate book only when it does not exist, then calls CheckFields on a new
    ''' DAO only when the create call reports more than zero affected rows. When the book already
    ''' exists, nothing is created and 0 is returned.
    ''' </summary>
    Public Function CreateBook() As Integer
        Try
            Dim Afectados As Integer
            Dim CertificatesBook As String = String.Format("{0}", CLS_CertificadoDAO.BookName)
            ' Checar si existe el libro
            If Not New CoreFoundation.eBook.BusinessLayer.CLS_Book().ChkifBookExists(CertificatesBook) Then
                ' The arguments after the name are passed to the shared CreateBook helper as
                ' written, along with this class's connection string.
                Afectados = MOD_Funciones.CreateBook(CertificatesBook, "", True, False, 370, ConnectionString)
                If Afectados > 0 Then
                    Dim bll As New CLS_CertificadoDAO
                    bll.CheckFields()
                End If
            End If
            Return Afectados
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function CheckFields() As Integer
        Return Fe.CheckFields()
    End Function

    ''' <summary>
    ''' Forwards the local path of the downloaded certificate list to the DAO's shared table
    ''' builder. DownloadCertificatesFromSAT calls this with the re-encoded copy.
    ''' </summary>
    Public Function CreateCertfSATDatabaseTables(ByVal completeLocalPath As String) As Boolean
        Return CLS_CertificadoDAO.CreateCertfSATDatabaseTables(completeLocalPath)
    End Function


    ''' <summary>
    ''' Loads every SAT row for the RFC and scans the filtered rows. It returns an empty string as
    ''' soon as a row with the same certificate number has a date range that includes the issue
    ''' date. Otherwise err is overwritten on each row, so the message returned comes from the last
    ''' row scanned. A missing table or an empty one falls through to the final message.
    ''' </summary>
    Public Function CertificateIsValidForSAT(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaEmisionCFD As DateTime) As String
        Dim err As String = String.Empty
        Dim dr() As DataRow
        Dim dt As DataTable
        Dim i As Integer = 0
        Dim CertificadoBll As New CLS_CertificadoDAO

        dt = CertificadoBll.GetCertificatesSATbyRFC(emisorRFC)

        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then 'significa que el contribuyente tiene certificados registrado
                dr = dt.Select("RFC = '{0}'")
                If Not dr Is Nothing AndAlso dr.Length > 0 Then
                    ' Each pass replaces err, so a mismatch on an earlier row does not persist
                    ' once a later row sets a different message.
                    For i = 0 To dr.Length - 1
                        If dr(i)("NUMCERTIFICADO").ToString.Trim = numCertificado Then
                            'El certificado siempre fue valido desde el momento que el SAT lo genero hasta que  lo elimino
                            If (dr(i)("FECHAINICIOCERTIFICADO").ToString.Trim <= Format(fechaEmisionCFD, "Short Date") And dr(i)("FECHAFINCERTIFICADO").ToString.Trim >= Format(fechaEmisionCFD, "Short Date")) Then
                                Return String.Empty
                            Else
                                err = "El certificado utilizado, no es valido para la fecha de emision del CFD"
                            End If
                        Else
                            err = "El CFD fue expedido con un certificado no vigente, cancelado o no valido"
                        End If
                    Next i
                Else
                    err = "El RFC con el que fué generado el CFD cuenta con certificados pero ninguno proporcionado por el SAT"
                End If
                Return err
            End If
        End If
        err = "El sistema no cuenta con la tabla de Facturas Canceladas en el periodo"
        Return err
    End Function

    ''' <summary>
    ''' Chooses between two paths by testing the RFC against a pattern of 3 to 4 letters, digits or
    ''' commas followed by 5 to 7 digits anywhere in the string. For example, "ABCD123456XYZ"
    ''' matches. When it does not match, every lookup failure is returned as an error. When it does
    ''' match, a missing table, an empty table or an unknown certificate number is accepted with an
    ''' empty result if the issue year is at or after the cut-off year tested below.
    ''' </summary>
    Public Function CertificateIsValidForSATEx(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaEmisionCFD As DateTime) As String
        Dim err As String = String.Empty
        Dim dr() As DataRow
        Dim dt As DataTable
        Dim i As Integer = 0
        Dim CertificadoBll As New CLS_CertificadoDAO
        Dim regex As New System.Text.RegularExpressions.Regex("[a-z,A-Z,0-9]{3,4}[0-9]{5,7}")
        If Not regex.IsMatch(emisorRFC) Then
            dt = CertificadoBll.GetCertificatesSATbyRFC(emisorRFC)
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    ' Only the certificate number filters the rows, and i stays 0, so only the
                    ' first matching row's date range is tested.
                    dr = dt.Select(String.Format("NUMCERTIFICADO = '{0}'", numCertificado))
                    If Not dr Is Nothing AndAlso dr.Length > 0 Then
                        If (dr(i)("FECHAINICIOCERTIFICADO").ToString.Trim <= Format(fechaEmisionCFD, "Short Date") AndAlso dr(i)("FECHAFINCERTIFICADO").ToString.Trim >= Format(fechaEmisionCFD, "Short Date")) Then
                            err = String.Empty
                        Else
                            err = "El certificado utilizado, no es valido para la fecha de emision del CFD"
                        End If
                    Else
                        err = "El CFD fue expedido con un certificado no vigente, cancelado o no valido"
                    End If
                Else
                    err = "El sistema no cuenta con la tabla de Facturas Canceladas en el periodo"
                End If
                Return err
            Else
                err = "El sistema no cuenta con la tabla de Facturas Canceladas en el periodo"
                Return err
            End If
        Else
            dt = CertificadoBll.GetCertificatesSATbyRFC(emisorRFC)
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    ' Same lookup as the first path; the two paths differ only in how they handle
                    ' missing data.
                    dr = dt.Select(String.Format("NUMCERTIFICADO = '{0}'", numCertificado))
                    If Not dr Is Nothing AndAlso dr.Length > 0 Then
                        If (dr(i)("FECHAINICIOCERTIFICADO").ToString.Trim <= Format(fechaEmisionCFD, "Short Date") AndAlso dr(i)("FECHAFINCERTIFICADO").ToString.Trim >= Format(fechaEmisionCFD, "Short Date")) Then
                            Return String.Empty
                        Else
                            err = "El certificado utilizado, no es valido para la fecha de emision del CFD"
                            Return err
                        End If
                    Else
                        ' Missing certificate rows are accepted for issue dates in or after the
                        ' cut-off year; earlier dates still return the missing-table message.
                        If Year(fechaEmisionCFD) >= 2014 Then
                            Return String.Empty
                        Else
                            err = "El sistema no cuenta con la tabla de Facturas Canceladas en el periodo"
                            Return err
                        End If
                    End If
                Else
                    If Year(fechaEmisionCFD) >= 2014 Then
                        Return String.Empty
                    Else
                        err = "El sistema no cuenta con la tabla de Facturas Canceladas en el periodo"
                        Return err
                    End If
                End If
            Else
                If Year(fechaEmisionCFD) >= 2014 Then
                    Return String.Empty
                Else
                    err = "El sistema no cuenta con la tabla de Facturas Canceladas en el periodo"
                    Return err
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Reads the fourth character of the RFC with Mid and returns True when that character is not
    ''' numeric. For example, "ABCD..." gives 'D' and returns True, while "ABC1..." gives '1' and
    ''' returns False. Any error is written to the console and rethrown as a new exception built
    ''' from the resource message.
    ''' </summary>
    Private Function SistemRFC(ByVal RFCemisor As Object) As Boolean
        Try
            Dim rfcPrefix As String
            Dim numeros As String
            rfcPrefix = Mid(RFCemisor, 1, 4)
            numeros = Mid(RFCemisor, 4, 1) ' validando que el cuarto sea numerico
            If IsNumeric(numeros) Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Dim msgErr As String = String.Format(MensajesException._SAT_CancelacionError_Exception_EsPersonaFisicaOAF_MensajeInformativo, ex.Message)
            Console.WriteLine(msgErr)
            Throw New Exception(msgErr)
        End Try
    End Function

    ''' <summary>
    ''' Sets the proxy's ActiveService from the proxy's own availability check before delegating the
    ''' validation to it, and returns its message string unchanged.
    ''' </summary>
    Public Function ValidateCertificateWebService(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaEmisionCFD As DateTime) As String
        Dim FWebService As New BusinessLayer.CLS_FacturakServiceProxy
        FWebService.ActiveService = FWebService.FacturakServiceActive()
        Return FWebService.CertificateIsValid(
            emisorRFC,
            numCertificado,
            fechaEmisionCFD)
    End Function

    Public Sub AlterTableCertificateTable()
        ' This local variable hides the Fe field, so the shared DAO is left unchanged here.
        Dim Fe As New CLS_CertificadoDAO
        Fe.AlterTableCertificateTable()
    End Sub

    ''' <summary>
    ''' Builds the target folder by formatting the directory template with _TempPath and appending
    ''' the SAT files subfolder, creating the folder when needed. It then downloads the list by FTP,
    ''' copies it line by line into a second file written with the system default code page, and
    ''' loads that copy into tables. Failures from the table step are wrapped twice: first with the
    ''' table-creation message, then with the general download message that is also written to the
    ''' console.
    ''' </summary>
    Public Function DownloadCertificatesFromSAT() As Boolean
        Try
            Dim CertificatesDirectory As String = String.Concat(String.Format(Directories.CertFacturakSAT, _TempPath).Trim, InvoiceFilesNames.SatFilesDirectory.Trim)
            If Not System.IO.Directory.Exists(CertificatesDirectory) Then
                System.IO.Directory.CreateDirectory(CertificatesDirectory)
            End If
            Dim CertificadosFileLocalPath As String = String.Format(Directories.CertificadosSATtxtFilePath, CertificatesDirectory)
            Dim CertificadosFileLocalPath_ANSI As String = String.Format(Directories.CertificadosSATtxtFilePath_ANSI, CertificatesDirectory)
            ' The two empty strings are passed as the helper's last two arguments.
            PROCNASA.BusinessLayer.CLS_FTP.DownLoadFile(CertificadoSATFTP, CertificadosFileLocalPath, String.Empty, String.Empty)
            ' A partir del 27 de Noviembre del 2014 los certificados son enviados en ANSI
            ' Se hace este proceso para convertir a ANSI
            Using sw As New System.IO.StreamWriter(CertificadosFileLocalPath_ANSI, True, System.Text.Encoding.Default)
                ' This StreamReader constructor still honours a byte-order mark, so a file marked
                ' as UTF-8 is decoded as UTF-8 and then written out in the default code page.
                Using sr As New System.IO.StreamReader(CertificadosFileLocalPath, System.Text.Encoding.Default)
                    While Not sr.EndOfStream
                        sw.WriteLine(sr.ReadLine)
                    End While
                End Using
            End Using
            Try
                CreateCertfSATDatabaseTables(CertificadosFileLocalPath_ANSI)
            Catch ex As Exception
                Throw New Exception(String.Format(MensajesException._SAT_DescargarCertificados_Exception_ErrorAlCrearTablaSQLServer_MensajeUsuario, ex.Message))
            End Try
            Return True
        Catch ex As Exception
            Dim MsgErr As String = String.Format(MensajesException._SAT_DescargarCertificados_Exception_OcurrioUnError_MensajeInformativo, ex.Message)
            Console.WriteLine(MsgErr)
            Throw New Exception(MsgErr)
        End Try
    End Function


    ''' <summary>
    ''' Describes the certificate configuration book as an active internal book whose folios start
    ''' at 1 and whose last user is the current global login. It holds six fields stacked at X = 5,
    ''' from Y = 5 in steps of 20 down to 105, with TabIndex going 0, 5 and so on up to 25. All
    ''' fields are mandatory, editable and in section "E". The result bundles the assembly name,
    ''' book info, name and template.
    ''' </summary>
    Public Function GetCertificateBookStructure(ByVal _AssemblyName As String) As CLS_BookStructure
        Try
            Dim BookName As String = MovimientosContables.InternalBooks.ConfiguracionCertificados
            Dim BookInfo As New CLS_BookInfo
            With BookInfo
                .ActualFolio = 1
                .InitialFolio = 1
                ' Reads the global user's login here, so a global user must already be set before
                ' this method is called.
                .LastUser = PROCNASA.[GLOBAL].gUsuario.Login
                .Name = BookName
                .Description = MovimientosContables.InternalBooks.ConfiguracionCertificados
                .Status = CLS_BookInfo.eStatus.ACTIVO
                .IsInternalBook = True
            End With

            Dim ConfiguracionCert_Fields As New CLS_Template_Field_Collection
            Dim field As CLS_Template_Fields

            field = New CLS_Template_Fields
            With field
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Ruta del Archivo de Llave Privada del Certificado"
                .Documentation = "Ruta del Archivo de Llave Privada del Certificado"
                .FieldName = Configuracion.KeyPath
                .FieldType = CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
            End With
            ConfiguracionCert_Fields.Add(field)

            field = New CLS_Template_Fields
            With field
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Ruta del Archivo de Certificado Sellos Digitales SAT"
                .Documentation = "Ruta del Archivo de Certificado Sellos Digitales SAT"
                .FieldName = Configuracion.CetificatePath
                .FieldType = CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Datetime
                .isMandatory = True
                .Length = 0
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 5
            End With
            ConfiguracionCert_Fields.Add(field)

            field = New CLS_Template_Fields
            With field
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Ruta del Archivo de Llave Privada SAT"
                .Documentation = "Ruta del Archivo de Llave Privada SAT"
                .FieldName = Configuracion.PfxPath
                .FieldType = CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Datetime
                .isMandatory = True
                .Length = 0
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 10
            End With
            ConfiguracionCert_Fields.Add(field)

            field = New CLS_Template_Fields
            With field
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "Password de Certificados SAT"
                .Documentation = "Password de Certificados SAT"
                .FieldName = Configuracion.PasswordCertificado
                .FieldType = CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Blob
                .isMandatory = True
                .Length = 0
                .Letter = "x"c
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 15
            End With
            ConfiguracionCert_Fields.Add(field)

            field = New CLS_Template_Fields
            With field
                .Coord_X = 5
                .Coord_Y = 85
                .Description = "Detalle de la Configuración"
                .Documentation = "Detalle de la Configuración"
                .FieldName = Configuracion.ConfigurationDetail
                .FieldType = CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar
                .MultiLine = True
                .isMandatory = True
                .Length = 4000
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 20
                .Width = 500
            End With
            ConfiguracionCert_Fields.Add(field)

            field = New CLS_Template_Fields
            With field
                .Coord_X = 5
                .Coord_Y = 105
                .DefaultValue = "No"
                .Description = "Timbre Fiscal Digital activado para recibir comprobantes?"
                ' Starts at "No"; the documentation text says to choose Si to enable automatic
                ' loading of invoices from XML files.
                .Documentation = "Se selecciona Si, en el caso de que se cuente con las validaciones Xml de Facturak y se requiera carga automática de Facturas al ingresarlas a MineTra desde un archivo Xml"
                .FieldName = Configuracion.TimbreFiscalDigitalActivado
                .FieldType = CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Blob
                .isMandatory = True
                .Length = 50
                .Letter = CoreFoundation_Generales_LibInterfaces.Enumeraciones.eLetters.Mayusculas
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 25
                .Width = 112
            End With
            ConfiguracionCert_Fields.Add(field)

            Dim Template As New CLS_Template
            With Template
                .Description = BookInfo.Name
                .Fields = ConfiguracionCert_Fields
                .Version = "4.0.8.3"
            End With
            Return New CLS_BookStructure(_AssemblyName, BookInfo, BookName, Template)
        Catch ex As Exception
            ' Any failure while building the structure is written to the console and rethrown with
            ' the configuration resource message as its prefix.
            Dim MsgErr As String = MensajesException._Configuracion_Exception_GetConfiguracionBookStructureTables_MensajeInformativo & ex.Message
            Console.WriteLine(MsgErr)
            Throw New Exception(MsgErr)
        End Try
    End Function

    ''' <summary>
    ''' Returns False without sending when the certificate is valid for at least two more months or
    ''' no administrator email is set. For example, a ValidTo 45 days ahead passes this test, while
    ''' one 90 days ahead does not. It then skips sending when the stored last-notification date,
    ''' compared by calendar day only, is today. After a successful send it stores the current time,
    ''' creating the variable on first use. An exception from sending or saving is caught, and the
    ''' function then returns its default of False.
    ''' </summary>
    Public Function NotifyCertificateExpiration(ByVal CertificateInfo As CLS_CertificadoInfo, ByVal GeneralCfg As CLS_EstuderConfigurationInfo) As Boolean
        Dim LastNotificationDate As Date
        Dim CurrentDate As Date = Now
        If CertificateInfo.ValidTo >= CurrentDate.AddMonths(2) OrElse String.IsNullOrEmpty(GeneralCfg.AdministratorEmail) Then
            Return False
        End If
        Dim PVBll As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProjectVariableBAL
        Dim LastNotification As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProjectVariableInfo
        LastNotification = PVBll.GetProjectVariable("APROVISION", "GENERAL", "LASTCERTIEXPNOTIF")
        If LastNotification IsNot Nothing Then
            LastNotificationDate = New Date(LastNotification.FechaValue.Year, LastNotification.FechaValue.Month, LastNotification.FechaValue.Day)
        End If
        ' Comparing date parts only limits sending to at most one email per calendar day, whatever
        ' the time of the earlier send.
        If LastNotification IsNot Nothing AndAlso LastNotificationDate = New Date(Now.Year, Now.Month, Now.Day) Then
            Return False
        End If
        Try
            ' The SMTP login is also used as the sender. The body formats the subject resource
            ' with the serial number and the whole days from now until ValidTo.
            PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(GeneralCfg.SmtpServer,
                                                     GeneralCfg.SmtpPort,
                                                     GeneralCfg.SmtpLogin,
                                                     GeneralCfg.SmtpPass,
                                                     GeneralCfg.SmtpLogin,
                                                     MensajesException._SmtpLogin_eSatelite_AsuntoMensaje,
                                                     New String() {GeneralCfg.AdministratorEmail},
                                                     "", String.Format(MensajesException._SmtpLogin_eSatelite_AsuntoMensaje, CertificateInfo.SerialNumber, DateDiff(DateInterval.Day, Now, CertificateInfo.ValidTo)), True, True, Nothing, GeneralCfg.SmtpSSL)
            If LastNotification Is Nothing Then
                LastNotification = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProjectVariableInfo With {.ProgramName = "APROVISION", .SectionName = "GENERAL", .VariableName = "LASTCERTIEXPNOTIF", .ValueType = CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Datetime}
            End If
            ' The full current time is stored, but the check above compares only the date part, so
            ' the time of day has no effect.
            LastNotification.FechaValue = Now
            PVBll.Save(LastNotification)
            Return True
        Catch ex As Exception

        End Try
    End Function

End Class
