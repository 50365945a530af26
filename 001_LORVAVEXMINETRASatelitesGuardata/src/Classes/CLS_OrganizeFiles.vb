' Sorts XML files by the rfc attribute on their Receptor and Emisor elements, copying or moving
' each matching file, and optionally its same-named PDF, into output folders. The sorting routines
' follow one path: list XML files, read each as UTF-8 text with ReadTextFile, parse it, pull both
' rfc values with GetAttributeFromNode, and hand matches to MoveToDirectory or CopyToDirectory.
' GetFiles and GroupFilesByRFC instead report through a background callback. GetFiles sends
' date-filtered files with SAVEFILES, and GroupFilesByRFC sends each file in a given list once per
' matching configured RFC with SAVELIST. The class holds no fields, so calls share nothing but the
' file system.
Imports LORVAVEX.EVRERA.BackgroundTask
Imports System.IO
Imports System.Xml

Namespace Classes
Public Class CLS_OrganizeFiles
    Public Sub OrganizeXMLByRFC(RFC As String, InputDirectory As String, OutputDirectory As String, Move As Boolean, Optional Process As String = "")
        Try
            Dim Info As New DirectoryInfo(InputDirectory)
            Dim FilesList As FileInfo() = Info.GetFiles("*.xml", SearchOption.AllDirectories).Where(Function(x) String.IsNullOrEmpty(Process) OrElse Not x.DirectoryName.Contains(Process)).ToArray()
            If Not FilesList Is Nothing AndAlso FilesList.Length > 0 Then
                For Each xmlFile As FileInfo In FilesList
                    Dim strXML As String = ReadTextFile(xmlFile.FullName)
                    If Not String.IsNullOrEmpty(strXML) Then
                        Dim Document = New XmlDocument()
                        ' LoadXml throws on malformed XML, and the only handler is outside the
                        ' loop, so one bad file ends the whole run; files already handled stay
                        ' where they were put.
                        Document.LoadXml(strXML)
                        Dim rfcReceptor As String = GetAttributeFromNode(Document, "Receptor", "rfc")
                        Dim rfcEmisor As String = GetAttributeFromNode(Document, "Emisor", "rfc")
                        If Not String.IsNullOrEmpty(rfcReceptor) AndAlso Not String.IsNullOrEmpty(rfcEmisor) Then
                            If (RFC = rfcReceptor OrElse RFC = rfcEmisor) Then
                                If Move Then
                                    MoveToDirectory(xmlFile.FullName, OutputDirectory, Path.GetFileName(xmlFile.FullName), True)
                                Else
                                    CopyToDirectory(xmlFile.FullName, OutputDirectory, Path.GetFileName(xmlFile.FullName), True)
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' The rethrow keeps only the message, prefixed with the method name; the original
            ' exception type and stack trace are dropped.
            Throw New Exception(String.Format("OrganizeXMLByRFC: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Same sort, limited by creation time over a half-open range: a file counts when fhInicio
    ''' &lt;= CreationTime &lt; fhFin, so with fhFin at midnight a file created exactly at that
    ''' midnight is left out.
    ''' </summary>
    Public Sub OrganizeXMLByRFC(RFC As String, InputDirectory As String, OutputDirectory As String, Move As Boolean, fhInicio As Date, fhFin As Date, Optional Process As String = "")
        Try
            Dim Info As New DirectoryInfo(InputDirectory)
            ' Here Process is compared with the whole directory path by Equals rather than
            ' Contains; with the default empty Process no directory path equals it, so nothing is
            ' excluded.
            Dim FilesList As FileInfo() = Info.GetFiles("*.xml", SearchOption.AllDirectories).Where(Function(x) x.CreationTime >= fhInicio AndAlso x.CreationTime < fhFin AndAlso Not x.DirectoryName.Equals(Process)).ToArray()
            If Not FilesList Is Nothing AndAlso FilesList.Length > 0 Then
                For Each xmlFile As FileInfo In FilesList
                    Dim strXML As String = ReadTextFile(xmlFile.FullName)
                    If Not String.IsNullOrEmpty(strXML) Then
                        Dim Document = New XmlDocument()
                        Document.LoadXml(strXML)
                        Dim rfcReceptor As String = GetAttributeFromNode(Document, "Receptor", "rfc")
                        Dim rfcEmisor As String = GetAttributeFromNode(Document, "Emisor", "rfc")
                        If Not String.IsNullOrEmpty(rfcReceptor) AndAlso Not String.IsNullOrEmpty(rfcEmisor) Then
                            If (RFC = rfcReceptor OrElse RFC = rfcEmisor) Then
                                If Move Then
                                    MoveToDirectory(xmlFile.FullName, OutputDirectory, Path.GetFileName(xmlFile.FullName), True)
                                Else
                                    CopyToDirectory(xmlFile.FullName, OutputDirectory, Path.GetFileName(xmlFile.FullName), True)
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("OrganizeXMLByRFC: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Single-file form. It does nothing when PathFile does not exist or reads as empty, and it
    ''' passes PDF through, so the caller decides whether a companion PDF travels with the file.
    ''' </summary>
    Public Sub OrganizeFIleXMLByRFC(RFC As String, PathFile As String, OutputDirectory As String, Move As Boolean, PDF As Boolean)
        Try
            If File.Exists(PathFile) Then
                Dim strXML As String = ReadTextFile(PathFile)
                If Not String.IsNullOrEmpty(strXML) Then
                    Dim Document = New XmlDocument()
                    Document.LoadXml(strXML)
                    Dim rfcReceptor As String = GetAttributeFromNode(Document, "Receptor", "rfc")
                    Dim rfcEmisor As String = GetAttributeFromNode(Document, "Emisor", "rfc")
                    If Not String.IsNullOrEmpty(rfcReceptor) AndAlso Not String.IsNullOrEmpty(rfcEmisor) Then
                        If (RFC = rfcReceptor OrElse RFC = rfcEmisor) Then
                            If Move Then
                                MoveToDirectory(PathFile, OutputDirectory, Path.GetFileName(PathFile), PDF)
                            Else
                                CopyToDirectory(PathFile, OutputDirectory, Path.GetFileName(PathFile), PDF)
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("OrganizeFIleXMLByRFC: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Returns String.Empty for an empty name or a missing file instead of throwing, and every
    ''' caller in this class treats that empty result as "skip this file". The StreamReader also
    ''' detects a byte order mark and leaves it out of the returned text.
    ''' </summary>
    Public Function ReadTextFile(FileName As String) As String
        Try
            Dim strContent As String = String.Empty
            If Not String.IsNullOrEmpty(FileName) AndAlso File.Exists(FileName) Then
                Using sr As New StreamReader(FileName, System.Text.Encoding.UTF8)
                    strContent = sr.ReadToEnd()
                End Using
            End If
            Return strContent
        Catch ex As Exception
            Throw New Exception(String.Format("ReadTextFile: {0}", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Repairs text with a fixed chain of literal Replace calls, run in the written order. Each
    ''' call works on the output of the one before, so moving a line can change what later lines
    ''' find. Null or empty input returns String.Empty.
    ''' </summary>
    Public Function DeleteCharacters(Content As String)
        Try
            If String.IsNullOrEmpty(Content) Then Return String.Empty
            Dim clearDocument As String = Content.Replace("ï»¿", "")
            clearDocument = clearDocument.Replace("Â" & ChrW(&H81), "")
            clearDocument = clearDocument.Replace("Ã±", "ñ")
            clearDocument = clearDocument.Replace("Âº", "º")
            clearDocument = clearDocument.Replace("Ã" & ChrW(&H81), "Á")
            clearDocument = clearDocument.Replace("Ã" & ChrW(&H89), "É")
            clearDocument = clearDocument.Replace("Ã" & ChrW(&H8D), "Í")
            clearDocument = clearDocument.Replace("Ã" & ChrW(&H93), "Ó")
            clearDocument = clearDocument.Replace("Ã" & ChrW(&H94), "Ô")
            clearDocument = clearDocument.Replace("Ã" & ChrW(&H9A), "Ú")
            clearDocument = clearDocument.Replace("Ã¡", "á")
            clearDocument = clearDocument.Replace("Ã©", "é")
            clearDocument = clearDocument.Replace("Ã¨", "è")
            clearDocument = clearDocument.Replace("Ã" & ChrW(&HAD), "í")
            clearDocument = clearDocument.Replace("Ã³", "ó")
            clearDocument = clearDocument.Replace("Ãº", "ú")
            clearDocument = clearDocument.Replace("Ã" & ChrW(&H91), "Ñ")
            clearDocument = clearDocument.Replace("Ã" & ChrW(&H9C), "Ü")
            clearDocument = clearDocument.Replace("Ã¼", "ü")
            clearDocument = clearDocument.Replace("â?º", "›")
            clearDocument = clearDocument.Replace("Â", "")
            clearDocument = clearDocument.Replace("Â°", "°")
            clearDocument = clearDocument.Replace("Ã" & ChrW(&H88), "È")
            clearDocument = clearDocument.Replace("Ã" & ChrW(&H99), "Ù")
            clearDocument = clearDocument.Replace("Âª" & ChrW(&H99), "ª")
            clearDocument = clearDocument.Replace("Ã" & ChrW(&H83) & ChrW(&H8D), "Í")
            clearDocument = clearDocument.Replace("Ã" & ChrW(&H83) & ChrW(&H89), "É")

            clearDocument = clearDocument.Replace("Ã" & ChrW(&H83) & ChrW(&H93), "Ó")
            clearDocument = clearDocument.Replace("Ã" & ChrW(&H98), "Ø")
            clearDocument = clearDocument.Replace("o;?", "")
            ' Removes control characters 0x00 to 0x1F except tab (0x09), line feed (0x0A) and
            ' carriage return (0x0D), the only ones in that range that XML 1.0 permits.
            Dim strRegex As String = "[\x00-\x08\x0B\x0C\x0E-\x1F]"
            clearDocument = System.Text.RegularExpressions.Regex.Replace(clearDocument, strRegex, "", System.Text.RegularExpressions.RegexOptions.Compiled)

            Return clearDocument
        Catch ex As Exception
            Throw New Exception(String.Format("DeleteCharacters: {0}", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Looks for elements named cfdi:NodeName and falls back to plain NodeName only when none
    ''' exist, matching anywhere in the document. Only the first element found is examined. Returns
    ''' String.Empty when the document, either name, the element or the attribute is missing.
    ''' </summary>
    Public Function GetAttributeFromNode(Document As XmlDocument, NodeName As String, AttributeName As String) As String
        Try
            Dim AttributeValue = String.Empty
            If Not Document Is Nothing Then
                If Not String.IsNullOrEmpty(NodeName) AndAlso Not String.IsNullOrEmpty(AttributeName) Then
                    ' GetElementsByTagName matches the qualified name, so a document using a
                    ' different prefix for these elements is found only through the unprefixed
                    ' fallback if at all.
                    Dim RootNodes As XmlNodeList = Document.GetElementsByTagName(String.Format("cfdi:{0}", NodeName))
                    If RootNodes Is Nothing OrElse RootNodes.Count <= 0 Then
                        RootNodes = Document.GetElementsByTagName(NodeName)
                    End If
                    If Not RootNodes Is Nothing AndAlso RootNodes.Count > 0 Then
                        If Not RootNodes.Item(0).Attributes Is Nothing AndAlso RootNodes.Item(0).Attributes.Count > 0 Then
                            For Each RowData As XmlAttribute In RootNodes.Item(0).Attributes
                                ' The attribute name is matched ignoring case, and the loop does
                                ' not stop on a hit, so if an element carries both Rfc and rfc,
                                ' the one appearing last wins.
                                If (String.Compare(AttributeName, RowData.Name, True) = 0) Then
                                    AttributeValue = RowData.Value
                                Else
                                    Continue For
                                End If
                            Next
                        End If
                    End If
                End If
            End If
            Return AttributeValue
        Catch ex As Exception
            Throw New Exception(String.Format("GetAttributeFromNode: {0}", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Moves FilePath to TargetDirectory\TargetName, creating the directory if needed and replacing
    ''' any file already there. With PDF set, the companion path is derived by string replacement on
    ''' both source and target, and it is moved only if it exists, so XML files without a PDF still
    ''' move. Nothing happens when TargetDirectory is empty or the source is missing.
    ''' </summary>
    Public Sub MoveToDirectory(FilePath As String, TargetDirectory As String, TargetName As String, PDF As Boolean)
        Try
            If Not String.IsNullOrEmpty(TargetDirectory) AndAlso File.Exists(FilePath) Then
                Dim info As FileInfo = New FileInfo(FilePath)
                'Se valida si el Directorio existe
                If Not Directory.Exists(TargetDirectory) Then Directory.CreateDirectory(TargetDirectory)
                Dim strPath As String = Path.Combine(TargetDirectory, TargetName)

                Dim dPdf As String = String.Empty, tPdf As String = String.Empty
                If PDF Then
                    ' Replace is case-sensitive and changes every occurrence: "C:\xml\f.xml" gives
                    ' "C:\pdf\f.pdf", while "F.XML" is left unchanged.
                    dPdf = FilePath.Replace("xml", "pdf")
                    tPdf = Path.Combine(TargetDirectory, TargetName.Replace("xml", "pdf"))
                End If

                ' When source and target are the same path, ignoring letter case, nothing is done.
                ' Otherwise the delete below would remove the source file itself.
                If Not (String.Compare(FilePath, strPath, True) = 0) Then
                    If File.Exists(strPath) Then
                        ' File.Move fails when the destination already exists, so an older file at
                        ' strPath is removed first and the incoming file replaces it.
                        File.Delete(strPath)
                    End If
                    File.Move(FilePath, strPath)
                    If PDF Then
                        If File.Exists(dPdf) Then
                            If File.Exists(tPdf) Then File.Delete(tPdf)
                            File.Move(dPdf, tPdf)
                        End If
                    End If

                End If
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_FileAccess.MoveToDirectory: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Copy counterpart of MoveToDirectory with the same rules. The target directory is created on
    ''' demand, an existing target is replaced, and the PDF is copied only when its derived source
    ''' path exists. The source files stay in place.
    ''' </summary>
    Public Sub CopyToDirectory(FilePath As String, TargetDirectory As String, TargetName As String, PDF As Boolean)
        Try
            If Not String.IsNullOrEmpty(TargetDirectory) AndAlso File.Exists(FilePath) Then
                Dim Info As FileInfo = New FileInfo(FilePath)
                'Se valida si el Directorio existe
                If Not Directory.Exists(TargetDirectory) Then Directory.CreateDirectory(TargetDirectory)
                Dim strPath As String = Path.Combine(TargetDirectory, TargetName)

                Dim dPdf As String = String.Empty, tPdf As String = String.Empty
                If PDF Then
                    dPdf = FilePath.Replace("xml", "pdf")
                    tPdf = Path.Combine(TargetDirectory, TargetName.Replace("xml", "pdf"))
                End If

                ' A copy onto itself is skipped by this case-insensitive path comparison; without
                ' it, the delete below would remove the only copy before File.Copy runs.
                If Not (String.Compare(FilePath, strPath, True) = 0) Then
                    If File.Exists(strPath) Then
                        File.Delete(strPath)
                    End If
                    ' File.Copy is called without overwrite, which is why an existing target must
                    ' be deleted just above.
                    File.Copy(FilePath, strPath)
                    If PDF Then
                        If File.Exists(dPdf) Then
                            If File.Exists(tPdf) Then File.Delete(tPdf)
                            File.Copy(dPdf, tPdf)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_FileAccess.MoveToDirectory: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Deletes an XML file and the PDF whose path comes from replacing "xml" with "pdf". Each is
    ''' deleted only if present, and every exception is swallowed, so the caller gets no sign of a
    ''' failed delete.
    ''' </summary>
    Public Sub DeleteXMLAndPDF(FilePath As String)
        Try
            If Not String.IsNullOrEmpty(FilePath) Then
                Dim pdf = FilePath.Replace("xml", "pdf")
                If File.Exists(FilePath) Then File.Delete(FilePath)
                If File.Exists(pdf) Then File.Delete(pdf)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sends XML files from below InputDirectory into OutputDirectory\&lt;RFC&gt; folders. Every
    ''' configured RFC that equals the file's Emisor or Receptor is a destination, and the same
    ''' Process exclusion by substring applies as in OrganizeXMLByRFC.
    ''' </summary>
    Public Sub OrganizeDirectoryByRFCs(RFC As String(), InputDirectory As String, OutputDirectory As String, Move As Boolean, Optional Process As String = "")
        Try
            ' Only descendants of the top-level subdirectories are walked. For Input\A, the inner
            ' loop visits Input\A\B, Input\A\B\C and so on, but not Input\A itself, so XML files
            ' lying directly in Input or Input\A are not examined.
            For Each strDir As String In Directory.GetDirectories(InputDirectory)
                For Each RfcPath As String In Directory.GetDirectories(strDir, "*", System.IO.SearchOption.AllDirectories)
                    ' A directory whose path contains Process is skipped outright, and the filter
                    ' below also drops files in such folders when they are reached through a
                    ' parent directory.
                    If Not String.IsNullOrEmpty(Process) AndAlso RfcPath.Contains(Process) Then Continue For
                    ' The list is rebuilt for each directory from what is on disk at that moment,
                    ' so with Move a file already taken through one folder does not appear in
                    ' lists built afterward for other folders that contain it.
                    Dim FilesList As FileInfo() = New DirectoryInfo(RfcPath).GetFiles("*.xml", SearchOption.AllDirectories).Where(Function(x) String.IsNullOrEmpty(Process) OrElse Not x.DirectoryName.Contains(Process)).ToArray()
                    If Not FilesList Is Nothing AndAlso FilesList.Length > 0 Then
                        For Each xmlFile As FileInfo In FilesList
                            Dim strXML As String = ReadTextFile(xmlFile.FullName)
                            If Not String.IsNullOrEmpty(strXML) Then
                                Dim Document = New XmlDocument()
                                Document.LoadXml(strXML)
                                Dim rfcReceptor As String = GetAttributeFromNode(Document, "Receptor", "rfc")
                                Dim rfcEmisor As String = GetAttributeFromNode(Document, "Emisor", "rfc")
                                If Not String.IsNullOrEmpty(rfcReceptor) AndAlso Not String.IsNullOrEmpty(rfcEmisor) Then
                                    Dim rfcS As String() = RFC.Where(Function(X) X = rfcEmisor OrElse X = rfcReceptor).ToArray()
                                    For Each key In rfcS
                                        Dim strPathOutput As String = Path.Combine(OutputDirectory, key)
                                        If Not Directory.Exists(strPathOutput) Then Directory.CreateDirectory(strPathOutput)
                                        If Move Then
                                            MoveToDirectory(xmlFile.FullName, strPathOutput, Path.GetFileName(xmlFile.FullName), True)
                                        Else
                                            CopyToDirectory(xmlFile.FullName, strPathOutput, Path.GetFileName(xmlFile.FullName), True)
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                Next
            Next
        Catch ex As Exception
            Throw New Exception(String.Format("OrganizeDirectoryByRFCs: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Walks strPath depth-first, fully processing each child directory before reporting this
    ''' directory's own files. After the children, SHOWLOADING is fired, then a SAVEFILES event
    ''' carries only this directory's matching XML files, so the receiver gets one array per
    ''' directory and must combine them. A missing strPath produces no events.
    ''' </summary>
    Public Sub GetFiles(CallBack As CLS_BackgroundCallBack, strPath As String, fhInicio As Date, fhFin As Date)
        Try
            Dim di As DirectoryInfo = New DirectoryInfo(strPath)
            If di.Exists Then
                Dim infDirs As DirectoryInfo() = di.GetDirectories()
                Dim i As Integer = 0
                For Each infDir As DirectoryInfo In infDirs
                    Try
                        ' The counter shown is the number of children already finished, so the
                        ' first message reads [0/n].
                        CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {
                                       .StepCustom = "MESSAGESPLASH",
                                       .MssgGral = String.Format("Directorio [{0}/{1}] - {2}", i, infDirs.Count, infDir.Name),
                                       .MssgDet = ""
                                       })
                        ' The recursive call runs inside this try. A nested failure, already
                        ' rethrown with the GetAllFiles prefix, is reported here as ERROR with the
                        ' child's path and the walk goes on; only the top-level call can throw
                        ' out.
                        GetFiles(CallBack, infDir.FullName, fhInicio, fhFin)
                        i = i + 1
                    Catch ex As Exception
                        CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {
                                    .StepCustom = "ERROR",
                                    .MssgError = String.Format("{0}: {1}", infDir.FullName, ex.Message)
                                    })
                    End Try
                Next
                CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {
                        .StepCustom = "SHOWLOADING"
                })
                ' Creation times go through CStr and Date.Parse, which drops fractions of a second
                ' and relies on the current culture reading back its own format. The upper bound
                ' is the last second of fhFin's day, whatever its time: fhFin at 10:00 gives
                ' 23:59:59 that day, and a file created at 23:59:59.6 becomes 23:59:59 and is
                ' included.
                Dim infFiles As FileInfo() = di.GetFiles("*.xml").Where(Function(x) Date.Parse(CStr(x.CreationTime)) >= fhInicio AndAlso Date.Parse(CStr(x.CreationTime)) <= fhFin.AddDays(1).Date.AddSeconds(-1)).ToArray()
                If Not infFiles Is Nothing AndAlso infFiles.Count > 0 Then
                    CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {
                        .StepCustom = "SAVEFILES",
                        .Obj = infFiles
                    })
                End If
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("GetAllFiles: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' For each file in ListFiles, fires one SAVELIST event per configured RFC equal to its Emisor
    ''' or Receptor, with the RFC in MssgGral and the FileInfo in Obj; building the groups is left
    ''' to the callback receiver. HIDELOADING sits in Finally, so it is sent even when the run
    ''' fails. A null or empty RFC array fires only the loading events.
    ''' </summary>
    Public Sub GroupFilesByRFC(CallBack As CLS_BackgroundCallBack, RFC As String(), ListFiles As List(Of FileInfo), ErrorPath As String)
        Dim i As Integer = 0
        Dim ErrorFiles As Integer = 0
        CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {
                       .StepCustom = "SHOWLOADING"
                       })
        Try
            Dim ListTmp As New List(Of List(Of String))
            If Not RFC Is Nothing AndAlso RFC.Count > 0 Then
                CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {
                                   .StepCustom = "MESSAGESPLASH",
                                   .MssgGral = "Obteniendo Directorios",
                                   .MssgDet = ""
                                   })
                Dim DictionaryFiles = New Dictionary(Of String, List(Of FileInfo))
                Dim j As Integer = 0
                ' Each file has its own handler, so an unreadable or malformed file becomes an
                ' ERROR event and the loop continues with the next file.
                For Each InfFile In ListFiles
                    Try
                        Dim strXML As String = ReadTextFile(InfFile.FullName)
                        If Not String.IsNullOrEmpty(strXML) Then
                            Dim Document = New XmlDocument()
                            Document.LoadXml(strXML)
                            Dim rfcReceptor As String = GetAttributeFromNode(Document, "Receptor", "rfc")
                            Dim rfcEmisor As String = GetAttributeFromNode(Document, "Emisor", "rfc")
                            ' The j+1/total progress message appears only after a file parses. j
                            ' is not advanced when an exception is caught, so later counts can
                            ' trail the real position.
                            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {
                                               .StepCustom = "MESSAGESPLASH",
                                               .MssgGral = "Organizando Comprobantes",
                                               .MssgDet = String.Format("{0}/{1}", j + 1, ListFiles.Count)
                                               })
                            ' Files missing either rfc attribute are passed over without any
                            ' event.
                            If Not String.IsNullOrEmpty(rfcReceptor) AndAlso Not String.IsNullOrEmpty(rfcEmisor) Then
                                Dim rfcS As String() = RFC.Where(Function(X) X = rfcEmisor OrElse X = rfcReceptor).ToArray()
                                ' A file matching no configured RFC is copied, without its PDF, to
                                ' ErrorPath\Otros\<emisor rfc>, but only when the emisor value is
                                ' usable as a single folder name; it is reported as ERROR either
                                ' way.
                                If rfcS.Count <= 0 Then
                                    If IsSingleFolderName(rfcEmisor) Then
                                        CopyToDirectory(InfFile.FullName, Path.Combine(ErrorPath, "Otros", rfcEmisor), InfFile.Name, False)
                                    End If
                                    ' Counted here because Continue For skips the increment at the
                                    ' bottom of the loop.
                                    j = j + 1
                                    CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {
                                                            .StepCustom = "ERROR",
                                                            .MssgError = String.Format("{0}: {1}", InfFile.FullName, "Este comprobante no pertenece a un RFC Configurado")
                                                            })
                                    Continue For
                                End If
                                For Each key In rfcS
                                    CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {
                                                    .StepCustom = "SAVELIST",
                                                    .MssgGral = key,
                                                    .Obj = InfFile
                                                    })
                                Next
                            End If
                        End If
                        j = j + 1
                    Catch ex As Exception
                        CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {
                                          .StepCustom = "ERROR",
                                          .MssgError = String.Format("{0}: {1}", InfFile.FullName, ex.Message)
                                          })
                    End Try
                Next
            End If
        Catch ex As Exception
            ' Errors outside the per-file handler are shown in a message box rather than rethrown,
            ' so the caller is not told the run failed.
            MessageBox.Show(String.Format("GroupFilesByRFC: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {
                           .StepCustom = "HIDELOADING"
                           })
        End Try
    End Sub

    ''' <summary>
    ''' Checks a value before it becomes a folder name. It must be non-empty, contain no character
    ''' invalid in a file name (the set includes the path separators), and keep something after
    ''' trimming spaces and dots. So "ABC123" passes, ".." and " . " trim to empty and fail, and
    ''' "A\B" is rejected instead of creating a nested folder.
    ''' </summary>
    Private Shared Function IsSingleFolderName(Name As String) As Boolean
        Return Not String.IsNullOrEmpty(Name) AndAlso
            Name.IndexOfAny(Path.GetInvalidFileNameChars()) < 0 AndAlso
            Name.Trim().Trim("."c).Length > 0
    End Function
End Class
End Namespace
