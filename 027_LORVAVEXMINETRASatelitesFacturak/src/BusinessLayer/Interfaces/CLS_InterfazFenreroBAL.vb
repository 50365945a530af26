' Copies an invoice's XML and PDF files from the dated output folder to a folder under
' gSystemConfig.PrinterNameNotas, in a subfolder per order number when one is given. The series is
' looked up first, and nothing happens unless its BookId is positive. Series "ANT" splits a
' NumeroOrden containing "/" and copies both files into one subfolder per part, while other series
' use NumeroOrden whole. Every error is written to the console and rethrown as a new Exception
' holding only the formatted message.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Namespace BusinessLayer.Interfaces


    Public Class CLS_InterfazFenreroBAL
        Public Shared Sub SaveFiles_PDF_XML_Repository(GenericSQLOperation As EntityObjects.CLS_InterfaseGenericOperationInfo, ComprobanteInfo As CLS_ComprobanteInfo)
            Try

                Dim SerieBAL As New CLS_SerieBAL
                ' If the lookup gives Nothing, reading BookId below throws, and the catch turns
                ' that into a plain Exception.
                Dim SerieInfo As CLS_SerieInfo = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)

                ' A BookId of zero or less skips all copying without an error.
                If SerieInfo.BookId > 0 Then

                    Dim LastFileName As String
                    Dim LastFileSource As String
                    ' Source folder is the output directory, then a four-digit year, a two-digit
                    ' month and the untrimmed series. For example, year 2024, month 3 and series
                    ' "A" give "2024\03\A\" under the output directory.
                    Dim FileDirectory As String = String.Format("{0}{1}\{2}\{3}\", mod_path_(gSystemConfig.OutputDirectory), Format(Year(ComprobanteInfo.InvoiceDate), "0000"), Format(Month(ComprobanteInfo.InvoiceDate), "00"), SerieInfo.Serie)
                    ' The file name is the trimmed series followed by the folio number. For
                    ' example, series "A " and folio 125 give "A125", while the folder above keeps
                    ' "A " untrimmed.
                    LastFileName = String.Format("{0}{1}", SerieInfo.Serie.Trim(), ComprobanteInfo.FolioNumber)

                    ' Only the folder is checked here. A missing XML or PDF inside it shows up
                    ' later, when the copy fails.
                    If Not System.IO.Directory.Exists(FileDirectory) Then
                        Throw New Exception("Debe de generar archivos de salida PDF y XML")
                    End If

                    ' The order number and "\" are appended to this root with no separator of
                    ' their own. A root "C:\Notas" with order 77 gives "C:\Notas77\", so the
                    ' configured value needs a trailing backslash to get a subfolder.
                    Dim FileDirectorySource As String = gSystemConfig.PrinterNameNotas

                    ' Exact comparison against the series as stored, untrimmed.
                    If SerieInfo.Serie = "ANT" Then
                        If Not String.IsNullOrEmpty(GenericSQLOperation.NumeroOrden) Then
                            If GenericSQLOperation.NumeroOrden.Contains("/") Then
                                ' "100/200" gives the folders "100\" and "200\" under the root. A
                                ' trailing slash, as in "100/", adds an empty part, and that copy
                                ' goes straight into the root.
                                Dim VectorNoOrder As String() = Split(GenericSQLOperation.NumeroOrden, "/")
                                Dim i As Integer
                                For i = 0 To VectorNoOrder.Length - 1

                                    Dim NoOrder As String = VectorNoOrder(i)
                                    Dim FileDirectoryFinal As String = FileDirectorySource + NoOrder + "\"
                                    If Not System.IO.Directory.Exists(FileDirectoryFinal) Then
                                        System.IO.Directory.CreateDirectory(FileDirectoryFinal)
                                    End If

                                    Dim xmlFileName As String
                                    Dim pdfFileName As String

                                    ' Dir returns only the matching file name, or an empty name
                                    ' when no file matches, in which case the FileCopy that
                                    ' follows fails. The lookup runs again for every order part
                                    ' and gives the same name each time.
                                    xmlFileName = Dir(FileDirectory.Trim + LastFileName + ".xml", FileAttribute.Normal)
                                    pdfFileName = Dir(FileDirectory.Trim + LastFileName + ".pdf", FileAttribute.Normal)
                                    FileCopy(FileDirectory + xmlFileName, FileDirectoryFinal + xmlFileName)
                                    FileCopy(FileDirectory + pdfFileName, FileDirectoryFinal + pdfFileName)

                                Next
                            Else
                                ' A single order number without "/" gets one subfolder, created if
                                ' needed.
                                FileDirectorySource = FileDirectorySource + GenericSQLOperation.NumeroOrden + "\"
                                If Not System.IO.Directory.Exists(FileDirectorySource) Then
                                    System.IO.Directory.CreateDirectory(FileDirectorySource)
                                End If

                                Dim xmlFileName As String
                                Dim pdfFileName As String

                                xmlFileName = Dir(FileDirectory.Trim + LastFileName + ".xml", FileAttribute.Normal)
                                pdfFileName = Dir(FileDirectory.Trim + LastFileName + ".pdf", FileAttribute.Normal)
                                FileCopy(FileDirectory + xmlFileName, FileDirectorySource + xmlFileName)
                                FileCopy(FileDirectory + pdfFileName, FileDirectorySource + pdfFileName)
                            End If
                        Else
                            ' With no order number, both files are copied straight into the root
                            ' folder.
                            If Not System.IO.Directory.Exists(FileDirectorySource) Then
                                System.IO.Directory.CreateDirectory(FileDirectorySource)
                            End If

                            Dim xmlFileName As String
                            Dim pdfFileName As String

                            xmlFileName = Dir(FileDirectory.Trim + LastFileName + ".xml", FileAttribute.Normal)
                            pdfFileName = Dir(FileDirectory.Trim + LastFileName + ".pdf", FileAttribute.Normal)
                            FileCopy(FileDirectory + xmlFileName, FileDirectorySource + xmlFileName)
                            FileCopy(FileDirectory + pdfFileName, FileDirectorySource + pdfFileName)
                        End If

                    Else

                        ' For other series the order number is not split, so any "/" in it stays
                        ' part of the destination path.
                        If Not String.IsNullOrEmpty(GenericSQLOperation.NumeroOrden) Then
                            FileDirectorySource = FileDirectorySource + GenericSQLOperation.NumeroOrden + "\"
                        End If

                        If Not System.IO.Directory.Exists(FileDirectorySource) Then
                            System.IO.Directory.CreateDirectory(FileDirectorySource)
                        End If

                        Dim xmlFileName As String
                        Dim pdfFileName As String

                        xmlFileName = Dir(FileDirectory.Trim + LastFileName + ".xml", FileAttribute.Normal)
                        pdfFileName = Dir(FileDirectory.Trim + LastFileName + ".pdf", FileAttribute.Normal)
                        FileCopy(FileDirectory + xmlFileName, FileDirectorySource + xmlFileName)
                        FileCopy(FileDirectory + pdfFileName, FileDirectorySource + pdfFileName)

                    End If
                End If

            Catch ex As Exception
                ' The original exception type is not kept: callers get "Error " plus the first
                ' failure's message.
                Dim e As String = String.Format("Error {0}", ex.Message)
                Console.WriteLine(e)
                Throw New Exception(e)
            End Try
        End Sub

    End Class
End Namespace
