' Extracts data from the raw invoice XML that the bulk import form works with: a discount total
' from version 3.3 and 3.2 comprobante objects, an order number from a numOrden addenda, and the
' vales de despensa complement with its concept lines. The shared functions take a record holding
' the XML text and its UUID and parse the text with XmlDocument. They return Nothing when parsing
' fails, an exception occurs or nothing usable is found, so callers must check for Nothing.
Imports System.ServiceModel
Imports System.Xml

Imports DevExpress.Utils
Imports DevExpress.XtraCharts
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer

Namespace Forms
Partial Public Class BulkXmlImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region " Methods "

    ''' <summary>
    ''' Uses the header discount. Only when that is zero does it add up the positive discounts of
    ''' the concepts: concepts of 10, 0 and 5 under a zero header give 15. A header discount of 5 is
    ''' returned as is, and the concepts are ignored. The sum is kept as a Double and converted to
    ''' Decimal on return.
    ''' </summary>
    Private Function GetDescuento33(Comprobante As Facturak.EntityObjects.cfdv3_3.Comprobante) As Decimal

        Dim tmpDescuento As Double = Comprobante.Descuento

        If tmpDescuento = 0 Then
            For i As Integer = 0 To Comprobante.Conceptos.Count - 1
                ' Zero or negative concept discounts add nothing to the sum.
                tmpDescuento += If(Comprobante.Conceptos.Item(i).Descuento > 0, CDbl(Comprobante.Conceptos.Item(i).Descuento), 0)
            Next
        End If

        Return tmpDescuento
    End Function

    ''' <summary>
    ''' Version 3.2 reads only the header discount and has no fallback to the concepts.
    ''' </summary>
    Private Function GetDescuento32(Comprobante As Facturak.EntityObjects.cfdv3_2.Comprobante) As Decimal

        Dim tmpDescuento As Double = Comprobante.descuento

        Return tmpDescuento

    End Function

#End Region

#Region " Addenda NumOrden "

    ''' <summary>
    ''' Writes numOrden and UUID into the object the caller passes in and returns that same
    ''' instance. A load error, no non-blank numOrden or any exception yields Nothing.
    ''' </summary>
    Public Shared Function GetAddendaNumOrden(ByVal gMaestraInfo As Facturak.Entity.CLS_gMaestraInfo, ByVal AddendaNumOrden As Guardata.Core.EntityObjects.CLS_AddendaNumOrden_Info) As Guardata.Core.EntityObjects.CLS_AddendaNumOrden_Info

        Try

            Dim tmpNumOrden As String = String.Empty
            Dim xmlRecepcion As String = gMaestraInfo.XML
            Dim xmlDoc As New XmlDocument

            Try
                xmlDoc.LoadXml(xmlRecepcion)
            Catch ex As System.Exception
                Return Nothing
            End Try

            If Not xmlDoc Is Nothing AndAlso Not xmlDoc.DocumentElement Is Nothing Then
                ' Matches elements by the exact name "numOrden" at any depth in the document.
                Dim elementList As XmlNodeList = xmlDoc.GetElementsByTagName("numOrden")

                ' The first non-blank value wins: values "", " " and "A12" give "A12".
                For Each element As XmlNode In elementList
                    tmpNumOrden = element.InnerText
                    If Not String.IsNullOrWhiteSpace(tmpNumOrden) Then Exit For

                Next

                If Not String.IsNullOrWhiteSpace(tmpNumOrden) Then
                    AddendaNumOrden.numOrden = tmpNumOrden
                    AddendaNumOrden.UUID = gMaestraInfo.uuid
                Else
                    Return Nothing
                End If

            End If


        Catch ex As System.Exception
            Return Nothing

        End Try

        Return AddendaNumOrden

    End Function

#End Region

#Region " Vales De Despensa "

    ''' <summary>
    ''' Any failure, including a malformed number or date, makes the whole complement Nothing
    ''' instead of a partial result.
    ''' </summary>
    Public Shared Function GetComplementoValesDeDespensa(ByVal gMaestraInfo As Facturak.Entity.CLS_gMaestraInfo) As Guardata.Core.EntityObjects.Complementos.CLS_ValesDeDespensa_Info

        Dim tmpEdoCtaCombustible As New Guardata.Core.EntityObjects.Complementos.CLS_ValesDeDespensa_Info
        Dim tmpDetalle As New List(Of Guardata.Core.EntityObjects.Complementos.CLS_ValesDeDespensaDET_Info)
        Dim xmlRecepcion As String = gMaestraInfo.XML
        Dim xmlDoc As XmlDocument = New XmlDocument()

        Try
            xmlDoc.LoadXml(xmlRecepcion)
        Catch ex As System.Exception
            Return Nothing
        End Try

        Try

            ' Tags are matched by their prefixed name, so the same complement under another
            ' namespace prefix is not found. If several header elements exist, later attributes
            ' overwrite earlier ones.
            Dim xmlList As XmlNodeList = xmlDoc.GetElementsByTagName("valesdedespensa:ValesDeDespensa")

            For Each xmlNodo As XmlNode In xmlList
                For Each xmlAtributo As XmlAttribute In xmlNodo.Attributes
                    ' Attribute names are lowercased, so "TipoOperacion" and "tipooperacion" both
                    ' match.
                    Select Case xmlAtributo.Name.ToLower

                        Case "version"
                            tmpEdoCtaCombustible.version = Convert.ToDouble(xmlAtributo.Value)
                        Case "tipooperacion"
                            tmpEdoCtaCombustible.tipoOperacion = xmlAtributo.Value
                        Case "registropatronal"
                            tmpEdoCtaCombustible.registroPatronal = xmlAtributo.Value
                        Case "numerodecuenta"
                            tmpEdoCtaCombustible.numeroDeCuenta = xmlAtributo.Value
                        Case "total"
                            tmpEdoCtaCombustible.total = Convert.ToDouble(xmlAtributo.Value)
                            ' The UUID is set only when a total attribute is present.
                            tmpEdoCtaCombustible.UUID = gMaestraInfo.uuid

                    End Select
                Next
            Next

            Dim listaconceptos As XmlNodeList = xmlDoc.GetElementsByTagName("valesdedespensa:Conceptos")
            ' Only the first Conceptos element is read. If there is none, Item(0) is Nothing, and
            ' the call that follows throws and is caught below.
            Dim elementList As XmlNodeList = CType(listaconceptos.Item(0), XmlElement).GetElementsByTagName("valesdedespensa:Concepto")

            For Each xmlNodo As XmlNode In elementList
                Dim tmpDetallesComplemento As New Guardata.Core.EntityObjects.Complementos.CLS_ValesDeDespensaDET_Info
                For Each xmlAtributo As XmlAttribute In xmlNodo.Attributes

                    Select Case xmlAtributo.Name.ToLower
                        Case "identificador"
                            tmpDetallesComplemento.identificador = xmlAtributo.Value
                        Case "fecha"
                            ' Convert parses dates and numbers with the current culture.
                            tmpDetallesComplemento.fecha = Convert.ToDateTime(xmlAtributo.Value)
                        Case "rfc"
                            tmpDetallesComplemento.rfc = xmlAtributo.Value
                        Case "curp"
                            tmpDetallesComplemento.curp = xmlAtributo.Value
                        Case "nombre"
                            tmpDetallesComplemento.nombre = xmlAtributo.Value
                        Case "numseguridadsocial"
                            tmpDetallesComplemento.numSeguridadSocial = xmlAtributo.Value
                        Case "importe"
                            tmpDetallesComplemento.importe = Convert.ToDouble(xmlAtributo.Value)

                    End Select
                Next

                tmpDetalle.Add(tmpDetallesComplemento)

            Next

            ' Detalle is assigned only when at least one concept was read.
            If tmpDetalle.Count > 0 Then tmpEdoCtaCombustible.Detalle = tmpDetalle

        Catch ex As System.Exception
            Return Nothing
        End Try

        ' A complement is returned only when its concept list has entries.
        If tmpEdoCtaCombustible Is Nothing OrElse tmpEdoCtaCombustible.Detalle.Count <= 0 Then Return Nothing

        Return tmpEdoCtaCombustible

    End Function

#End Region

End Class
End Namespace
