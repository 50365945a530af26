' Imports one CFDI 3.3 XML file, named in an import row, into the master and comprobante tables,
' and refreshes the cancellation status of a file imported earlier. ImportComprobante reads the
' file twice: as a DataSet after the addenda and complement nodes are stripped, and as a typed
' cfdv3_3.Comprobante. It then saves one master/comprobante pair per version 1.2 payroll receipt,
' one pair per payment for a type P voucher, or otherwise a single pair with its taxes and
' foreign-trade data. Each path writes the new master ID into the row's Comp_IdgMaestra column and
' into the CLS_BitacoraInfo argument. UpdateCancelStatus reuses that Comp_IdgMaestra value as the
' ID of the master record it updates, so it needs a row that has already been imported.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports System.IO
Imports System.Xml

Partial Public NotInheritable Class BookExportForm2
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm


	''' <summary>
	''' Needs FileName, ComplementosIds, ModuleID and Comp_IdgMaestra columns in the row. It throws
	''' if the master or comprobante object cannot be built; only the last branch throws when the
	''' master save returns zero or less. The two loop branches instead skip that item and carry on.
	''' </summary>
	Private Sub ImportComprobante(ByVal a As DataRow, ByVal b As CLS_BitacoraInfo)
		'Obtenemos el Objeto eBook
		Dim c As CLS_gMaestraInfo
        Dim aa As cfdv3_3.Comprobante
		Dim ad As New CLS_gMaestraBAL
		Dim ae As Integer
		Dim af As DataSet
		Dim ag As List(Of Boolean)
		Dim aj As CLS_gComprobanteInfo
        Dim al As CLS_Pago
        Dim am As CLS_gComercioExteriorBAL
        Dim an As CLS_ReciboBAL
		Dim ao, ap, aq As Integer
        Dim ar As CFDLib.Entities.Complementos.Nomina12.NominaEntity
        Dim as1 As List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity)
		Dim at As Integer
		Dim av As CLS_IoXMLBAL
		Dim az As CLS_gTrasladosInfo
		Dim ba As CLS_gRetencionesInfo
		Dim bd As New CLS_gComprobanteBAL
		Dim be As New CLS_BitacoraBAL
		Dim bf As New CLS_gTrasladosBAL
		Dim bg As New CLS_gRetencionesBAL

		an = New CLS_ReciboBAL
		as1 = New List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity)
		Dim bh As New List(Of String)
		ae = 0

		Dim bi As Decimal = 0
		Dim bk As Decimal = 0
		Dim bj As Decimal = 0
		Dim x1 As Integer
		Dim o As String
		Dim x2 As CLS_ComprobanteInfo
		Dim n As CLS_DoctoRelacionado
		Dim z As Integer
		Dim p As CLS_Retencion
		Dim q As CLS_Traslado
		Dim x3 As CLS_gComprobanteInfo
		Dim r, s As List(Of CLS_gRetencionesInfo)
		Dim u As List(Of CLS_gTrasladosInfo)
		Dim v As CLS_gRetencionesInfo
		Dim w As CLS_gTrasladosInfo
		Dim apc As Integer
		Dim ape As String

		av = New CLS_IoXMLBAL()

		x2 = New CLS_ComprobanteInfo()
		' The stripped text is what the DataSet af parses, while aa is loaded straight from the
		' file, so aa still sees the whole document.
		x2.CFDXML = av.ReadTextFile(a.Item("FileName").ToString.Trim, Nothing).Replace("http://www.sat.gob.mx/cfd/3", "http://www.sat.gob.mx/cfd/3").Replace("http://www.ecodex.com.mx/nomina/ts", "http://www.ecodex.com.mx/nomina/ts")
		av.RemoveAddendaNode(x2)
		av.RemoveComplementosNode(x2)

		Dim i1 As New IO.StringReader(x2.CFDXML)
		af = New DataSet()
		af.ReadXml(i1)
		c = CLS_IoXMLBAL.CreategMaestraObject(a)
		aa = cfdv3_3.Comprobante.LoadFromFile(a.Item("FileName"))

		If c Is Nothing Then
			Throw New Exception(CommonsResGuardata.GetStringResource("a334874391"))
		Else
			c.Descuento = Convert.ToDouble(GetDiscount(aa))
			' o keeps the first uuid, because the receipt loop overwrites c.uuid for the second
			' and later receipts and must build every suffix from the unchanged value.
			o = c.uuid
		End If

		If af IsNot Nothing Then
			If af.Tables.Contains("Nomina") Then
				If af.Tables("Nomina").Rows.Count > 0 Then
					If af.Tables("Nomina").Columns.Contains("Version") Then
						' Only a Nomina table whose first row has Version "1.2" fills as1;
						' otherwise as1 stays the empty list made earlier and the receipt branch
						' below is skipped.
						If af.Tables("Nomina").Rows(0).Item("Version").ToString = "1.2" Then
							as1 = an.CreateNomina12Object3_3_List(af, aa)
						End If
					End If
				End If
			End If
		End If

		If c.Origen = CommonsResGuardata.GetStringResource("a334630035") Then
			Dim bx As String = String.Empty
			an.Save3_3_List(a.Item("FileName"), as1, aa, bh, bx, c.uuid)
		End If

		If Not String.IsNullOrEmpty(a.Item("ComplementosIds")) Then
			'Checar los otros complementos que existen tambien, para hacer la llamada a la funcion que actualiza 
			'el g_Maestra con los complementos en el orden en que fueron guardados
			ag = New List(Of Boolean)
			' FillAdditionalBooks gets these flags as a plain list, so their position is the only
			' thing that tells them apart; adding or reordering one shifts every flag after it.
			ag.Add(chkCfdiPagos.Checked)
			ag.Add(chkPrevioEstadosCuenta.Checked)
			ag.Add(chkMonederoElectronico.Checked)
			ag.Add(chkDonativo.Checked)
			ag.Add(chkRecepcionPagos.Checked)
			ag.Add(chkNominaConcepto.Checked)

			Dim x6 As New CLS_AdditionalComponentsBAL()
			x6.FillAdditionalBooks(c.Origen, a.Item("FileName"), ag)

		End If

		If as1 IsNot Nothing AndAlso as1.Count > 0 Then
			For Each ar In as1
				' Example: percepciones 10000, otros pagos 500, deducciones 1500 give Subtotal
				' 10500, Total 9000 and Descuento 1500 for both records of this receipt.
				bi = ar.TotalPercepciones + ar.TotalOtrosPagos
				bk = bi - ar.TotalDeducciones
				bj = ar.TotalDeducciones

				If String.IsNullOrEmpty(c.ClaveNomina) = False Then
					bh.Add(c.ClaveNomina)
				End If

				' The fill can replace c.ClaveNomina, so the key collected into bh just before is
				' put back right after.
				an.FillgMaestraObjectWithRecibo12_3_3_List(c, ar)

				'.... Conservar la CLAVE original de IDGMaestra.
				c.ClaveNomina = bh(ae)

				'... Si hay mas de un recibo crear la clave con el indice de La Serie.
				If ae > 0 Then
					c.uuid = String.Format(CommonsResGuardata.GetStringResource("a334793417"), o, ae)
				End If

				'.... Actualizar totales correctos.
				c.Subtotal = Convert.ToDouble(bi)
				c.Total = Convert.ToDouble(bk)
				c.Descuento = Convert.ToDouble(bj)


				' The master save returns the new ID; a value above zero is taken as success and
				' becomes the parent ID for the comprobante and tax rows.
				ao = ad.Save(c, a.Item("FileName"), Nothing)
				If ao > 0 Then

					a.Item("ModuleID") = CommonsResGuardata.GetStringResource("a334376983")

					'... Transformar el objeto a gComprobanteInfo, para guardarlo al Comprobante.
					aj = CLS_IoXMLBAL.CreategComprobanteObject(a, ao, CommonsResGuardata.GetStringResource("a333649504"), String.Empty)

					If aj Is Nothing Then
						Throw New Exception(CommonsResGuardata.GetStringResource("a334878262"))
					Else

						'.... Validar Multirecibos.
						If ae > 0 Then
							aj.UUID = String.Format(CommonsResGuardata.GetStringResource("a334793417"), o, ae)
						End If

						'.... Actualizar totales correctos.
						aj.Subtotal = Convert.ToDouble(bi)
						aj.Total = Convert.ToDouble(bk)
						aj.Descuento = Convert.ToDouble(bj)

						bd.Save(aj)

						'Guardamos los Impuestos de RETENCIONES por las dudas...
						If aa.Impuestos.Retenciones.Count > 0 Then

							' The tax rows come from the row and the new ID ao, while aa only
							' decides whether they are saved; with several receipts they are saved
							' again under each receipt's ID.
							r = CLS_IoXMLBAL.ImpuestosRetencionesComprobante(a, ao, CommonsResGuardata.GetStringResource("a333649504"))
							For Each ba In r
								bg.Save(ba)
							Next
						End If

						'Guardamos los Impuestos de TRASLADOS por las dudas...
						If aa.Impuestos.Traslados.Count > 0 Then

							u = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(a, ao, CommonsResGuardata.GetStringResource("a333649504"))
							For Each az In u
								bf.Save(az)
							Next
						End If


                        ' A payment voucher that also carries payroll receipts still gets its
                        ' payments loaded, tied to this receipt's master ID.
                        If aa.TipoDeComprobante = cfdv3_3.c_TipoDeComprobante.P Then

                            'Debido a que es un comprobante de Pagos, mandamos a llamar el cargado de los pagos
                            'que contiene el XML, y asi actualizar su g_MaestraId y g_ComprobanteId correctamente
                            an.Save3_3Pagos(a.Item("FileName"), ao, ad.ConnectionString, True)

                        End If

                        ' Runs after the comprobante save, using the restored ClaveNomina and this
                        ' receipt's possibly suffixed uuid.
                        an.ActualizarComprobanteIdXUUID(c.ClaveNomina, c.uuid)

						a.Item("ModuleID") = CommonsResGuardata.GetStringResource("a334376963")
						b.IdgMaestra = ao
						a.Item("Comp_IdgMaestra") = ao
						b.Message = a.Item("ModuleID")

					End If
				End If

				'... Siguiente Serie para mas de un Recibo.
				ae += 1

				' c is reused for the next receipt, so its ID is cleared to keep this pass's ID
				' out of the next Save call.
				c.ID = 0

			Next

		ElseIf aa.TipoDeComprobante = cfdv3_3.c_TipoDeComprobante.P Then

			' Reached only when no payroll receipts were found and the voucher type is P.
			Dim Comprobante_3_3_Pagos As New CLS_ComplementosPagosBAL()
            Dim ListaComplementosPago As List(Of CLS_Pago)

            ListaComplementosPago = Comprobante_3_3_Pagos.GetListPagosFromXML(a.Item("FileName"), True)

            If ListaComplementosPago IsNot Nothing Then
                'Asignamos las propiedades a mano para cada 1 de los documentos Relacionados
                ap = 0
                aq = 0

				' Usar ID de ImportFiles para multi recibo
				ape = c.uuid

				' Each payment gets its own master and comprobante pair; aq numbers them with the
				' same uuid suffix scheme as receipts, built from ape.
				For Each al In ListaComplementosPago

					c.ID = 0
                    ' The master record of each payment carries that payment's own date and
                    ' amount, not the voucher totals.
                    c.FechaPago = Convert.ToDateTime(al.FechaPago)
                    c.MontoPago = Convert.ToDecimal(al.Monto)

                    c.IsValid = True

					If aq > 0 Then
						c.uuid = String.Format(CommonsResGuardata.GetStringResource("a334793417"), ape, aq.ToString)
					End If

                    ap = ad.Save(c, a.Item("FileName"), Nothing)
                    If ap > 0 Then

					x3 = CLS_IoXMLBAL.CreategComprobanteObject(a, ap, CommonsResGuardata.GetStringResource("a333649504"), String.Empty)
					If aq > 0 Then
						x3.UUID = String.Format(CommonsResGuardata.GetStringResource("a334793417"), ape, aq.ToString)
					End If
					bd.Save(x3)

					' The IDs chain downward: master ID ap, then the payment row from Insert2
					' (x1), then related documents and tax groups under x1. Each tax group from
					' Insert4 (z) then parents its retentions and transfers, so a parent must be
					' inserted before its children.
					al.OperacionId = ap
                    x1 = Comprobante_3_3_Pagos.Insert2(al, ad.ConnectionString)

                    For Each n In al.Documentos
                        n.OperacionId = x1
                        Comprobante_3_3_Pagos.Insert3(n, ad.ConnectionString)
                    Next

                    For Each ao1 As CLS_Impuestos In al.Impuestos
                        ao1.OperacionId = x1
                        z = Comprobante_3_3_Pagos.Insert4(ao1, ad.ConnectionString)
                        For Each p In ao1.Retenciones
                            p.OperacionId = z
                            Comprobante_3_3_Pagos.Insert5(p, ad.ConnectionString)
                        Next
                        For Each q In ao1.Traslados
                            q.OperacionId = z
                            Comprobante_3_3_Pagos.Insert6(q, ad.ConnectionString)
                        Next
                    Next

                    End If

					' aq advances even when a save fails, so each suffix stays tied to the
					' payment's position in the list.
					aq += 1

                Next

                ' After the loop the row and the CLS_BitacoraInfo argument hold ap from the last
                ' payment in the list.
                a.Item("ModuleID") = CommonsResGuardata.GetStringResource("a334376963")
                b.IdgMaestra = ap
                a.Item("Comp_IdgMaestra") = ap
                b.Message = a.Item("ModuleID")

            End If

        Else

			' Default path for any voucher without payroll receipts that is not type P.
			c.LugarExpedicion = aa.LugarExpedicion

			at = ad.Save(c, a.Item("FileName"), Nothing)
			If at > 0 Then

				a.Item("ModuleID") = CommonsResGuardata.GetStringResource("a334376983")

				aj = CLS_IoXMLBAL.CreategComprobanteObject(a, at, CommonsResGuardata.GetStringResource("a333649504"), String.Empty)

				If aj Is Nothing Then
					Throw New Exception(CommonsResGuardata.GetStringResource("a334878262"))
				Else
					bd.Save(aj)

					'Guardamos los Impuestos de RETENCIONES por las dudas...

					s = av.GetRetencionesLocales33(at, aa)

                    ' Local retentions from aa are saved even when the document lists no
                    ' retentions, and they are appended to the row-derived list so both sets go
                    ' out in one pass.
                    If aa.Impuestos.Retenciones.Count > 0 OrElse s.Count > 0 Then

                        r = CLS_IoXMLBAL.ImpuestosRetencionesComprobante(a, at, CommonsResGuardata.GetStringResource("a333649504"))

                        'Se le estaba quitando la migracion hecha al objeto que realiza el Dataset.ReadXML()
                        r.AddRange(s)

						For Each v In r
							bg.Save(v)
						Next
					End If

					'Guardamos los Impuestos de TRASLADOS por las dudas...
                    If aa.Impuestos.Traslados.Count > 0 Then
                        u = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(a, at, CommonsResGuardata.GetStringResource("a333649504"))
                        For Each w In u
                            bf.Save(w)
                        Next
                    End If

                    ' Only the first foreign-trade entry is used. Each level is preceded by a
                    ' DeleteComercioExterior call keyed by its parent ID, then saved under that
                    ' ID; Save_ComercioExterior and Save_Mercancia return the next parent ID, and
                    ' a value of zero or less stops the descent.
                    If Me._foreignTradeInfos IsNot Nothing AndAlso Me._foreignTradeInfos.Count > 0 Then

                        am = New CLS_gComercioExteriorBAL
                        Me._foreignTradeInfos(0).OperacionId = at
                        am.DeleteComercioExterior("10", at)
                        apc = am.Save_ComercioExterior(Me._foreignTradeInfos(0), at)
                        If apc > 0 AndAlso Me._foreignTradeInfos(0).Mercancias.Count > 0 Then

                            Dim aqc As Integer
                            am.DeleteComercioExterior("11", apc)
                            For Each ak As Complementos.CLS_Mercancia In Me._foreignTradeInfos(0).Mercancias

                                ak.OperacionId = apc

                                aqc = am.Save_Mercancia(ak, apc)
                                If aqc > 0 AndAlso ak.DescripcionesEspecificas.Count > 0 Then

                                    am.DeleteComercioExterior("12", aqc)
                                    For Each r1 As Complementos.CLS_DescripcionEspecifica In ak.DescripcionesEspecificas

                                        r1.OperacionId = aqc
                                        am.Save_DescripcionEspecifica(r1, aqc)

                                    Next

                                End If

                            Next

                        End If

                    End If


                    a.Item("ModuleID") = CommonsResGuardata.GetStringResource("a334376963")
					b.IdgMaestra = at
					a.Item("Comp_IdgMaestra") = at
					b.Message = a.Item("ModuleID")

				End If
			Else
				Throw New Exception("No he podido guardar la informacion de gMaestraInfo")
			End If
		End If

	End Sub


	''' <summary>
	''' Requires a company record with a nonzero Id, otherwise it throws. The total is read from the
	''' stored XML and sent with both RFCs and the uuid to EstatusAnteSAT. Only the two recognised
	''' answers change the record; any other answer leaves it as it is.
	''' </summary>
	Private Sub UpdateCancelStatus(ByVal a As DataRow)
		Dim aa As CLS_gMaestraInfo
		Dim ab As String
		Dim ac As Boolean
        Dim ai As CLS_CompaniaInfo = New CLS_CompaniaBAL().GetCompaniaInfo()

        If ((ai Is Nothing) OrElse (ai.Id = 0)) Then
            Throw New Exception(CommonsResGuardata.GetStringResource("a334877561"))
        End If

		Dim aj As CLS_gMaestraBAL
		aj = New CLS_gMaestraBAL

		aa = CLS_IoXMLBAL.CreategMaestraObject(a)


		If aa IsNot Nothing Then

			' The master object is rebuilt from the row, so Comp_IdgMaestra from the import must
			' be copied in for the update to target the existing record.
			aa.ID = a.Item("Comp_IdgMaestra")

			ac = True
			Dim ak As Boolean = False
			Dim al, am As Integer
			Dim ao As DataTable
			Dim ap As Decimal

			al = 0 : am = 0

			Dim aq As New CLS_gMaestraBAL
			Dim ar As New Xml.XmlDocument
			Dim as1 As New DataSet

			ar.LoadXml(aa.XML)

			Dim at As New CLS_IoXMLBAL
			Dim au As New CLS_ComprobanteInfo

			au.CFDXML = aa.XML
			at.RemoveAddendaNode(au)
			at.RemoveComplementosNode(au)

			Dim av As New IO.StringReader(au.CFDXML)

			as1.ReadXml(av)

			ao = New DataTable
			' Takes dTotal from the first row of the first table, e.g. "1160.00" becomes 1160.00;
			' the conversion follows the current culture's number format.
			ap = CType(as1.Tables(0).Rows(0).Item("dTotal").ToString, Decimal)

			Dim aw As New CLS_ComprobanteBAL
			Dim ax As New CLS_gMaestraBAL

			ab = aw.EstatusAnteSAT(aa.RFCEmisor, aa.RFCReceptor, ap, aa.uuid)

			Select Case ab
				Case CommonsResGuardata.GetStringResource("a334379308"), CommonsResGuardata.GetStringResource("a334379303")

					ak = True

					' The first recognised answer marks the record as not cancelled and the second
					' as cancelled; both set IsValid and a matching Informacion text.
					If ab = CommonsResGuardata.GetStringResource("a334379308") Then
						ac = True
					End If

					If ab = CommonsResGuardata.GetStringResource("a334379303") Then
						ac = False
					End If

			End Select

			If ak Then

				If Not ac Then
					al += 1
					aa.Cancelado = True
					aa.Informacion = CommonsResGuardata.GetStringResource("a334745467")
					aa.IsValid = True
				Else
					aa.Cancelado = False
					aa.Informacion = CommonsResGuardata.GetStringResource("a334379328")
					aa.IsValid = True
				End If

				If ax.ActualizarFechaCambioEstatus(aa) > 0 Then
				End If

			Else
				am += 1
			End If

			' Lets the form process pending window messages while this runs on the UI thread.
			Application.DoEvents()

		End If

	End Sub

	''' <summary>
	''' When the header discount is zero, the result is the sum of the positive concept discounts:
	''' concepts of 50, 0 and 25 give 75. With no concepts the loop does not run and the result is
	''' zero.
	''' </summary>
	Private Function GetDiscount(ByVal a As cfdv3_3.Comprobante) As Decimal
		'Funcion para rescatar el valor Descuento del Comprobante XML
		Dim aa As Double = a.Descuento
        If (aa = 0) Then 'Cero Descuento, hay que buscarlo en el detalle pq en ciertos PAC no lo especifican
            Dim aa1 As Integer = a.Conceptos.Count - 1
            For i As Integer = 0 To aa1
                aa += If(a.Conceptos(i).Descuento > 0D, a.Conceptos(i).Descuento, 0D)
            Next
        End If
		Return aa
	End Function

	''' <summary>
	''' The 3.2 overload returns the header discount only, with no fallback to the concepts.
	''' </summary>
	Private Function GetDiscount(ByVal a As cfdv3_2.Comprobante) As Decimal
		'Funcion para rescatar el valor Descuento del Comprobante XML
		Dim aa As Double = a.descuento
		Return aa
	End Function

End Class
