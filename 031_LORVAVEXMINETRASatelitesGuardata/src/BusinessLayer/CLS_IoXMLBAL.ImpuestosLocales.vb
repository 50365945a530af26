' Reads local-tax data out of parsed CFDI comprobantes (versions 2.2, 3.2 and 3.3) and provides
' small file and calendar helpers for CLS_IoXMLBAL. The IsFactrua and IsValidaNet families decide
' whether a comprobante's issuer or receiver RFC belongs to a known company, using the class's
' CompanyList or a fresh CLS_ComConBAL load, then falling back to FacturakInfo.Rfc. The tax
' methods scan Complemento.Any for "implocal:ImpuestosLocales" elements and load a child element's
' XML into a DataSet, so each tax entry becomes a row whose attributes are columns. From those
' rows they either write ISH figures into a caller's CLS_gMaestraInfo or build retention and
' transfer record lists. Movexml files a processed XML into a dated or named output folder, and
' GetMonthName maps a date to a Spanish month name.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports System.IO

Namespace BusinessLayer
    Partial Public Class CLS_IoXMLBAL

        ''' <summary>
        ''' Returns True when the issuer RFC matches a known company. It checks the cached
        ''' CompanyList first, or loads companies through CLS_ComConBAL when that list is Nothing,
        ''' then tries FacturakInfo.Rfc. Both sides are trimmed, and String.Compare is
        ''' case-sensitive, so "ABC" and "abc" do not match.
        ''' </summary>
        Private Function IsFactrua(ByVal Comprobante As Facturak.EntityObjects.cfdv3_2.Comprobante) As Boolean
            Dim CompaniesCFDIBAL As New CLS_ComConBAL
            Dim FacturakCompanies As New List(Of CLS_CompConInfo)
            ' Reusing CompanyList avoids a data-layer load on every call when the class already
            ' holds the companies.
            FacturakCompanies = If(CompanyList IsNot Nothing, CompanyList, CompaniesCFDIBAL.GetEntityObjects())


            ' A Nothing list skips straight to the FacturakInfo check instead of failing.
            If FacturakCompanies IsNot Nothing Then
                For Each compania As CLS_CompConInfo In FacturakCompanies
                    If String.Compare(compania.RFC.Trim(), Comprobante.Emisor.rfc.Trim()) = 0 Then
                        Return True
                    End If
                Next
            End If


            ' Reached when no listed company matched or the list was Nothing. FacturakInfo must be
            ' set here, or reading its Rfc throws.
            If String.Compare(FacturakInfo.Rfc.Trim(), Comprobante.Emisor.rfc.Trim()) = 0 Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Same issuer test for 2.2 comprobantes. This variant always calls GetEntityObjects and
        ''' never reads CompanyList, so each call goes to the data layer.
        ''' </summary>
        Private Function IsFactrua2_2(ByVal Comprobante As Facturak.EntityObjects.cfdv2_2.Comprobante) As Boolean
            Dim CompaniesCFDIBAL As New CLS_ComConBAL
            Dim FacturakCompanies As New List(Of CLS_CompConInfo)
            FacturakCompanies = CompaniesCFDIBAL.GetEntityObjects()

            If FacturakCompanies IsNot Nothing Then
                For Each compania As CLS_CompConInfo In FacturakCompanies
                    If String.Compare(compania.RFC.Trim(), Comprobante.Emisor.rfc.Trim()) = 0 Then
                        Return True
                    End If
                Next
            End If

            If String.Compare(FacturakInfo.Rfc.Trim(), Comprobante.Emisor.rfc.Trim()) = 0 Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Same issuer test for 3.3 comprobantes. The 3.3 schema classes name the field Rfc rather
        ''' than rfc.
        ''' </summary>
        Private Function IsFactrua3_3(ByVal Comprobante As Facturak.EntityObjects.cfdv3_3.Comprobante) As Boolean
            Dim CompaniesCFDIBAL As New CLS_ComConBAL
            Dim FacturakCompanies As New List(Of CLS_CompConInfo)
            FacturakCompanies = If(CompanyList IsNot Nothing, CompanyList, CompaniesCFDIBAL.GetEntityObjects())


            If FacturakCompanies IsNot Nothing Then
                For Each compania As CLS_CompConInfo In FacturakCompanies
                    If String.Compare(compania.RFC.Trim(), Comprobante.Emisor.Rfc.Trim()) = 0 Then
                        Return True
                    End If
                Next
            End If

            If String.Compare(FacturakInfo.Rfc.Trim(), Comprobante.Emisor.Rfc.Trim()) = 0 Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Receiver-side counterpart of IsFactrua. It returns True when Receptor.rfc matches a
        ''' listed company or FacturakInfo.Rfc, with the same trimming, case-sensitive comparison
        ''' and CompanyList fallback.
        ''' </summary>
        Private Function IsValidaNet(ByVal Comprobante As Facturak.EntityObjects.cfdv3_2.Comprobante) As Boolean
            Dim CompaniesCFDIBAL As New CLS_ComConBAL
            Dim FacturakCompanies As New List(Of CLS_CompConInfo)
            FacturakCompanies = If(CompanyList IsNot Nothing, CompanyList, CompaniesCFDIBAL.GetEntityObjects())


            If FacturakCompanies IsNot Nothing Then
                For Each compania As CLS_CompConInfo In FacturakCompanies
                    If String.Compare(compania.RFC.Trim(), Comprobante.Receptor.rfc.Trim()) = 0 Then
                        Return True
                    End If
                Next
            End If

            If String.Compare(FacturakInfo.Rfc.Trim(), Comprobante.Receptor.rfc.Trim()) = 0 Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Receiver test for 2.2 comprobantes. Like IsFactrua2_2, it ignores CompanyList and loads
        ''' companies on every call.
        ''' </summary>
        Private Function IsValidaNet2_2(ByVal Comprobante As Facturak.EntityObjects.cfdv2_2.Comprobante) As Boolean
            Dim CompaniesCFDIBAL As New CLS_ComConBAL
            Dim FacturakCompanies As New List(Of CLS_CompConInfo)
            FacturakCompanies = CompaniesCFDIBAL.GetEntityObjects()

            If FacturakCompanies IsNot Nothing Then
                For Each compania As CLS_CompConInfo In FacturakCompanies
                    If String.Compare(compania.RFC.Trim(), Comprobante.Receptor.rfc.Trim()) = 0 Then
                        Return True
                    End If
                Next
            End If

            If String.Compare(FacturakInfo.Rfc.Trim(), Comprobante.Receptor.rfc.Trim()) = 0 Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Receiver test for 3.3 comprobantes, using the Rfc property casing of the 3.3 schema.
        ''' </summary>
        Private Function IsValidaNet3_3(ByVal Comprobante As Facturak.EntityObjects.cfdv3_3.Comprobante) As Boolean
            Dim CompaniesCFDIBAL As New CLS_ComConBAL
            Dim FacturakCompanies As New List(Of CLS_CompConInfo)
            FacturakCompanies = If(CompanyList IsNot Nothing, CompanyList, CompaniesCFDIBAL.GetEntityObjects())


            If FacturakCompanies IsNot Nothing Then
                For Each compania As CLS_CompConInfo In FacturakCompanies
                    If String.Compare(compania.RFC.Trim(), Comprobante.Receptor.Rfc.Trim()) = 0 Then
                        Return True
                    End If
                Next
            End If

            If String.Compare(FacturakInfo.Rfc.Trim(), Comprobante.Receptor.Rfc.Trim()) = 0 Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Writes the hotel-lodging tax (ISH) rate and amount from a 3.2 comprobante into
        ''' gMaestraInfo. When several matching rows exist, the last one read overwrites the earlier
        ''' ones; when none match, the fields keep whatever values they had.
        ''' </summary>
        Public Sub SetImpuestoISH(ByRef gMaestraInfo As CLS_gMaestraInfo, ByVal Comprobante As Facturak.EntityObjects.cfdv3_2.Comprobante)
            Dim complemtnoCount As Integer = Comprobante.Complemento.Any.Count

            ' The loop body does not use i, so every pass repeats the same scan and assignments,
            ' and the result matches a single pass.
            For i As Integer = 0 To complemtnoCount
                For Each item In Comprobante.Complemento.Any
                    ' The element is found by its qualified name with the "implocal" prefix. The
                    ' same element under another prefix is not recognised.
                    If item.Name = "implocal:ImpuestosLocales" Then
                        If item.GetElementsByTagName("implocal:TrasladosLocales").Count > 0 Then
                            ' Only the first TrasladosLocales element is read in the 3.2 version.
                            ' Any further ones are ignored.
                            Dim innerXML As Xml.XmlNode = item.GetElementsByTagName("implocal:TrasladosLocales").Item(0)
                            ' Wrapping OuterXml in an XmlTextReader lets DataSet.ReadXml infer a
                            ' table from the fragment. The element's attributes, such as
                            ' ImpLocTrasladado, TasadeTraslado and Importe, become columns of
                            ' Tables(0).
                            Dim XMLReader As Xml.XmlTextReader = New Xml.XmlTextReader(innerXML.OuterXml, Xml.XmlNodeType.Element, Nothing)

                            Dim dset As DataSet = New DataSet
                            dset.ReadXml(XMLReader)
                            Dim listadoComp As DataTable = dset.Tables(0)
                            For Each row As DataRow In listadoComp.Rows
                                ' The tax may appear as its code or its full name. ToUpper makes
                                ' the match case-insensitive, so "ish" and "Impuesto sobre
                                ' hospedaje" both count.
                                If row("ImpLocTrasladado").ToString().ToUpper() = "ISH" OrElse row("ImpLocTrasladado").ToString().ToUpper() = "IMPUESTO SOBRE HOSPEDAJE" Then
                                    ' The inferred columns hold text, so CType parses it into a
                                    ' Double. A non-numeric value or a missing column throws, and
                                    ' the exception is not caught here.
                                    gMaestraInfo.ISHPorcentaje = CType(row("TasadeTraslado"), Double)
                                    gMaestraInfo.ISHImporte = CType(row("Importe"), Double)

                                End If
                            Next
                        End If
                    End If

                Next
            Next
        End Sub

        ''' <summary>
        ''' 3.3 overload of SetImpuestoISH. Unlike the 3.2 version, it reads every TrasladosLocales
        ''' element, so an ISH row in any of them is picked up, with the last match winning.
        ''' </summary>
        Public Sub SetImpuestoISH(ByRef gMaestraInfo As CLS_gMaestraInfo, ByVal Comprobante As Facturak.EntityObjects.cfdv3_3.Comprobante)
            Dim complemtnoCount As Integer = Comprobante.Complemento.Any.Count

            For i As Integer = 0 To complemtnoCount
                For Each item In Comprobante.Complemento.Any
                    If item.Name = "implocal:ImpuestosLocales" Then
                        If item.GetElementsByTagName("implocal:TrasladosLocales").Count > 0 Then
                            ' cont is the last valid index. For example, two matching elements
                            ' give cont = 1, and the loop visits items 0 and 1.
                            Dim cont As Integer = item.GetElementsByTagName("implocal:TrasladosLocales").Count - 1
                            For iItem As Integer = 0 To cont
                                Dim innerXML As Xml.XmlNode = item.GetElementsByTagName("implocal:TrasladosLocales").Item(iItem)
                                Dim XMLReader As Xml.XmlTextReader = New Xml.XmlTextReader(innerXML.OuterXml, Xml.XmlNodeType.Element, Nothing)

                                Dim dset As DataSet = New DataSet
                                dset.ReadXml(XMLReader)
                                Dim listadoComp As DataTable = dset.Tables(0)
                                For Each row As DataRow In listadoComp.Rows
                                    If row("ImpLocTrasladado").ToString().ToUpper() = "ISH" OrElse row("ImpLocTrasladado").ToString().ToUpper() = "IMPUESTO SOBRE HOSPEDAJE" Then
                                        gMaestraInfo.ISHPorcentaje = CType(row("TasadeTraslado"), Double)
                                        gMaestraInfo.ISHImporte = CType(row("Importe"), Double)
                                    End If
                                Next
                            Next
                        End If
                    End If
                Next
            Next
        End Sub


        ''' <summary>
        ''' Builds one CLS_gRetencionesInfo per "ISN" row in the first RetencionesLocales element of
        ''' each ImpuestosLocales complement. The result is an empty list when none are found.
        ''' </summary>
        Public Function GetRetencionesLocales33(ByVal IdComprobante As Integer, ByVal Comprobante As Facturak.EntityObjects.cfdv3_3.Comprobante) As List(Of CLS_gRetencionesInfo)
            Try

                Dim RetencionesLocales As New List(Of CLS_gRetencionesInfo)
                For Each item In Comprobante.Complemento.Any
                    If item.Name = "implocal:ImpuestosLocales" Then
                        If item.GetElementsByTagName("implocal:RetencionesLocales").Count > 0 Then
                            Dim innerXML As Xml.XmlNode = item.GetElementsByTagName("implocal:RetencionesLocales").Item(0)
                            Dim XMLReader As Xml.XmlTextReader = New Xml.XmlTextReader(innerXML.OuterXml, Xml.XmlNodeType.Element, Nothing)

                            Dim dset As DataSet = New DataSet
                            dset.ReadXml(XMLReader)
                            Dim listadoComp As DataTable = dset.Tables(0)
                            For Each row As DataRow In listadoComp.Rows
                                ' Unlike the transfer methods, this match is exact and
                                ' case-sensitive, with no ToUpper. A row holding "isn" is skipped.
                                Select Case row("ImpLocRetenido").ToString()
                                    Case "ISN"

                                        Dim RetencionInfo As New CLS_gRetencionesInfo
                                        ' Id 0 marks a record that is not yet stored, while
                                        ' IdComprobante links it to the caller's comprobante.
                                        RetencionInfo.Id = 0
                                        RetencionInfo.IdComprobante = IdComprobante
                                        RetencionInfo.impuesto = "ISN"
                                        ' The Importe text is converted to Decimal. A missing
                                        ' column or unparsable value throws, and the Catch below
                                        ' wraps the error.
                                        RetencionInfo.importe = CType(row("Importe"), Decimal)

                                        RetencionesLocales.Add(RetencionInfo)
                                    Case Else
                                End Select
                            Next
                        End If
                    End If
                Next

                Return RetencionesLocales
            Catch ex As Exception
                ' Any failure, including a Nothing Complemento, is rethrown as a plain Exception
                ' whose message is prefixed with the method name. Only the original message is
                ' carried over; the original exception object is not attached.
                Throw New Exception(String.Format("GetRetencionesLocales33: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Collects sanitation-duty (DERSAN) transfers from every TrasladosLocales element of every
        ''' ImpuestosLocales complement in a 3.3 comprobante. Each matching row yields one record.
        ''' </summary>
        Public Function GetTrasladosLocales33(ByVal IdComprobante As Integer, ByVal Comprobante As Facturak.EntityObjects.cfdv3_3.Comprobante) As List(Of CLS_gTrasladosInfo)
            Try

                Dim TrasladosLocales As New List(Of CLS_gTrasladosInfo)
                For Each item In Comprobante.Complemento.Any
                    If item.Name = "implocal:ImpuestosLocales" Then
                        If item.GetElementsByTagName("implocal:TrasladosLocales").Count > 0 Then
                            Dim cont As Integer = item.GetElementsByTagName("implocal:TrasladosLocales").Count - 1
                            For i As Integer = 0 To cont


                                Dim innerXML As Xml.XmlNode = item.GetElementsByTagName("implocal:TrasladosLocales").Item(i)
                                Dim XMLReader As Xml.XmlTextReader = New Xml.XmlTextReader(innerXML.OuterXml, Xml.XmlNodeType.Element, Nothing)

                                Dim dset As DataSet = New DataSet
                                dset.ReadXml(XMLReader)
                                ' An element with nothing ReadXml can turn into a table is
                                ' skipped, rather than failing on Tables(0).
                                If (dset.Tables IsNot Nothing AndAlso dset.Tables.Count > 0) Then
                                    Dim listadoComp As DataTable = dset.Tables(0)
                                    For Each row As DataRow In listadoComp.Rows
                                        Select Case row("ImpLocTrasladado").ToString().ToUpper()
                                            ' Both the code and the full name are accepted,
                                            ' case-insensitively. The stored impuesto is always
                                            ' normalised to "DERSAN".
                                            Case "DERSAN", "DERECHO DE SANEAMIENTO"

                                                Dim TrasladoInfo As New CLS_gTrasladosInfo
                                                TrasladoInfo.Id = 0
                                                TrasladoInfo.IdComprobante = IdComprobante
                                                TrasladoInfo.impuesto = "DERSAN"
                                                ' When Importe is absent or null, the record is
                                                ' still added, with importe left at its default
                                                ' value.
                                                If (listadoComp.Columns.Contains("Importe") AndAlso Not IsDBNull(row("Importe"))) Then
                                                    TrasladoInfo.importe = CType(row("Importe"), Decimal)
                                                End If
                                                TrasladosLocales.Add(TrasladoInfo)
                                            Case Else
                                        End Select
                                    Next
                                End If

                            Next

                        End If
                    End If
                Next

                Return TrasladosLocales
            Catch ex As Exception
                Throw New Exception(String.Format("GetTrasladosLocales33: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' 3.2 counterpart of GetTrasladosLocales33 with the same element loop and DERSAN matching.
        ''' It has no guard on the table count or on Importe, so an empty element, a missing column
        ''' or a null amount throws and is reported through the wrapped exception.
        ''' </summary>
        Public Function GetTrasladosLocales32(ByVal IdComprobante As Integer, ByVal Comprobante As Facturak.EntityObjects.cfdv3_2.Comprobante) As List(Of CLS_gTrasladosInfo)
            Try

                Dim TrasladosLocales As New List(Of CLS_gTrasladosInfo)
                For Each item In Comprobante.Complemento.Any
                    If item.Name = "implocal:ImpuestosLocales" Then
                        If item.GetElementsByTagName("implocal:TrasladosLocales").Count > 0 Then
                            Dim cont As Integer = item.GetElementsByTagName("implocal:TrasladosLocales").Count - 1
                            For i As Integer = 0 To cont


                                Dim innerXML As Xml.XmlNode = item.GetElementsByTagName("implocal:TrasladosLocales").Item(i)
                                Dim XMLReader As Xml.XmlTextReader = New Xml.XmlTextReader(innerXML.OuterXml, Xml.XmlNodeType.Element, Nothing)

                                Dim dset As DataSet = New DataSet
                                dset.ReadXml(XMLReader)
                                Dim listadoComp As DataTable = dset.Tables(0)
                                For Each row As DataRow In listadoComp.Rows
                                    Select Case row("ImpLocTrasladado").ToString().ToUpper()
                                        Case "DERSAN", "DERECHO DE SANEAMIENTO"

                                            Dim TrasladoInfo As New CLS_gTrasladosInfo
                                            TrasladoInfo.Id = 0
                                            TrasladoInfo.IdComprobante = IdComprobante
                                            TrasladoInfo.impuesto = "DERSAN"
                                            TrasladoInfo.importe = CType(row("Importe"), Decimal)

                                            TrasladosLocales.Add(TrasladoInfo)
                                        Case Else
                                    End Select
                                Next
                            Next

                        End If
                    End If
                Next

                Return TrasladosLocales
            Catch ex As Exception
                Throw New Exception(String.Format("GetTrasladosLocales32: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Moves the file into OutputDirectory\OutputSubDirectory. When no subdirectory is given,
        ''' it uses a folder named after today's date. The call does nothing if either path is empty
        ''' or the source file does not exist or already lies there.
        ''' </summary>
        Public Shared Sub Movexml(ByVal fullFileName As String, ByVal OutputDirectory As String, Optional ByVal OutputSubDirectory As String = "")
            Try
                If Not String.IsNullOrEmpty(OutputDirectory) AndAlso Not String.IsNullOrEmpty(fullFileName) Then
                    ' The file name is taken as the text after the last backslash, so fullFileName
                    ' is expected to use backslash separators.
                    Dim strFileName As String = fullFileName.Split("\"c).Last()
                    Dim strfolder As String

                    ' OutputSubDirectory must not be Nothing, because Trim is called on it.
                    ' Whitespace-only values count as empty.
                    If OutputSubDirectory.Trim() = String.Empty Then
                        ' The placeholders are ordered year, month, day, giving "_yyyyMMdd". Month
                        ' and day are padded to two digits, so day 5 becomes "05".
                        strfolder = Path.Combine(OutputDirectory, String.Format("_{2}{1}{0}", Now.Day.ToString.PadLeft(2, "0"c), Now.Month.ToString.PadLeft(2, "0"c), Now.Year))
                    Else
                        strfolder = Path.Combine(OutputDirectory, OutputSubDirectory)
                    End If

                    ' CreateDirectory also builds any missing parent folders, so OutputDirectory
                    ' itself need not exist beforehand.
                    If Not Directory.Exists(strfolder) Then
                        Directory.CreateDirectory(strfolder)
                    End If

                    Dim newFileName As String = Path.Combine(strfolder, strFileName)

                    ' Comparing full paths case-insensitively stops the file from being deleted
                    ' and then moved onto itself when it already sits in the target folder.
                    If File.Exists(fullFileName) AndAlso Not String.Equals(Path.GetFullPath(fullFileName), Path.GetFullPath(newFileName), StringComparison.OrdinalIgnoreCase) Then
                        If (File.Exists(newFileName)) Then
                            ' File.Move fails when the destination exists, so an earlier file with
                            ' the same name is removed first and replaced.
                            File.Delete(newFileName)
                        End If

                        File.Move(fullFileName, newFileName)
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' Returns the Spanish month name for the date's month. DateTime.Month is always 1 to 12,
        ''' so the Case Else branch returning Nothing is never reached.
        ''' </summary>
        Public Function GetMonthName(ByVal FechaPago As DateTime) As String
            Select Case FechaPago.Month
                Case 1
                    Return "Enero"
                Case 2
                    Return "Febrero"
                Case 3
                    Return "Marzo"
                Case 4
                    Return "Abril"
                Case 5
                    Return "Mayo"
                Case 6
                    Return "Junio"
                Case 7
                    Return "Julio"
                Case 8
                    Return "Agosto"
                Case 9
                    Return "Septiembre"
                Case 10
                    Return "Octubre"
                Case 11
                    Return "Noviembre"
                Case 12
                    Return "Diciembre"
                Case Else
                    Return Nothing
            End Select
        End Function


    End Class
End Namespace
