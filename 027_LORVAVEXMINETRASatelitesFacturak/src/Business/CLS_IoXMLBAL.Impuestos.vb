' Reads the tax sections of invoice XML files in three schema versions (2.2, 3.2 and 3.3) and
' turns each transferred tax (Traslados) and withheld tax (Retenciones) entry into an entity
' object tagged with the caller's invoice id. Each reader loads the file itself through its
' version's Comprobante.LoadFromFile, walks the entries in document order, maps a text name or
' numeric code to a tax name, and appends one info object per entry. A version-string dispatcher
' exists for withholdings only; callers pick the transfer reader by version themselves. No state
' is shared between the methods, so they can be called in any order.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Namespace Business
Partial Public Class CLS_IoXMLBAL

#Region "metodos/funciones carga de informacion de los archivos XML"

    Private d As List(Of CLS_CompConInfo)

#Region "Metodos de carga para las taxes y taxeRetentions"
    'Carga las Taxes y TaxeRetentions
    Public Shared Function ImpuestosTrasladosComprobante(ByVal gComprobanteInfo As CLS_gComprobanteInfo, ByVal FullFileName As String, ByVal Id As Integer) As List(Of CLS_gTrasladosInfo)
        Try

            Dim gTrasladosInfo As CLS_gTrasladosInfo = New CLS_gTrasladosInfo
            Dim gTrasladosInfoCollection As List(Of CLS_gTrasladosInfo) = New List(Of CLS_gTrasladosInfo)
            ' The file is parsed again on every call, so reading both transfers and withholdings
            ' for one invoice loads it twice.
            Dim comprobante As cfdv3_2.Comprobante = cfdv3_2.Comprobante.LoadFromFile(FullFileName)
            ' With zero Traslados the loop does not run and an empty list is returned; if
            ' Impuestos or Traslados is Nothing, the Count access throws and the Catch rethrows
            ' it.
            For index As Integer = 0 To comprobante.Impuestos.Traslados.Count - 1

                gTrasladosInfo = New CLS_gTrasladosInfo
                Dim imp As String = comprobante.Impuestos.Traslados(index).impuesto.ToString()
                Dim impuesto As Object

                impuesto = String.Empty

                ' Both the text names and the numeric codes are accepted, e.g. "002" and "IVA"
                ' both give "IVA"; any other value, including "001", leaves the empty string set
                ' above.
                Select Case imp
                    Case "IVA"
                        impuesto = "IVA"
                    Case "002"
                        impuesto = "IVA"
                    Case "IEPS"
                        impuesto = "IEPS"
                    Case "003"
                        impuesto = "IEPS"
                    Case "ISR"
                        impuesto = "ISR"
                End Select
                Dim importe As Decimal = comprobante.Impuestos.Traslados(index).importe
                ' importe is a Decimal, so its text is never empty and the Double.Parse branch is
                ' taken; e.g. 16.50 becomes "16.5", then 16.5 as Double, then 16.5 again through
                ' CDec on the next assignment.
                Dim Importes As Double = If(importe.ToString() <> String.Empty, Double.Parse(comprobante.Impuestos.Traslados(index).importe.ToString()), 0.0)

                gTrasladosInfo.IdComprobante = Id
                ' The 3.2 data read here carries no tax key or factor type, so both are set to
                ' empty strings rather than left as Nothing.
                gTrasladosInfo.Clave_Impuesto = String.Empty
                gTrasladosInfo.TipoFactor = String.Empty

                gTrasladosInfo.impuesto = CObj(impuesto)
                gTrasladosInfo.importe = CDec(Importes)
                ' The rate goes through its text form and CDec, which parses using the current
                ' culture.
                gTrasladosInfo.tasa = CDec(comprobante.Impuestos.Traslados(index).tasa.ToString())
                gTrasladosInfoCollection.Add(gTrasladosInfo)

                ' Clearing the local does not touch the object already added; the list keeps its
                ' own reference.
                gTrasladosInfo = Nothing
            Next
            Return gTrasladosInfoCollection
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Same steps as the 3.2 transfer reader, but against the 2.2 schema types, and likewise with
    ''' an empty tax key and factor type.
    ''' </summary>
    Public Shared Function ImpuestosTrasladosComprobante2_2(ByVal gComprobanteInfo As CLS_gComprobanteInfo, ByVal FullFileName As String, ByVal Id As Integer) As List(Of CLS_gTrasladosInfo)
        Try

            Dim gTrasladosInfo As CLS_gTrasladosInfo = New CLS_gTrasladosInfo
            Dim gTrasladosInfoCollection As List(Of CLS_gTrasladosInfo) = New List(Of CLS_gTrasladosInfo)
            Dim comprobante As cfdv2_2.Comprobante = cfdv2_2.Comprobante.LoadFromFile(FullFileName)
            For index As Integer = 0 To comprobante.Impuestos.Traslados.Count - 1

                gTrasladosInfo = New CLS_gTrasladosInfo
                Dim imp As String = comprobante.Impuestos.Traslados(index).impuesto.ToString()
                Dim impuesto As Object

                impuesto = String.Empty

                Select Case imp
                    Case "IVA"
                        impuesto = "IVA"
                    Case "002"
                        impuesto = "IVA"
                    Case "IEPS"
                        impuesto = "IEPS"
                    Case "003"
                        impuesto = "IEPS"
                    Case "ISR"
                        impuesto = "ISR"
                End Select
                Dim importe As Decimal = comprobante.Impuestos.Traslados(index).importe
                Dim Importes As Double = If(importe.ToString() <> String.Empty, Double.Parse(comprobante.Impuestos.Traslados(index).importe.ToString()), 0.0)

                gTrasladosInfo.IdComprobante = Id
                gTrasladosInfo.Clave_Impuesto = String.Empty
                gTrasladosInfo.TipoFactor = String.Empty

                gTrasladosInfo.impuesto = CObj(impuesto)
                gTrasladosInfo.importe = CDec(Importes)
                gTrasladosInfo.tasa = CDec(comprobante.Impuestos.Traslados(index).tasa.ToString())
                gTrasladosInfoCollection.Add(gTrasladosInfo)

                gTrasladosInfo = Nothing
            Next
            Return gTrasladosInfoCollection
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' The 3.3 reader differs from the older two: it fills Clave_Impuesto and TipoFactor from the
    ''' file and reads the rate from TasaOCuota.
    ''' </summary>
    Public Shared Function ImpuestosTrasladosComprobante3_3(ByVal gComprobanteInfo As CLS_gComprobanteInfo, ByVal FullFileName As String, ByVal Id As Integer) As List(Of CLS_gTrasladosInfo)
        Try

            Dim gTrasladosInfo As CLS_gTrasladosInfo = New CLS_gTrasladosInfo
            Dim gTrasladosInfoCollection As List(Of CLS_gTrasladosInfo) = New List(Of CLS_gTrasladosInfo)
            Dim comprobante As cfdv3_3.Comprobante = cfdv3_3.Comprobante.LoadFromFile(FullFileName)
            For index As Integer = 0 To comprobante.Impuestos.Traslados.Count - 1

                gTrasladosInfo = New CLS_gTrasladosInfo
                Dim imp As String = comprobante.Impuestos.Traslados(index).Impuesto.ToString()
                Dim impuesto As Object

                impuesto = String.Empty

                ' Only "002", "003" and "ISR" match here; the text names "IVA" and "IEPS" and the
                ' code "001" all give an empty tax name.
                Select Case imp
                    Case "002"
                        impuesto = "IVA"
                    Case "003"
                        impuesto = "IEPS"
                    Case "ISR"
                        impuesto = "ISR"
                End Select
                Dim importe As Decimal = comprobante.Impuestos.Traslados(index).Importe
                Dim Importes As Double = If(importe.ToString() <> String.Empty, Double.Parse(comprobante.Impuestos.Traslados(index).Importe.ToString()), 0.0)

                gTrasladosInfo.IdComprobante = Id
                ' The raw code is kept beside the mapped name, so an entry whose name came out
                ' empty can still be identified by its code.
                gTrasladosInfo.Clave_Impuesto = comprobante.Impuestos.Traslados(index).Impuesto.ToString()
                gTrasladosInfo.TipoFactor = comprobante.Impuestos.Traslados(index).TipoFactor.ToString()

                gTrasladosInfo.impuesto = CObj(impuesto)
                gTrasladosInfo.importe = CDec(Importes)
                ' TasaOCuota takes the place of the older tasa field and goes through the same
                ' string and CDec conversion.
                gTrasladosInfo.tasa = CDec(comprobante.Impuestos.Traslados(index).TasaOCuota.ToString())
                gTrasladosInfoCollection.Add(gTrasladosInfo)

                gTrasladosInfo = Nothing
            Next
            Return gTrasladosInfoCollection
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' The version is compared as an exact string: "2.2" and "3.2" go to their own readers, and any
    ''' other value, including "3.3", Nothing or an unlisted version, goes to the 3.3 reader.
    ''' </summary>
    Public Shared Function ImpuestosRetencionesComprobante(ByVal FullFileName As String, ByVal Id As Integer, ByVal version_comprobante As String) As List(Of CLS_gRetencionesInfo)
        If version_comprobante = "2.2" Then
            Return ImpuestosRetencionesComprobante2_2(Nothing, FullFileName, Id)
        ElseIf version_comprobante = "3.2" Then
            ' The cast to CLS_gComprobanteInfo picks the three-argument overload below, so the
            ' call does not resolve back to this version-string dispatcher.
            Return ImpuestosRetencionesComprobante(CType(Nothing, CLS_gComprobanteInfo), FullFileName, Id)
        Else
            Return ImpuestosRetencionesComprobante3_3(Nothing, FullFileName, Id)
        End If
    End Function

    ''' <summary>
    ''' Unlike the transfer readers, the withholding readers store no rate or factor type, and the
    ''' amount is parsed without the empty-text check.
    ''' </summary>
    Public Shared Function ImpuestosRetencionesComprobante(ByVal gComprobanteInfo As CLS_gComprobanteInfo, ByVal FullFileName As String, ByVal Id As Integer) As List(Of CLS_gRetencionesInfo)
        Try

            Dim gRetencionesInfo As CLS_gRetencionesInfo = New CLS_gRetencionesInfo
            Dim gRetencionesInfoCollection As List(Of CLS_gRetencionesInfo) = New List(Of CLS_gRetencionesInfo)
            Dim comprobante As cfdv3_2.Comprobante = cfdv3_2.Comprobante.LoadFromFile(FullFileName)
            For index As Integer = 0 To comprobante.Impuestos.Retenciones.Count - 1

                gRetencionesInfo = New CLS_gRetencionesInfo
                Dim imp As String = comprobante.Impuestos.Retenciones(index).impuesto.ToString()
                Dim impuesto As Object

                impuesto = String.Empty

                Select Case imp
                    Case "IVA"
                        impuesto = "IVA"
                    Case "002"
                        impuesto = "IVA"
                    Case "IEPS"
                        impuesto = "IEPS"
                    Case "003"
                        impuesto = "IEPS"
                    Case "ISR"
                        impuesto = "ISR"
                End Select

                ' The Decimal amount goes through text to Double and back through CDec; e.g.
                ' 1066.67 comes out as 1066.67.
                Dim Importes As Double = Double.Parse(comprobante.Impuestos.Retenciones(index).importe.ToString())
                gRetencionesInfo.IdComprobante = Id
                ' The 3.2 withholding entries give no tax key, so Clave_Impuesto is set to an
                ' empty string.
                gRetencionesInfo.Clave_Impuesto = String.Empty
                gRetencionesInfo.impuesto = CObj(impuesto)
                gRetencionesInfo.importe = CDec(Importes)
                gRetencionesInfoCollection.Add(gRetencionesInfo)

                ' Dropping the local reference leaves the object already added to the list
                ' unchanged.
                gRetencionesInfo = Nothing
            Next
            Return gRetencionesInfoCollection
        Catch ex As Exception

            Throw ex

        End Try
    End Function

    ''' <summary>
    ''' Same steps as the 3.2 withholding reader, but loading the file with the 2.2 schema types.
    ''' </summary>
    Public Shared Function ImpuestosRetencionesComprobante2_2(ByVal gComprobanteInfo As CLS_gComprobanteInfo, ByVal FullFileName As String, ByVal Id As Integer) As List(Of CLS_gRetencionesInfo)
        Try

            Dim gRetencionesInfo As CLS_gRetencionesInfo = New CLS_gRetencionesInfo
            Dim gRetencionesInfoCollection As List(Of CLS_gRetencionesInfo) = New List(Of CLS_gRetencionesInfo)
            Dim comprobante As cfdv2_2.Comprobante = cfdv2_2.Comprobante.LoadFromFile(FullFileName)
            ' As with the transfers, an empty Retenciones list yields an empty result, and a
            ' Nothing section makes the Count access throw.
            For index As Integer = 0 To comprobante.Impuestos.Retenciones.Count - 1

                gRetencionesInfo = New CLS_gRetencionesInfo
                Dim imp As String = comprobante.Impuestos.Retenciones(index).impuesto.ToString()
                Dim impuesto As Object

                impuesto = String.Empty

                Select Case imp
                    Case "IVA"
                        impuesto = "IVA"
                    Case "002"
                        impuesto = "IVA"
                    Case "IEPS"
                        impuesto = "IEPS"
                    Case "003"
                        impuesto = "IEPS"
                    Case "ISR"
                        impuesto = "ISR"
                End Select

                Dim Importes As Double = Double.Parse(comprobante.Impuestos.Retenciones(index).importe.ToString())
                gRetencionesInfo.IdComprobante = Id
                gRetencionesInfo.Clave_Impuesto = String.Empty
                gRetencionesInfo.impuesto = CObj(impuesto)
                gRetencionesInfo.importe = CDec(Importes)
                gRetencionesInfoCollection.Add(gRetencionesInfo)

                gRetencionesInfo = Nothing
            Next
            Return gRetencionesInfoCollection
        Catch ex As Exception

            Throw ex

        End Try
    End Function

    ''' <summary>
    ''' The 3.3 withholding reader is the only one that maps the code "001" and the only withholding
    ''' reader that keeps the raw code.
    ''' </summary>
    Public Shared Function ImpuestosRetencionesComprobante3_3(ByVal gComprobanteInfo As CLS_gComprobanteInfo, ByVal FullFileName As String, ByVal Id As Integer) As List(Of CLS_gRetencionesInfo)
        Try

            Dim gRetencionesInfo As CLS_gRetencionesInfo = New CLS_gRetencionesInfo
            Dim gRetencionesInfoCollection As List(Of CLS_gRetencionesInfo) = New List(Of CLS_gRetencionesInfo)
            Dim comprobante As cfdv3_3.Comprobante = cfdv3_3.Comprobante.LoadFromFile(FullFileName)
            For index As Integer = 0 To comprobante.Impuestos.Retenciones.Count - 1

                gRetencionesInfo = New CLS_gRetencionesInfo
                Dim imp As String = comprobante.Impuestos.Retenciones(index).Impuesto.ToString()
                Dim impuesto As Object

                impuesto = String.Empty

                ' Only "001", "002", "003" and "ISR" match; anything else stores an empty name.
                Select Case imp
                    Case "001"
                        ' "001" counts as ISR for withholdings here, while the 3.3 transfer reader
                        ' leaves "001" unnamed.
                        impuesto = "ISR"
                    Case "002"
                        impuesto = "IVA"
                    Case "003"
                        impuesto = "IEPS"
                    Case "ISR"
                        impuesto = "ISR"
                End Select

                Dim Importes As Double = Double.Parse(comprobante.Impuestos.Retenciones(index).Importe.ToString())
                gRetencionesInfo.IdComprobante = Id
                ' The raw tax code is stored as it appears in the file, so a code that fell
                ' through the Select above is still recorded.
                gRetencionesInfo.Clave_Impuesto = comprobante.Impuestos.Retenciones(index).Impuesto.ToString()
                gRetencionesInfo.impuesto = CObj(impuesto)
                gRetencionesInfo.importe = CDec(Importes)
                gRetencionesInfoCollection.Add(gRetencionesInfo)

                gRetencionesInfo = Nothing
            Next
            ' Entries come back in the order they appear in the XML, one per withholding.
            Return gRetencionesInfoCollection
        Catch ex As Exception

            Throw ex

        End Try
    End Function
#End Region


#End Region

End Class
End Namespace
