' Sorts XML documents on disk by the RFC attribute of their issuer and receiver elements, moving
' or copying each matching file, and optionally a same-named PDF, into a destination folder. The
' move and copy scanners all follow one path: list the files, read the text with ReadFileText,
' parse it into an XmlDocument, pull both RFC values with GetXmlAttributeValue, skip the file if
' either value is empty, and hand matches to MoveFile or CopyFile. ProcessDateRangeFolders and
' RunFileProcessing report what they find through events on a background callback, and the
' presenter acts on each file. The class has no fields, so calls share no state beyond the file
' system. Most methods rethrow failures as a new Exception that carries only the formatted
' message, so the original exception type and stack are lost.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml

Public NotInheritable Class FileProcessor

    ''' <summary>
    ''' Copia y mueve (opcionalmente) todos los archvo xml que coinciden con el RFC
    ''' </summary>
    ''' <param name="rfc"></param>
    ''' <param name="pathFuenteArchivos"></param>
    ''' <param name="pathDestinoArchivos"></param>
    ''' <param name="buscaSubCarpetas"></param>
    ''' <remarks></remarks>
    Public Sub MoveOrCopyMatchingFiles(rfc As String, pathFuenteArchivos As String, pathDestinoArchivos As String, buscaSubCarpetas As Boolean, ByVal filterDir As String)
        ' The file list always covers every subfolder of pathFuenteArchivos. buscaSubCarpetas does
        ' not narrow the search; it picks the action, with True moving each matching file and
        ' False copying it. The PDF flag is always True here, so a sibling PDF goes with each XML.
        Try
            Dim arXmls As FileInfo()
            ' filterDir is a substring test on the folder path, so any file whose folder path
            ' contains that text anywhere is left out, for example a destination folder nested
            ' under the source. A null filterDir makes Contains throw, and that surfaces as the
            ' wrapped exception below.
            arXmls = (From archivos In (New DirectoryInfo(pathFuenteArchivos)).GetFiles(My.Resources.LogicDocument_FindXmlFiles, SearchOption.AllDirectories) Where Not archivos.DirectoryName.Contains(filterDir) Select archivos).ToArray()
            If arXmls IsNot Nothing AndAlso arXmls.Length > 0 Then
                For Each xml In arXmls
                    Dim sXml As String = Me.ReadFileText(xml.FullName)
                    If String.IsNullOrEmpty(sXml) Then
                        Continue For
                    End If
                    Dim xdoc As XmlDocument = New XmlDocument()
                    ' LoadXml throws on text that is not well-formed XML. That ends the whole loop
                    ' through the outer Catch: files already moved or copied stay where they are,
                    ' and the remaining files are not visited.
                    xdoc.LoadXml(sXml)
                    Dim rfcRec As String = Me.GetXmlAttributeValue(xdoc, My.Resources.Xml_Tags_Receiver, My.Resources.Xml_Attributes_Rfc)
                    Dim rfcEm As String = Me.GetXmlAttributeValue(xdoc, My.Resources.Xml_Tags_Issuer, My.Resources.Xml_Attributes_Rfc)
                    ' A document missing either RFC is skipped, even when the one it has would
                    ' match.
                    If String.IsNullOrEmpty(rfcRec) OrElse String.IsNullOrEmpty(rfcEm) Then
                        Continue For
                    End If
                    If rfc = rfcRec OrElse rfc = rfcEm Then
                        'Mover o copiar?
                        'Ejecutamos la accion indicada
                        If buscaSubCarpetas Then
                            MoveFile(xml.FullName, pathDestinoArchivos, System.IO.Path.GetFileName(xml.FullName), True)
                        Else
                            CopyFile(xml.FullName, pathDestinoArchivos, System.IO.Path.GetFileName(xml.FullName), True)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Throw New Exception(String.Format(My.Resources.LogicDocument_FindAndCopMovExc, ex.Message))
        End Try
    End Sub


    ''' <summary>
    ''' Copia y mueve (opcionalmente) todos los archvo xml que coinciden con el RFC y dentro del rango de fechas especificado
    ''' </summary>
    ''' <param name="rfc"></param>
    ''' <param name="pathFuenteArchivos"></param>
    ''' <param name="pathDestinoArchivos"></param>
    ''' <param name="buscaSubCarpetas"></param>
    ''' <param name="fInicial"></param>
    ''' <param name="fFinal"></param>
    ''' <remarks></remarks>
    Public Sub MoveOrCopyFilesByDateRange(rfc As String, pathFuenteArchivos As String, pathDestinoArchivos As String, buscaSubCarpetas As Boolean, fInicial As Date, fFinal As Date, filterDir As String)
        ' Same flow as MoveOrCopyMatchingFiles, with two differences in the file query. Only files
        ' whose creation time falls from fInicial up to but not including fFinal are taken.
        ' filterDir excludes only files sitting directly in a folder whose full path equals it, so
        ' files in that folder's subfolders are still processed.
        Try
            Dim arXmls As FileInfo()
            ' fFinal is an exclusive bound on the full timestamp. With fFinal at the midnight that
            ' starts day D, a file created at 23:59 the day before is included and one created at
            ' midnight on D is not. The Equals test is ordinal and case-sensitive, so filterDir
            ' must match DirectoryName's text exactly, without a trailing separator.
            arXmls = (From archivos In (New DirectoryInfo(pathFuenteArchivos)).GetFiles(My.Resources.LogicDocument_FindXmlFiles, SearchOption.AllDirectories) Where archivos.CreationTime >= fInicial AndAlso archivos.CreationTime < fFinal AndAlso Not archivos.DirectoryName.Equals(filterDir) Select archivos).ToArray()
            If arXmls IsNot Nothing AndAlso arXmls.Length > 0 Then
                For Each xml In arXmls
                    Dim sXml As String = Me.ReadFileText(xml.FullName)
                    If String.IsNullOrEmpty(sXml) Then
                        Continue For
                    End If
                    Dim xdoc As XmlDocument = New XmlDocument()
                    xdoc.LoadXml(sXml)
                    Dim rfcRec As String = Me.GetXmlAttributeValue(xdoc, My.Resources.Xml_Tags_Receiver, My.Resources.Xml_Attributes_Rfc)
                    Dim rfcEm As String = Me.GetXmlAttributeValue(xdoc, My.Resources.Xml_Tags_Issuer, My.Resources.Xml_Attributes_Rfc)
                    If String.IsNullOrEmpty(rfcRec) OrElse String.IsNullOrEmpty(rfcEm) Then
                        Continue For
                    End If
                    If rfc = rfcRec OrElse rfc = rfcEm Then
                        If buscaSubCarpetas Then
                            MoveFile(xml.FullName, pathDestinoArchivos, System.IO.Path.GetFileName(xml.FullName), True)
                        Else
                            CopyFile(xml.FullName, pathDestinoArchivos, System.IO.Path.GetFileName(xml.FullName), True)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Throw New Exception(String.Format(My.Resources.LogicDocument_FindAndCopMovExc, ex.Message))
        End Try
    End Sub


    ''' <summary>
    ''' Applies the same RFC test to the single file named by pathFuenteArchivos. Unlike the folder
    ''' scanners, it takes the PDF flag from action instead of forcing it to True. A missing path,
    ''' an empty file or a document without both RFCs returns without doing anything, while
    ''' malformed XML throws.
    ''' </summary>
    Public Sub MoveOrCopyFileIfMatch(rfc As String, pathFuenteArchivos As String, pathDestinoArchivos As String, buscaSubCarpetas As Boolean, action As Boolean)
        Try
            If System.IO.File.Exists(pathFuenteArchivos) Then
                Dim xmlFile As String = Me.ReadFileText(pathFuenteArchivos)
                If String.IsNullOrEmpty(xmlFile) Then
                    Exit Sub
                End If

                Dim xdoc As XmlDocument = New XmlDocument()
                xdoc.LoadXml(xmlFile)
                Dim rfcRec As String = Me.GetXmlAttributeValue(xdoc, My.Resources.Xml_Tags_Receiver, My.Resources.Xml_Attributes_Rfc)
                Dim rfcEm As String = Me.GetXmlAttributeValue(xdoc, My.Resources.Xml_Tags_Issuer, My.Resources.Xml_Attributes_Rfc)
                If String.IsNullOrEmpty(rfcRec) OrElse String.IsNullOrEmpty(rfcEm) Then
                    Exit Sub
                End If
                If rfc = rfcRec OrElse rfc = rfcEm Then
                    If buscaSubCarpetas Then
                        MoveFile(pathFuenteArchivos, pathDestinoArchivos, System.IO.Path.GetFileName(pathFuenteArchivos), action)
                    Else
                        CopyFile(pathFuenteArchivos, pathDestinoArchivos, System.IO.Path.GetFileName(pathFuenteArchivos), action)
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception(String.Format(My.Resources.LogicDocument_FindAndCopMovExc, ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Lee el contenido de un archivo y lo regresa como string
    ''' </summary>
    ''' <param name="path"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReadFileText(path As String) As String
        ' Returns String.Empty for an empty path, a missing file or a zero-byte file instead of
        ' throwing, and every caller here treats that empty result as a file to skip. StreamReader
        ' is opened as UTF-8 but still honours a byte order mark, so a UTF-16 file that starts
        ' with a BOM is read correctly.
        Try
            Dim content As String = String.Empty
            If (String.IsNullOrEmpty(path)) Then
                Return content
            End If
            If (System.IO.File.Exists(path)) Then
                Using sr As StreamReader = New StreamReader(path, Text.Encoding.UTF8)
                    content = sr.ReadToEnd()
                End Using
            End If
            Return content
        Catch ex As Exception
            Throw New Exception(String.Format(My.Resources.LogicDocument_GetXmlExc, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Limpia el contenido de un xml reemplazando sus tags y quitando lo que coincide con la expresión regular.
    ''' </summary>
    ''' <param name="xmlVal"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SanitizeInput(xmlVal As String) As Object
        ' Null or empty input returns String.Empty. The declared return type is Object, but every
        ' path returns a String.
        Try
            If String.IsNullOrEmpty(xmlVal) Then
                Return String.Empty
            End If
            ' Replacements run left to right, each on the output of the one before. The TagCfdi,
            ' TagCfdiCtipoSolDev and TagCfdi4 strings are deleted, and each listed tag resource
            ' followed by Nonbreaking_Space is rewritten, mostly to the same tag followed by
            ' Blank_Space. Regex.Replace then deletes every match of the
            ' LogicDocument_CleanString_ReplaceClean pattern from the final text. Because later
            ' calls see earlier results, reordering or inserting a step can change the output.
            Dim xmlVolid As String = Regex.Replace(xmlVal.Replace(My.Resources.LogicDocument_CleanString_TagCfdi, String.Empty).Replace(My.Resources.LogicDocument_CleanString_TagCfdiCtipoSolDev, String.Empty).Replace(My.Resources.Xml_Tags_Issuer + My.Resources.Nonbreaking_Space, My.Resources.Xml_Tags_Issuer & My.Resources.Blank_Space).Replace(My.Resources.Xml_Tags_Receiver + My.Resources.Nonbreaking_Space, My.Resources.Xml_Tags_Receiver & My.Resources.Blank_Space).Replace(My.Resources.Xml_Tags_Concept + My.Resources.Nonbreaking_Space, My.Resources.Xml_Tags_Concept & My.Resources.Blank_Space).Replace(My.Resources.Xml_Tags_IssuerLocal + My.Resources.Nonbreaking_Space, My.Resources.Xml_Tags_IssuerLocal & My.Resources.Blank_Space).Replace(My.Resources.Xml_Tags_ReceiverLocal + My.Resources.Nonbreaking_Space, My.Resources.Xml_Tags_ReceiverLocal & My.Resources.Blank_Space).Replace(My.Resources.Xml_Tags_Tax1 + My.Resources.Nonbreaking_Space, My.Resources.Xml_Tags_Tax1 & My.Resources.Blank_Space).Replace(My.Resources.Xml_Tags_Tax2 + My.Resources.Nonbreaking_Space, My.Resources.Xml_Tags_Tax2 & My.Resources.Blank_Space).Replace(My.Resources.Xml_Tags_Stamp + My.Resources.Nonbreaking_Space, My.Resources.Xml_Tags_Stamp & My.Resources.Blank_Space).Replace(My.Resources.Xml_Tags_Smp1 + My.Resources.Nonbreaking_Space, My.Resources.Xml_Tags_Smp1 & My.Resources.Blank_Space).Replace(My.Resources.Xml_Tags_Certificate + My.Resources.Nonbreaking_Space, My.Resources.Xml_Tags_Certificate & My.Resources.Blank_Space).Replace(My.Resources.Xml_Tags_Cert2 + My.Resources.Nonbreaking_Space, My.Resources.Xml_Tags_Cert2) _
                        .Replace(My.Resources.Xml_Tags_Cert3 + My.Resources.Nonbreaking_Space, My.Resources.Xml_Tags_Cert3 & My.Resources.Blank_Space).Replace(My.Resources.Xml_Tags_Timbre + My.Resources.Nonbreaking_Space, My.Resources.Xml_Tags_Timbre & My.Resources.Blank_Space).Replace(My.Resources.Xml_Tags_Schema + My.Resources.Nonbreaking_Space, My.Resources.Xml_Tags_Schema).Replace(My.Resources.Xml_Tags_RelationTags + My.Resources.Nonbreaking_Space, My.Resources.Xml_Tags_RelationTags & My.Resources.Blank_Space).Replace(My.Resources.Xml_Tags_Retentions + My.Resources.Nonbreaking_Space, My.Resources.Xml_Tags_Retentions & My.Resources.Blank_Space).Replace(My.Resources.Xml_Tags_Retention, My.Resources.Xml_Tags_Retention).Replace(My.Resources.Xml_Tags_Retention1 + My.Resources.Nonbreaking_Space, My.Resources.Xml_Tags_Retention1 & My.Resources.Blank_Space).Replace(My.Resources.LogicDocument_CleanString_TagCfdi4, String.Empty).Replace(My.Resources.LogicDocument_CleanString_TagDoc, My.Resources.LogicDocument_CleanString_TagDoc).Replace(My.Resources.Xml_Tags_GeneralInfoTags + My.Resources.Nonbreaking_Space, My.Resources.Xml_Tags_GeneralInfoTags & My.Resources.Blank_Space).Replace(My.Resources.Xml_Tags_CfdiRelRelatedDoc + My.Resources.Nonbreaking_Space, My.Resources.Xml_Tags_CfdiRelRelatedDoc & My.Resources.Blank_Space).Replace(My.Resources.Xml_Tags_Receiver40 + My.Resources.Nonbreaking_Space, My.Resources.Xml_Tags_Receiver40 & My.Resources.Blank_Space).Replace(My.Resources.Xml_Tags_Receiver40 & My.Resources.Nonbreaking_Space, My.Resources.Xml_Tags_ReceiverLocal & My.Resources.Blank_Space).Replace(My.Resources.Xml_Tags_Concept + My.Resources.Nonbreaking_Space, My.Resources.Xml_Tags_IssuerLocal & My.Resources.Blank_Space).Replace(My.Resources.Xml_Tags_Tax40 + My.Resources.Nonbreaking_Space, My.Resources.Xml_Tags_Tax1 & My.Resources.Blank_Space).Replace(My.Resources.Xml_Tags_Issuer40 + My.Resources.Nonbreaking_Space, My.Resources.Xml_Tags_Issuer40 & My.Resources.Blank_Space).Replace(My.Resources.Xml_Tags_TaxLocalComp40 + My.Resources.Nonbreaking_Space, String.Empty), My.Resources.LogicDocument_CleanString_ReplaceClean, String.Empty, RegexOptions.Compiled)
            Return xmlVolid
        Catch ex As Exception
            Throw New Exception(String.Format(My.Resources.LogicDocument_CleanString_Exc, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Obtiene el valor de un atributo de un elemento y lo regresa como string
    ''' </summary>
    ''' <param name="_xml"></param>
    ''' <param name="xTag"></param>
    ''' <param name="xAtt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetXmlAttributeValue(_xml As XmlDocument, xTag As String, xAtt As String) As String
        ' A null document, or an empty tag or attribute name, yields String.Empty rather than an
        ' error.
        Try
            Dim val As String = String.Empty
            If _xml Is Nothing Then
                Return val
            End If
            If String.IsNullOrEmpty(xTag) OrElse String.IsNullOrEmpty(xAtt) Then
                Return val
            End If
            ' The element is first looked up by the name built from the
            ' LogicDocument_obtenerAttrValue_XpathFormat format, and the bare tag name is tried
            ' only when that finds nothing. GetElementsByTagName matches the name as written in
            ' the document, so this two-step lookup lets one call find the element in either
            ' written form.
            Dim elist As XmlNodeList = _xml.GetElementsByTagName(String.Format(My.Resources.LogicDocument_obtenerAttrValue_XpathFormat, xTag))
            If elist Is Nothing OrElse elist.Count <= 0 Then
                elist = _xml.GetElementsByTagName(xTag)
            End If
            ' Only the first element found is read, and later elements with the same name are
            ' ignored. An element with no attributes yields String.Empty.
            If elist Is Nothing OrElse elist.Count <= 0 OrElse elist.Item(0).Attributes Is Nothing OrElse elist.Item(0).Attributes.Count <= 0 Then
                Return val
            Else
                For Each attr As XmlAttribute In elist.Item(0).Attributes
                    ' Attribute names are compared ignoring letter case, so an attribute whose
                    ' name differs from xAtt only in case still matches. When no attribute
                    ' matches, the result stays String.Empty.
                    If String.Compare(xAtt, attr.Name, True) = 0 Then
                        val = attr.Value
                    End If
                Next
                Return val
            End If
        Catch ex As System.Exception
            Throw New Exception(String.Format(My.Resources.LogicDocument_obtenerAttrValue_Exc, ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' Copia un archivo (y opcionalmente su pdf) a una ruta destino, si existe lo sobreescribe
    ''' </summary>
    ''' <param name="pathOrigen"></param>
    ''' <param name="pathDestino"></param>
    ''' <param name="fileName"></param>
    ''' <param name="copyPdf"></param>
    ''' <remarks></remarks>
    Public Sub CopyFile(pathOrigen As String, pathDestino As String, fileName As String, copyPdf As Boolean)
        ' Does nothing when pathDestino is empty or the source file does not exist. The
        ' destination folder is created when missing, along with any missing parent folders.
        Try
            If Not String.IsNullOrEmpty(pathDestino) AndAlso System.IO.File.Exists(pathOrigen) Then
                Dim fSource As FileInfo = New FileInfo(pathOrigen)
                If Not System.IO.Directory.Exists(pathDestino) Then
                    System.IO.Directory.CreateDirectory(pathDestino)
                End If
                Dim fDestination As String = System.IO.Path.Combine(pathDestino, fileName)
                Dim fSourcePdf As String = String.Empty
                Dim fDestinationPdf As String = String.Empty
                If copyPdf Then
                    ' The PDF paths come from String.Replace on the whole path, so every
                    ' occurrence of the Xml_ext text is swapped, including any in folder names,
                    ' and the match is case-sensitive. The PDF is copied only when that derived
                    ' source path exists, so an XML without a PDF is still copied.
                    fSourcePdf = pathOrigen.Replace(My.Resources.Xml_ext, My.Resources.Pdf_ext)
                    fDestinationPdf = System.IO.Path.Combine(pathDestino, fileName.Replace(My.Resources.Xml_ext, My.Resources.Pdf_ext))
                End If
                'Revisamos que no sea el mismo archivo
                If String.Compare(pathOrigen, fDestination, True) <> 0 Then
                    ' Reached only when the destination path text differs from the source,
                    ' ignoring case. Without that check, the delete below would remove the source
                    ' itself before the copy.
                    If File.Exists(fDestination) Then
                        File.Delete(fDestination)
                    End If
                    ' File.Copy is called without its overwrite argument and throws if the target
                    ' exists, so any previous destination is deleted first. The effect is that an
                    ' existing file is replaced.
                    File.Copy(pathOrigen, fDestination)
                    ' The PDF step runs after the XML copy. If it fails, the thrown exception
                    ' leaves the XML copy in place.
                    If copyPdf AndAlso File.Exists(fSourcePdf) Then
                        If File.Exists(fDestinationPdf) Then
                            File.Delete(fDestinationPdf)
                        End If
                        File.Copy(fSourcePdf, fDestinationPdf)
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception(String.Format(My.Resources.LogicDocument_CopiarArchivo, ex.Message))
        End Try
    End Sub


    ''' <summary>
    ''' Mueve un archivo (y opcionalmente su pdf) a una ruta destino, si existe lo sobreescribe
    ''' </summary>
    ''' <param name="pathOrigen"></param>
    ''' <param name="pathDestino"></param>
    ''' <param name="fileName"></param>
    ''' <param name="copyPdf"></param>
    ''' <remarks></remarks>
    Public Sub MoveFile(pathOrigen As String, pathDestino As String, fileName As String, copyPdf As Boolean)
        ' Mirrors CopyFile step for step but uses File.Move, so afterwards the source XML and its
        ' PDF are gone from pathOrigen. The same rules apply for an empty destination, a missing
        ' source and identical paths.
        Try
            If Not String.IsNullOrEmpty(pathDestino) AndAlso System.IO.File.Exists(pathOrigen) Then
                Dim fSource As FileInfo = New FileInfo(pathOrigen)
                If Not System.IO.Directory.Exists(pathDestino) Then
                    System.IO.Directory.CreateDirectory(pathDestino)
                End If
                Dim fDestination As String = System.IO.Path.Combine(pathDestino, fileName)
                Dim fSourcePdf As String = String.Empty
                Dim fDestinationPdf As String = String.Empty
                If copyPdf Then
                    fSourcePdf = pathOrigen.Replace(My.Resources.Xml_ext, My.Resources.Pdf_ext)
                    fDestinationPdf = System.IO.Path.Combine(pathDestino, fileName.Replace(My.Resources.Xml_ext, My.Resources.Pdf_ext))
                End If
                'Revisamos que no sea el mismo archivo
                If String.Compare(pathOrigen, fDestination, True) <> 0 Then
                    If File.Exists(fDestination) Then
                        File.Delete(fDestination)
                    End If
                    ' File.Move also fails when the target exists, which is why the delete above
                    ' is needed. The XML moves before the PDF, so a failure on the PDF leaves the
                    ' XML at the destination and the PDF still at the source.
                    File.Move(pathOrigen, fDestination)

                    If copyPdf AndAlso File.Exists(fSourcePdf) Then
                        If File.Exists(fDestinationPdf) Then
                            File.Delete(fDestinationPdf)
                        End If
                        File.Move(fSourcePdf, fDestinationPdf)
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception(String.Format(My.Resources.LogicDocument_CopiarArchivo, ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Elimina un archivo y su pdf
    ''' </summary>
    ''' <param name="path"></param>
    ''' <remarks></remarks>
    Public Sub DeleteFileWithBackup(path As String)
        ' Each of the two paths is deleted only if it exists. When path does not contain the
        ' Xml_ext text, newPath equals path and the second check finds it already gone. Any
        ' exception is caught and dropped, so the caller gets no report of a failed delete.
        Try
            If (Not String.IsNullOrEmpty(path)) Then
                Dim newPath As String = path.Replace(My.Resources.Xml_ext, My.Resources.Pdf_ext)
                If (System.IO.File.Exists(path)) Then
                    File.Delete(path)
                End If
                If (System.IO.File.Exists(newPath)) Then
                    File.Delete(newPath)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Busca y copia o mueve un archvo xml 
    ''' </summary>
    ''' <param name="rfc"></param>
    ''' <param name="pathFuenteArchivos"></param>
    ''' <param name="pathDestinoArchivos"></param>
    ''' <param name="buscaSubCarpetas"></param>
    ''' <remarks></remarks>
    Public Sub ProcessDirectories(rfc() As String, pathFuenteArchivos As String, pathDestinoArchivos As String, buscaSubCarpetas As Boolean, ByVal filterDir As String)
        Try
            ' Directory.GetDirectories throws if pathFuenteArchivos is missing, and that reaches
            ' the caller as the wrapped LogicDocument_FrmFoldersXml exception.
            Dim directories As String() = Directory.GetDirectories(pathFuenteArchivos)
            Dim arXmls As FileInfo()
            For Each d In directories
                ' The XmlRegEx resource is used as a GetDirectories wildcard pattern, not as a
                ' regular expression, and the result never includes d itself. Files directly in
                ' pathFuenteArchivos or directly in one of its immediate subfolders are therefore
                ' never read. Other files are read only when some folder between them and d
                ' matches the pattern.
                Dim folders As String() = Directory.GetDirectories(d, My.Resources.XmlRegEx, SearchOption.AllDirectories)
                For Each f In folders
                    ' filterDir is applied twice: here to the matching folder's path, and again
                    ' below to each file's folder, both as substring tests.
                    If Not f.Contains(filterDir) Then
                        ' Each matching folder is searched with AllDirectories, so a matching
                        ' folder nested inside another matching folder has its files listed twice.
                        ' In move mode the second pass finds the file gone, ReadFileText returns
                        ' String.Empty and the file is skipped. In copy mode the file is copied
                        ' again over the first copy.
                        arXmls = (From archivos In (New DirectoryInfo(f)).GetFiles(My.Resources.LogicDocument_FindXmlFiles, SearchOption.AllDirectories) Where Not archivos.DirectoryName.Contains(filterDir) Select archivos).ToArray()
                        If arXmls IsNot Nothing AndAlso arXmls.Length > 0 Then
                            For Each xml In arXmls
                                Dim sXml As String = Me.ReadFileText(xml.FullName)
                                If String.IsNullOrEmpty(sXml) Then
                                    Continue For
                                End If
                                Dim xdoc As XmlDocument = New XmlDocument()
                                xdoc.LoadXml(sXml)
                                Dim rfcRec As String = Me.GetXmlAttributeValue(xdoc, My.Resources.Xml_Tags_Receiver, My.Resources.Xml_Attributes_Rfc)
                                Dim rfcEm As String = Me.GetXmlAttributeValue(xdoc, My.Resources.Xml_Tags_Issuer, My.Resources.Xml_Attributes_Rfc)
                                If String.IsNullOrEmpty(rfcRec) OrElse String.IsNullOrEmpty(rfcEm) Then
                                    Continue For
                                End If
                                ' Each value in rfc that equals the issuer or receiver gets its
                                ' own subfolder under pathDestinoArchivos, named after that value.
                                ' In copy mode, a file whose issuer and receiver are both listed
                                ' lands in both subfolders. In move mode, the first MoveFile takes
                                ' the file away and later iterations find no source, so it ends up
                                ' only in the first matching folder. Duplicate entries in rfc
                                ' repeat the same work.
                                For Each elem In rfc.Where(Function(it) it = rfcEm OrElse it = rfcRec)
                                    Dim fFolder As String = System.IO.Path.Combine(pathDestinoArchivos, elem)
                                    If Not System.IO.Directory.Exists(fFolder) Then
                                        System.IO.Directory.CreateDirectory(fFolder)
                                    End If
                                    If buscaSubCarpetas Then
                                        MoveFile(xml.FullName, fFolder, System.IO.Path.GetFileName(xml.FullName), True)
                                    Else
                                        CopyFile(xml.FullName, fFolder, System.IO.Path.GetFileName(xml.FullName), True)
                                    End If
                                Next
                            Next
                        End If
                    End If
                Next
            Next

        Catch ex As Exception
            Throw New Exception(String.Format(My.Resources.LogicDocument_FrmFoldersXml, ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Busca en forma recursiva los xml de una carpeta origen dentro del rango de fechas
    ''' </summary>
    ''' <param name="worker">Propiedad que se alimenta en el presentador con los datos obtenidos de esta segmento para que el presentador los pinte en la pantalla
    ''' correspondiente y enviar mensajes a la bitácara o de error</param>
    ''' <param name="path">Carpeta origen</param>
    ''' <param name="dateInit">Fecha inicial de expedición del archivo</param>
    ''' <param name="dateFinish">Fecha final de expedición del archivo</param>
    ''' <remarks></remarks>
    Public Sub ProcessDateRangeFolders(worker As LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack, path As String, dateInit As Date, dateFinish As Date)
        ' Walks the tree depth-first: each subfolder is fully handled by the recursive call before
        ' this folder's own XML files are listed. Deeper folders therefore report their files
        ' first.
        Try
            Dim dir As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(path)
            ' A missing path is not an error here; nothing is reported and the method returns.
            If dir.Exists Then
                Dim folders() As DirectoryInfo = dir.GetDirectories()
                Dim de As Integer = 0
                For Each d In folders
                    ' An error in one subfolder, including the wrapped exception rethrown by a
                    ' recursive call, is reported as an error event and the loop moves on. Only a
                    ' failure at the outermost call, such as being unable to list its folders,
                    ' reaches the caller as an exception.
                    Try
                        ' The progress message is sent before the counter advances, so the first
                        ' folder reports 0 out of folders.Count. A folder that fails does not
                        ' advance de, so the next folder reports the same number.
                        worker.FireEvent(New LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = My.Resources.LogicDocument_Directory_Search,
                                         .MssgGral = String.Format(My.Resources.LogicDocument_Directory_Search2, de, folders.Count, d.Name),
                                         .MssgDet = String.Empty})

                        Me.ProcessDateRangeFolders(worker, d.FullName, dateInit, dateFinish)
                        de += 1
                    Catch ex As Exception
                        worker.FireEvent(New LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = My.Resources.LogicDocument_Directory_Error, .MssgError = String.Format(My.Resources.LogicDocument_Directory_FileError, d.FullName, ex.Message)})
                    End Try
                Next

                worker.FireEvent(New LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = My.Resources.LogicDocument_Dcto_Files})
                ' Only this folder's own files are taken here, because the recursion already
                ' covered its subfolders. The range starts at dateInit and runs through the last
                ' second of dateFinish's day. For a dateFinish at any time on day D,
                ' AddDays(1).Date is the midnight that starts D+1, and AddSeconds(-1) gives
                ' 23:59:59 on D. Each creation time is turned into text with CStr and parsed back
                ' before the comparison.
                Dim filesList As FileInfo() = (From f1 In dir.GetFiles(My.Resources.LogicDocument_FindXmlFiles) Where Date.Parse(CStr(f1.CreationTime)) >= dateInit AndAlso Date.Parse(CStr(f1.CreationTime)) <= dateFinish.AddDays(1).Date.AddSeconds(-1)).ToArray()
                If (filesList IsNot Nothing AndAlso filesList.Count > 0) Then
                    ' Fired only when this folder has at least one file in range; the whole array
                    ' goes to the presenter in Obj.
                    worker.FireEvent(New LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = My.Resources.LogicDocument_FilesFind, .Obj = filesList})
                End If

            End If
        Catch ex As Exception
            Throw New Exception(String.Format(My.Resources.LogicDocument_ConsultaCarpeta, ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Both paths are resolved with GetFullPath, which collapses '..' segments, and the base gets
    ''' exactly one trailing separator before the prefix test. That separator stops a sibling folder
    ''' such as Err2 from passing as inside Err. It also means the base folder itself is not counted
    ''' as inside: a target of errFolder plus '.' resolves to errFolder and returns False. The test
    ''' ignores letter case.
    ''' </summary>
    Private Shared Function IsInsideFolder(baseFolder As String, target As String) As Boolean
        Dim fullBase As String = System.IO.Path.GetFullPath(baseFolder).TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
        Dim fullTarget As String = System.IO.Path.GetFullPath(target)
        Return fullTarget.StartsWith(fullBase, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Classifies a list of files that has already been collected against the accepted RFC values
    ''' and reports each result through worker events. The only file it writes is a copy of each
    ''' unmatched file into an error folder. The SearchEndAll event in Finally fires on every exit,
    ''' including when values is empty and no file is read, so the presenter can always rely on it
    ''' to mark the end.
    ''' </summary>
    Public Sub RunFileProcessing(worker As LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack, values As String(), files As List(Of FileInfo), pathFuenteArchivos As String)
        worker.FireEvent(New LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = My.Resources.LogicDocument_Dcto_Files})
        Try
            If (values IsNot Nothing AndAlso values.Count > 0) Then
                worker.FireEvent(New LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = My.Resources.LogicDocument_Directory_Search, .MssgGral = My.Resources.LogicDocument_PathIsVal, .MssgDet = String.Empty})
                Dim dictionary As Dictionary(Of String, List(Of FileInfo)) = New Dictionary(Of String, List(Of FileInfo))
                Dim de As Integer = 0
                For Each f In files
                    Try
                        ' Each file runs inside its own Try, so an unreadable or malformed file
                        ' produces an error event and processing continues with the next one. A
                        ' failing file does not advance de, so progress numbers for later files
                        ' fall behind by one for each failure.
                        Dim xml As String = Me.ReadFileText(f.FullName)
                        If Not String.IsNullOrEmpty(xml) Then
                            Dim xDoc As XmlDocument = New XmlDocument()
                            xDoc.LoadXml(xml)
                            Dim tagEmRec As String = Me.GetXmlAttributeValue(xDoc, My.Resources.Xml_Tags_Receiver, My.Resources.Xml_Attributes_Rfc)
                            Dim tagEm As String = Me.GetXmlAttributeValue(xDoc, My.Resources.Xml_Tags_Issuer, My.Resources.Xml_Attributes_Rfc)
                            ' Progress is reported as de + 1 of files.Count before the RFCs are
                            ' checked.
                            worker.FireEvent(New LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = My.Resources.LogicDocument_Directory_Search, .MssgGral = My.Resources.LogicDocument_Directory_ReadFile, .MssgDet = String.Format(My.Resources.LogicDocument_Directory_MssgGral, de + 1, files.Count)})
                            If Not String.IsNullOrEmpty(tagEmRec) AndAlso Not String.IsNullOrEmpty(tagEm) Then
                                ' aux holds every accepted value equal to the issuer or receiver
                                ' RFC. A document whose issuer and receiver are both accepted
                                ' yields two entries, and so two SearchEnd events below.
                                Dim aux As String() = values.Where(Function(it) it = tagEm OrElse it = tagEmRec).ToArray()
                                If aux Is Nothing OrElse aux.Count <= 0 Then
                                    ' An unmatched file is copied, without its PDF, to a subfolder
                                    ' named after its issuer RFC inside the
                                    ' LogicDocument_Directory_SearchErr folder under
                                    ' pathFuenteArchivos. The issuer value comes from the document
                                    ' text, so IsInsideFolder rejects any value that resolves
                                    ' outside that error folder or to the folder itself. Such a
                                    ' file is not copied but is still reported as an error.
                                    Dim errFolder As String = Path.Combine(pathFuenteArchivos, My.Resources.LogicDocument_Directory_SearchErr)
                                    Dim errTarget As String = Path.Combine(errFolder, tagEm)
                                    If IsInsideFolder(errFolder, errTarget) Then
                                        Me.CopyFile(f.FullName, errTarget, f.Name, False)
                                    End If
                                    de += 1
                                    worker.FireEvent(New LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = My.Resources.LogicDocument_Directory_Error, .MssgError = String.Format(My.Resources.LogicDocument_Directory_FileError, f.FullName, My.Resources.LogicDocument_Directory_FileError1)})
                                    Continue For
                                End If
                                ' Sends one SearchEnd event per matching value, with the value in
                                ' MssgGral and the FileInfo in Obj. The presenter receives the
                                ' same file once for each accepted RFC it matched.
                                For Each r As String In aux
                                    worker.FireEvent(New LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = My.Resources.LogicDocument_SearchEnd, .MssgGral = r, .Obj = f})
                                Next
                            End If
                        End If
                        ' Also reached for empty files and for documents missing either RFC; these
                        ' are counted but produce neither a match nor an error event.
                        de += 1
                    Catch ex As Exception
                        worker.FireEvent(New LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = My.Resources.LogicDocument_Directory_Error, .MssgError = String.Format(My.Resources.LogicDocument_Directory_FileError, f.FullName, ex.Message)})
                    End Try
                Next
            End If
        Catch ex As Exception
            ' A failure outside the per-file Try, for example files being Nothing while values is
            ' not empty, is shown to the user in a message box instead of being rethrown.
            MessageBox.Show(String.Format(My.Resources.LogicDocument_ConsultaCarpeta2, ex.Message), My.Resources.LogicDocument_MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Hand)
        Finally
            worker.FireEvent(New LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = My.Resources.LogicDocument_SearchEndAll})
        End Try
    End Sub
End Class
