' Moves CFD XML files into subfolders of ProcessedDirectory (processed, duplicated, deleted),
' builds the original string of a CFDI by running an XSLT transform, and offers a few
' database-backed helpers for received invoices. Most members rely on instance state shared with
' the rest of the partial class: ConnectionString, CFDDirection, ProcessedDirectory, TempPath and
' gGeneralConfig. GetOriginalString calls GetXSLTFileName to find or write the stylesheet in
' TempPath, transforms the XML into a temp file, and then calls FormatLines to cut the result into
' lines. Most failures are rethrown as a new Exception built from ex.Message, so callers get the
' message but not the original exception object.
Imports System.Data.SqlClient
Imports CFDLib
Imports CFDLib.Bussines


Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports CFDLib.Bussines.CFDIDocument
Imports CFDLib.EntityObjects.CFDI
Imports LORVAVEX.MinetraBAL
Imports LORVAVEX.MinetraDAO
Imports Oracle.ManagedDataAccess.Client
Imports Oracle.ManagedDataAccess.Types
Imports System.Xml
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.BusinessLayer.CLS_SQLOperationsInfo

Namespace BusinessLayer.Interfaces

    Partial Public Class CLS_ImportCFDBAL

#Region "pseudo private"
        ''' <summary>
        ''' m_MinSize and m_MaxSize stay 0 until LoadParName reads the project variables.
        ''' </summary>
        Private m_MinSize As Integer
        Private m_MaxSize As Integer
        Private e As String
        Private f As CLS_ComprobanteInfo.eCFDDirection
        Private g As String
#End Region

#Region "pseudo public"

        ''' <summary>
        ''' The general configuration is loaded again on each call, so a change in the database
        ''' takes effect without rebuilding this object. Only the Si value of FeedBackProcess hands
        ''' the operation and the comprobante to CLS_InterfazMsDynamicsGPBAL; any other value
        ''' returns without doing anything.
        ''' </summary>
        Protected Sub ExecuteFeedBackProcess(ByVal GenericSQLOperation As CLS_OperacionInfo, ByVal Comprobante As CLS_ComprobanteInfo)
            Try
#Region "Obtener configuracion general"

                Dim GeneralConfigBAL As New CLS_GeneralConfigBAL()
                GeneralConfigBAL.ConnectionString = ConnectionString
                ' Overwrites the shared gGeneralConfig field, so other members of the class see
                ' the values loaded here after this call.
                gGeneralConfig = GeneralConfigBAL.LoadGeneralConfiguracion()


#End Region

                Select Case gGeneralConfig.FeedBackProcess

                    Case LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eFeedBackProcessValNet.Si
                        Dim MsDynamicsGPBAL As New CLS_InterfazMsDynamicsGPBAL()
                        MsDynamicsGPBAL.Guardar_MsDynamicsGP_PRO(GenericSQLOperation, Comprobante)

                End Select
            Catch ex As Exception
                Throw New Exception(String.Format(p.a(917217838), ex.Message))
            End Try
        End Sub


        ''' <summary>
        ''' Saves only for FacturasRecibidas, with the fixed type "FAC"; for any other direction
        ''' nothing is written. The result is always 0 either way, so it cannot tell a caller
        ''' whether a save happened.
        ''' </summary>
        Public Function ValInterna(ByVal Valor As String, ByVal Id As Long) As Integer
            Dim ComprobanteBAL As New CLS_ComprobanteBAL()
            ComprobanteBAL.ConnectionString = ConnectionString

            Select Case CFDDirection
                Case CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
                    ComprobanteBAL.SaveValInterna(Valor, Id, "FAC")
            End Select


            Return 0
        End Function

        ''' <summary>
        ''' Same shape as ValInterna but writes the blacklist value; only FacturasRecibidas saves,
        ''' and the return is always 0.
        ''' </summary>
        Public Function UpdInLista(ByVal Valor As String, ByVal Id As Long) As Integer
            Dim ComprobanteBAL As New CLS_ComprobanteBAL()
            ComprobanteBAL.ConnectionString = ConnectionString

            Select Case CFDDirection
                Case CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
                    ComprobanteBAL.SaveListanegra(Valor, Id, "FAC")
            End Select


            Return 0
        End Function

        ''' <summary>
        ''' An exact match on uuid and date ends in an exception. Otherwise it returns the first
        ''' folio variant that has no comprobante with the same serie. The loop has no upper bound
        ''' and runs one database lookup per candidate.
        ''' </summary>
        Private Function GetDuplicatedFolio(ByVal uuid As String, ByVal Fecha As Date, ByVal serie As String, ByVal Folio As String) As String
            Dim ComprobanteBAL As New CLS_ComprobanteBAL()
            ComprobanteBAL.ConnectionString = ConnectionString

            If ComprobanteBAL.GetComprobanteByUuidFecha(uuid, Fecha) Is Nothing Then
                'No hay duplicados exactos, buscamos los otros por serie y folio
                'a partir de un sufijo
                Dim find As Boolean = True
                Dim SufixText As String = String.Empty
                Dim i As Integer = 0
                Dim FolioTemp As String = Folio
                Dim FinalFolio As String = Folio
                While find

                    ' On the first pass i is 0, so the suffix stays empty and the plain folio is
                    ' tried first. Example: if the plain folio and the i = 1 variant both exist,
                    ' the loop ends after the third lookup with the suffix formatted from 2.
                    If i > 0 Then
                        SufixText = String.Format(p.a(917217811), i)
                    End If

                    FinalFolio = String.Format(p.a(917070294), FolioTemp, SufixText)

                    find = ComprobanteBAL.GetComprobanteBySerieFolio(serie, FinalFolio) IsNot Nothing
                    i += 1
                End While

                Return FinalFolio
            End If
            ' Reached only when GetComprobanteByUuidFecha found a comprobante, that is, an exact
            ' duplicate.
            Throw New Exception(p.a(917224869))
        End Function

        ''' <summary>
        ''' Carga en variable los valores de tamaño de archivo
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub LoadParName()
            Try
                ' Both sizes are read from the "RS_ParName" group; each lookup is independent, so
                ' one can be set while the other keeps its old value.
                Dim varBal As New CLS_ProjectVariableBAL
                Dim varInfo As CLS_ProjectVariableInfo = varBal.GetProjectVariable("RS_ParName", "RS_ParName", "RS_MinSize")
                ' If a variable is missing, m_MinSize or m_MaxSize keeps its previous value. CInt rounds the
                ' stored number and throws if it does not fit in an Integer.
                If Not varInfo Is Nothing Then
                    m_MinSize = CInt(varInfo.NumeroValue)
                End If

                varInfo = varBal.GetProjectVariable("RS_ParName", "RS_ParName", "RS_MaxSize")
                If Not varInfo Is Nothing Then
                    m_MaxSize = CInt(varInfo.NumeroValue)
                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Mueve el archivo a la carpeta de duplicados.
        ''' </summary>
        ''' <remarks></remarks>
        Private Function MoveToDuplicatedFolder(ByVal pathfile As String, ByVal uuid As String) As Boolean
            Try
                ' With no ProcessedDirectory nothing is moved, yet True is still returned.
                If Not String.IsNullOrEmpty(Me.ProcessedDirectory) Then
                    ' The target is ProcessedDirectory\Duplicados\<direction>\<uuid>_<timestamp>.
                    ' The uuid is used only for received invoices; for other directions the folder
                    ' name starts with the underscore. The timestamp has one-second resolution, so
                    ' two moves in the same second for the same uuid land in the same folder.
                    Dim folder As String = Path.Combine(Me.ProcessedDirectory, String.Format("Duplicados\{0}\{1}_{2}", CFDDirection.ToString(), IIf(Me.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas, uuid, String.Empty), Format(Now, "yyyyMMdd HHmmss")))

                    If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)

                    LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.MoveToDirectory(pathfile, folder)
                End If
                Return True
            Catch ex As Exception
                ' The error is printed to the console and then rethrown with the same text.
                Dim msg As String = String.Format(p.a(917218748), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Mueve el archivo al directorio indicado y regresa la ruta del archivo movido.
        ''' </summary>
        ''' <param name="pathfile">Archivo a mover.</param>
        ''' <param name="filename">Nombre del archivo en el directorio destino.</param>
        ''' <param name="movedirectory">Directorio en donde se mueve el documento.</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function MoveDocumentToDirectory(ByVal pathfile As String, ByVal filename As String, ByVal movedirectory As String) As String
            ' Stays empty when the source file does not exist, so callers get String.Empty rather
            ' than an exception in that case.
            Dim movedfilename As String = String.Empty

            Dim bitacora As New CLS_Bitacora
            Try
                If File.Exists(pathfile) Then

                    If Not Directory.Exists(movedirectory) Then
                        Directory.CreateDirectory(movedirectory)
                    End If
                    ' The returned path is built here from the directory and filename; it is not
                    ' read back from the move.
                    Dim newfilepath As String = String.Format(p.a(917070294), LORVAVEX.EVRERA.Funciones.mod_path_(movedirectory), filename)
                    movedfilename = newfilepath

                    ' Whatever sits at the target path is removed first, whether a file or a whole
                    ' directory tree (deleted recursively), so the move does not collide with it.
                    If File.Exists(movedfilename) Then
                        File.Delete(movedfilename)
                    End If

                    If Directory.Exists(movedfilename) Then
                        Directory.Delete(movedfilename, True)
                    End If

                    ' Source, destination directory and name are logged with code 99 before the
                    ' move, and a further entry follows once it returns.
                    bitacora.PushBitacora(99, CLS_BitacoraInfo.eType.Information, p.a(917218670) + pathfile)
                    bitacora.PushBitacora(99, CLS_BitacoraInfo.eType.Information, p.a(917218628) + movedirectory)
                    bitacora.PushBitacora(99, CLS_BitacoraInfo.eType.Information, p.a(917218618) + filename)

                    Call LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.MoveToDirectory(pathfile, movedirectory, filename)

                    bitacora.PushBitacora(99, CLS_BitacoraInfo.eType.Information, p.a(917218580))
                End If
                Return movedfilename
            Catch ex As Exception
                Throw New Exception(String.Format(p.a(917218748), ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Movemos el archivo a procesados origen, solo en caso de que no se encuentre ya ahí.
        ''' </summary>
        ''' <param name="XMLPath">Ruta y nombre del archivo xml original</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function MoveToProcessedFolder_(ByVal XMLPath As String) As Boolean
            ' Moves the file only when it is not already in the processed folder for the current
            ' direction, and returns True when it did nothing.
            Try
                If Not String.IsNullOrEmpty(Me.ProcessedDirectory) Then

                    ' The destination is a subfolder of ProcessedDirectory whose name is formatted
                    ' from the CFDDirection name.
                    Dim origen As String = Path.Combine(Me.ProcessedDirectory, String.Format(p.a(917218497), Me.CFDDirection.ToString()))

                    ' The file's directory, passed through the same kind of format call, is
                    ' compared with the destination case-insensitively through ToLower. If they
                    ' match, the file is left where it is, so running this twice on the same file
                    ' does not move it again.
                    If String.Format(p.a(917029009), Path.GetDirectoryName(XMLPath)).ToLower() <> origen.ToLower() Then
                        If Not Directory.Exists(origen) Then Directory.CreateDirectory(origen)

                        LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.MoveToDirectory(XMLPath, origen)
                    End If

                End If

                Return True
            Catch ex As Exception
                Dim msg As String = String.Format(p.a(917218512), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function


        ''' <summary>
        ''' Moves the specified file to a directory within the processed folder.
        ''' </summary>
        ''' <param name="pathfile">The file path.</param>
        ''' <param name="sufix">The folder sufix.</param>
        ''' <returns>System.Boolean.</returns>
        Private Function MoveToProcessedSubFolder(ByVal pathfile As String, ByVal sufix As String) As Boolean
            Dim result As Boolean
            Dim bitacora As New CLS_Bitacora
            Try
                bitacora.PushBitacora(99, CLS_BitacoraInfo.eType.Information, p.a(917218446))
                If Not String.IsNullOrEmpty(Me.ProcessedDirectory) Then
                    ' sufix is concatenated into the format string itself, before the CFDDirection
                    ' name is substituted, so it becomes part of the folder pattern.
                    Dim folderFormat As String = p.a(917218408) + sufix + p.a(917002641)
                    Dim folder As String = Path.Combine(Me.ProcessedDirectory, String.Format(folderFormat, Me.CFDDirection.ToString()))

                    If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)

                    bitacora.PushBitacora(99, CLS_BitacoraInfo.eType.Information, p.a(917218446) + pathfile)
                    bitacora.PushBitacora(99, CLS_BitacoraInfo.eType.Information, p.a(917218446) & folder)

                    LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.MoveToDirectory(pathfile, folder)

                    bitacora.PushBitacora(99, CLS_BitacoraInfo.eType.Information, p.a(917218424))
                End If
                ' Any exception is written to the console and the result stays False. True is
                ' also returned when ProcessedDirectory is empty and nothing was moved.
                result = True
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Moves to delete folder.
        ''' </summary>
        ''' <param name="XMLPath">The XML path.</param>
        ''' <returns>System.Boolean.</returns>
        ''' <exception cref="System.Exception"></exception>
        Public Function MoveToDeleteFolder(ByVal XMLPath As String) As Boolean
            Try
                If Not String.IsNullOrEmpty(Me.ProcessedDirectory) Then
                    ' Unlike MoveToProcessedFolder_, this method does not create the destination
                    ' folder before the move.
                    Dim origen As String = Path.Combine(Me.ProcessedDirectory, String.Format(p.a(917218394), Me.CFDDirection.ToString()))

                    LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.MoveToDirectory(XMLPath, origen)

                End If

                Return True
            Catch ex As Exception
                ' The message is printed to the console and rethrown, so callers see a failed move
                ' as an exception rather than False.
                Dim msg As String = String.Format(p.a(917218336), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Función que dado un archivo cfdi en formato xml, regresa una cadena original. La cadena se obtiene por medio
        ''' de un archivo de transformación xslt.
        ''' </summary>
        ''' <param name="XMLPath">Archivo xml a procesar.</param>
        ''' <returns>Cadena Original.</returns>
        ''' <remarks></remarks>
        Public Function GetOriginalString(ByVal XMLPath As String, ByVal FileSufix As String) As String
            Try


                ' The XML is loaded once as an XmlDocument only to read the version attribute, and
                ' again as an XPathDocument for the transform.
                Dim XmlDoc As New System.Xml.XmlDocument

                XmlDoc.Load(XMLPath)

                Dim h As New CFDLib.Bussines.FacturaHandler
                Dim Version As String = h.GetDocumentAttribute(XmlDoc, p.a(917047598))

                ' The temp output file is named from FileSufix, so calls with the same FileSufix
                ' write to the same file.
                Dim TFDPATH As String = Path.Combine(TempPath, String.Format(p.a(917222665), FileSufix))

                Dim doc As New System.Xml.XPath.XPathDocument(XMLPath)
                Dim tr As New System.Xml.Xsl.XslCompiledTransform()

                Dim ex As Exception = Nothing
                Dim Count As Integer = 0
                Dim XsltPath As Object = String.Empty

                ' Loading the stylesheet gets up to three attempts, with a one-second pause after
                ' each failure. Success sets Count to 13 as a marker that ends the loop. Example:
                ' fail, fail, succeed gives Count 1, 2, then 13, and the check below does not
                ' throw. Three failures leave Count at 3 with ex set.
                While Count < 3

                    Try
                        XsltPath = GetXSLTFileName(Version, FileSufix)
                        tr.Load(XsltPath)
                        Count = 13
                    Catch exA As Exception
                        Count += 1
                        System.Threading.Thread.Sleep(1000)
                        ex = exA
                    End Try

                End While

                ' Count is only 3 to 12 after three failed loads. The XSLTException reports the
                ' last error, the attempt count, the stylesheet path and whether that file exists.
                If Count >= 3 AndAlso Count < 13 AndAlso ex IsNot Nothing Then
                    Throw New XSLTException(String.Format(p.a(917219306), ex.Message, Count, XsltPath, File.Exists(XsltPath)))

                End If

                Using Writer As XmlTextWriter = New XmlTextWriter(TFDPATH, Text.Encoding.UTF8)
                    tr.Transform(doc, Nothing, Writer)
                    Writer.Close()
                End Using


                ' The transform output is read back, cut into lines by FormatLines, and written over the same
                ' temp file. Afterwards TFDPATH holds exactly the returned string, in UTF-8.
                Dim orgstr As String = FormatLines(ReadTextFile(TFDPATH, Nothing))

                LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(TFDPATH, New Text.UTF8Encoding().GetBytes(orgstr))

                Return orgstr
            Catch XsltEx As XSLTException
                Throw XsltEx
            Catch ex As Exception
                Console.WriteLine(String.Format(p.a(917219259), ex.Message))
                Throw New Exception(ex.Message)
            End Try
        End Function


        ''' <summary>
        ''' Obtiene el archivo de tranformación XSLT para la versión dada. Si el archivo ya existe sólo
        ''' regresa la ruta del archivo XSLT, si no lo crea y regresa la ruta del archivo creado.
        ''' </summary>
        ''' <param name="Version">Versión del comprobante (2.0, 3.2 etc.)</param>
        ''' <returns>Ruta del archivo XSLT.</returns>
        ''' <remarks></remarks>
        Public Function GetXSLTFileName(ByVal Version As String, ByVal FileSufix As String) As String
            ' The Version value has to match one of the five supported cases, or an exception is
            ' thrown before any file name is built.
            Dim FileName As String
            Dim FilePath As String = String.Empty
            Try
                ' TempPath is created on demand because both the stylesheet and the transform
                ' output are written there.
                If Not Directory.Exists(TempPath) Then
                    Directory.CreateDirectory(TempPath)
                End If

                Dim TFDName As String = String.Empty
                Select Case Version
                    Case p.a(917096259)
                        TFDName = p.a(917219179)
                    Case p.a(917050839)
                        TFDName = p.a(917219145)
                    Case p.a(916994645)
                        TFDName = p.a(917219159)
                    Case p.a(917049731)
                        TFDName = p.a(917219125)
                    Case p.a(917062417)
                        TFDName = p.a(917219091)
                    Case Else
                        Throw New Exception(p.a(917219057))

                End Select


                ' From here the file name depends on Version and FileSufix. An existing file with
                ' that name is reused as is.
                TFDName = Version & "_" & String.Format(p.a(917222955), FileSufix)

                FileName = Path.Combine(TempPath, TFDName)

                ' The stylesheet is written only the first time a given Version and FileSufix pair
                ' is seen. Each supported version writes its own content, so a stale file in
                ' TempPath would keep being used.
                If Not File.Exists(FileName) Then

                    Select Case Version

                        Case p.a(917096259)
                            LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteTextFile(FileName, m.c())

                        Case p.a(917050839)
                            LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteTextFile(FileName, m.d())

                        Case p.a(916994645)
                            LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteTextFile(FileName, m.e())

                        Case p.a(917049731)
                            LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteTextFile(FileName, m.f())

                        Case p.a(917062417)
                            LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteTextFile(FileName, m.g())

                    End Select

                End If

                ' Checks that the write actually produced a file, so the caller never gets a path
                ' to a missing stylesheet.
                If File.Exists(FileName) Then
                    FilePath = FileName
                Else
                    Throw New Exception(p.a(917219005))
                End If
                Return FilePath
            Catch ex As Exception
                ' Wraps every failure, including the unsupported-version one, so the caller sees a
                ' single message format.
                Throw New Exception(String.Format(p.a(917218939), ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Removes every occurrence of one fixed string from the text, then splits the rest into
        ''' chunks of 64 characters. Each chunk ends with a newline from AppendLine. Mid is 1-based,
        ''' which is why i starts at 1. Example: 130 characters give lines of 64, 64 and 2
        ''' characters. An empty string gives an empty result.
        ''' </summary>
        Private Function FormatLines(ByVal arg As String) As String
            arg = Replace(arg, p.a(917062579), String.Empty)

            Dim orgstr As New Text.StringBuilder

            For i As Integer = 1 To arg.Length Step 64

                orgstr.AppendLine(Mid(arg, i, 64))

            Next

            Return orgstr.ToString()
        End Function

#End Region

    End Class

End Namespace
