' Loads tax-invoice catalog data into eBook books and prepares the books, templates, menu and
' ribbon that use it. DescargarCatalogosCfdi33 is the entry point: it first runs
' ActualizarBooksCFDI33 (book structures, help lists, field formatting on every series' template,
' operation types, menu and ribbon) and the two client and product field adjustments, then writes
' each catalog through SaveCatalogo. SaveCatalogo in turn calls TruncateLista, BulkIns and
' UpdateBulk, in that order, on the header table that CLS_MAESTRA resolves for the book name. The
' class keeps no fields; all methods share the system connection string from
' PROCNASA.GLOBAL.CONFIG and the DevExpress SplashScreenManager.Default wait form.
Option Explicit On
Imports System.Globalization
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.AssemblyStructures
Imports LORVAVEX.EVRERA.BusinessLayer.DataLayer

Namespace Business
Public Class CLS_CFDIMaster


    ''' <summary>
    ''' Runs the setup passes before any catalog data is written, then saves 25 catalogs one after
    ''' another, updating the wait form's text before each save; the eight CCE saves all show the
    ''' same text. The catalogs are saved in the order listed.
    ''' </summary>
    Public Sub DescargarCatalogosCfdi33(form As Form)
        Dim book As New CoreFoundation.eBook.BusinessLayer.CLS_Book
        Try
            ' ActualizarBooksCFDI33 shows and closes its own wait form, so the form is shown again
            ' below for the save pass.
            ActualizarBooksCFDI33(form)
            ActualizarBookClientesCfdi333()
            ActualizarBookProductosCfdi333()

            Dim tbCfdiAduana As New CLS_CFDIAduanaBAL
            Dim tbCFDIClaveProdServ As New CLS_CFDIClaveProdServBAL
            Dim tbCFDIClaveUnidad As New CLS_CFDIClaveUnidadBAL
            Dim tbCFDICodigoPostal As New CLS_CFDICodigoPostalBAL
            Dim tbCFDICodigoPostal2 As New CLS_CFDICodigoPostal2BAL

            Dim tbCFDIFormaPago As New CLS_CFDIFormaPagoBAL
            Dim tbCFDIImpuesto As New CLS_CFDIImpuestoBAL
            Dim tbCFDIMetodoPago As New CLS_CFDIMetodoPagoBAL
            Dim tbCFDIMoneda As New CLS_CFDIMonedaBAL
            Dim tbCFDINumPedimentoAduana As New CLS_CFDINumPedimentoAduanaBAL
            Dim tbCFDIPais As New CLS_CFDIPaisBAL
            Dim tbCFDIPatenteAduanal As New CLS_CFDIPatenteAduanalBAL
            Dim tbCFDIRegimenFiscal As New CLS_CFDIRegimenFiscalBAL
            Dim tbCFDITipoComprobante As New CLS_CFDITipoComprobanteBAL
            Dim tbCFDITipoFactor As New CLS_CFDITipoFactorBAL
            Dim tbCFDITipoRelacion As New CLS_CFDITipoRelacionBAL
            Dim tbCFDIUsoCfdi As New CLS_CFDIUsoCfdiBAL

            Dim tbCCEColonia As New CLS_CCEColoniaBAL
            Dim tbCCEEstado As New CLS_CCEEstadoBAL
            Dim tbCCEIncoterm As New CLS_CCEIncotermBAL
            Dim tbCCELocalidad As New CLS_CCELocalidadBAL
            Dim tbCCEMotivoTraslado As New CLS_CCEMotivoTrasladoBAL
            Dim tbCCEMunicipio As New CLS_CCEMunicipioBAL
            Dim tbCCEUnidadAduana As New CLS_CCEUnidadAduanaBAL
            Dim tbCCEFraccionArancelaria As New CLS_CCEFraccionArancelariaBAL

            ' The save pass runs on this second wait form, opened over the caller's form.
            SplashScreenManager.ShowForm(form, GetType(WaitForm1), True, True, False)
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917071439))
            ' Each GetData result is passed to SaveCatalogo along with the book name that matches
            ' it. SaveCatalogo rethrows on failure, so one failing catalog drops straight to the
            ' Catch below and the catalogs after it are not saved.
            SaveCatalogo(p.a(917070510), tbCfdiAduana.GetData)

            SplashScreenManager.Default.SetWaitFormDescription(p.a(917071421))
            SaveCatalogo(p.a(917070415), tbCFDIClaveProdServ.GetData)
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917072352))
            SaveCatalogo(p.a(917070929), tbCFDIClaveUnidad.GetData)
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917072341))
            SaveCatalogo(p.a(917071752), tbCFDICodigoPostal.GetData)

            SplashScreenManager.Default.SetWaitFormDescription(p.a(917072281))
            SaveCatalogo(p.a(917071869), tbCFDICodigoPostal2.GetData)

            SplashScreenManager.Default.SetWaitFormDescription(p.a(917072204))
            SaveCatalogo(p.a(917071647), tbCFDIFormaPago.GetData)

            SplashScreenManager.Default.SetWaitFormDescription(p.a(917072191))
            SaveCatalogo(p.a(917071506), tbCFDIImpuesto.GetData)

            SplashScreenManager.Default.SetWaitFormDescription(p.a(917072111))
            SaveCatalogo(p.a(917072081), tbCFDIMetodoPago.GetData)

            SplashScreenManager.Default.SetWaitFormDescription(p.a(917072036))
            SaveCatalogo(p.a(917072018), tbCFDIMoneda.GetData)

            SplashScreenManager.Default.SetWaitFormDescription(p.a(917071973))
            SaveCatalogo(p.a(917071919), tbCFDINumPedimentoAduana.GetData)

            SplashScreenManager.Default.SetWaitFormDescription(p.a(917071882))
            SaveCatalogo(p.a(917072870), tbCFDIPais.GetData)

            SplashScreenManager.Default.SetWaitFormDescription(p.a(917072887))
            SaveCatalogo(p.a(917072829), tbCFDIPatenteAduanal.GetData)

            SplashScreenManager.Default.SetWaitFormDescription(p.a(917072772))
            SaveCatalogo(p.a(917072715), tbCFDIRegimenFiscal.GetData)

            SplashScreenManager.Default.SetWaitFormDescription(p.a(917072723))
            SaveCatalogo(p.a(917072664), tbCFDITipoComprobante.GetData)

            SplashScreenManager.Default.SetWaitFormDescription(p.a(917072610))
            SaveCatalogo(p.a(917072596), tbCFDITipoFactor.GetData)

            SplashScreenManager.Default.SetWaitFormDescription(p.a(917072571))
            SaveCatalogo(p.a(917072495), tbCFDITipoRelacion.GetData)

            SplashScreenManager.Default.SetWaitFormDescription(p.a(917072500))
            SaveCatalogo(p.a(917072421), tbCFDIUsoCfdi.GetData)

            SplashScreenManager.Default.SetWaitFormDescription(p.a(917072439))
            SaveCatalogo(p.a(917077531), tbCCEColonia.GetData)
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917072439))
            SaveCatalogo(p.a(917070198), tbCCEEstado.GetData)
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917072439))
            SaveCatalogo(p.a(917069856), tbCCEIncoterm.GetData)
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917072439))
            SaveCatalogo(p.a(917070830), tbCCELocalidad.GetData)
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917072439))
            SaveCatalogo(p.a(917070731), tbCCEMotivoTraslado.GetData)
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917072439))
            SaveCatalogo(p.a(917070661), tbCCEMunicipio.GetData)
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917072439))
            SaveCatalogo(p.a(917070570), tbCCEUnidadAduana.GetData)
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917072439))
            SaveCatalogo(p.a(917069966), tbCCEFraccionArancelaria.GetData)

            ' This point is reached only when all 25 saves succeed.
            SplashScreenManager.CloseForm()
        Catch ex As Exception
            ' The message includes the text of the first exception raised in this method, which
            ' for a save failure already carries the book name added by SaveCatalogo.
            MessageBox.Show(String.Format(p.a(917073381), ex.Message))

        End Try
    End Sub

    ''' <summary>
    ''' Adjusts one entry field on the book's template. Nothing is changed if the book has no header
    ''' table or the field is not found. Errors are reported in a message box and not rethrown, so
    ''' DescargarCatalogosCfdi33 carries on.
    ''' </summary>
    Public Sub ActualizarBookClientesCfdi333()
        Try
            Dim TableName As String = String.Empty

            ' An empty header table name is taken to mean the book is not set up, and the method
            ' then does nothing.
            Dim Header_Table As String = CoreFoundation.eBook.BusinessLayer.Functions.GetHeaderTableName(p.a(917074413))

            If Header_Table <> String.Empty Then
                TableName = Header_Table
            End If

            If TableName <> String.Empty Then

                Dim book As CLS_BookInfo = New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBook(p.a(917074413))

                ' Looks up the field by name in section "E" of the template that belongs to the
                ' book. Only the first match is changed.
                Dim fmFields As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields() With {.FieldName = p.a(917074339), .SectionType = "E"c, .TemplateId = book.TemplateId})
                If fmFields IsNot Nothing Then

                    If fmFields.Count > 0 Then
                        With fmFields.Item(0)
                            ' Attaches the level-8 account help, makes the field visible and
                            ' optional, and places it at 600,271 with tab index 120, then saves
                            ' it.
                            .HelpId = DefaultBooks.CLS_CuentaContableBAL.GetHelp_CuentaNivel8
                            .Hide = False
                            .isMandatory = False
                            .Coord_X = 600
                            .Coord_Y = 271
                            .TabIndex = 120
                            .Save()
                        End With
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(p.a(917073369), ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Applies four template changes to one book, each only when its field lookup finds a match.
    ''' The first lookup uses the same field name and section as ActualizarBookClientesCfdi333 and
    ''' applies the same position and tab index, but attaches no help. Errors are shown and not
    ''' rethrown.
    ''' </summary>
    Public Sub ActualizarBookProductosCfdi333()
        Try
            Dim TableName As String = String.Empty

            Dim Header_Table As String = CoreFoundation.eBook.BusinessLayer.Functions.GetHeaderTableName(p.a(917073921))

            If Header_Table <> String.Empty Then
                TableName = Header_Table
            End If

            If TableName <> String.Empty Then

                Dim book As CLS_BookInfo = New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBook(p.a(917073921))

                Dim fmFieldIVA As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields() With {.FieldName = p.a(917074339), .SectionType = "E"c, .TemplateId = book.TemplateId})
                If fmFieldIVA IsNot Nothing Then

                    If fmFieldIVA.Count > 0 Then
                        With fmFieldIVA.Item(0)
                            .Hide = False
                            .isMandatory = False
                            .Coord_X = 600
                            .Coord_Y = 271
                            .TabIndex = 120
                            .Save()
                        End With
                    End If
                End If
                ' Makes the second field mandatory and leaves its other settings as they were.
                Dim fmFieldUnidad As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields() With {.FieldName = p.a(917073329), .SectionType = "E"c, .TemplateId = book.TemplateId})
                If fmFieldUnidad IsNot Nothing Then

                    If fmFieldUnidad.Count > 0 Then
                        With fmFieldUnidad.Item(0)
                            .isMandatory = True
                            .Save()
                        End With
                    End If
                End If
                ' The third and fourth fields both become mandatory and have BaseField reset to 0.
                Dim fmFieldCodigo As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields() With {.FieldName = p.a(917070336), .SectionType = "E"c, .TemplateId = book.TemplateId})
                If fmFieldCodigo IsNot Nothing Then

                    If fmFieldCodigo.Count > 0 Then
                        With fmFieldCodigo.Item(0)
                            .isMandatory = True
                            .BaseField = 0
                            .Save()
                        End With
                    End If
                End If
                Dim fmFieldDescripcion As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields() With {.FieldName = p.a(917070848), .SectionType = "E"c, .TemplateId = book.TemplateId})
                If fmFieldDescripcion IsNot Nothing Then

                    If fmFieldDescripcion.Count > 0 Then
                        With fmFieldDescripcion.Item(0)
                            .isMandatory = True
                            .BaseField = 0
                            .Save()
                        End With
                    End If
                End If


            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(p.a(917073286), ex.Message))
        End Try
    End Sub


    ''' <summary>
    ''' Prepares everything the catalogs depend on, in a fixed order. It passes the 25 book
    ''' structures to VerifyStruct, creates or fetches the help lists, rebinds one detail field,
    ''' formats template fields on every series, sets the operation type for eight voucher types,
    ''' and then adds a menu option, a subset menu option and a ribbon item. Any exception ends the
    ''' whole sequence and is shown in a message box.
    ''' </summary>
    Public Sub ActualizarBooksCFDI33(form As Form)
        Dim book As New CoreFoundation.eBook.BusinessLayer.CLS_Book

        Try
            Dim bookname As String = p.a(917073265)
            Dim bookList As New List(Of CLS_BookStructure)


            Dim struct As New CLS_eFacturacion
            ' ShowForm may leave the default manager without a visible form. In that case the wait
            ' form is shown explicitly, and the description is set only when the form is visible.
            SplashScreenManager.ShowForm(form, GetType(WaitForm1), True, True, False)
            Dim splashManager As SplashScreenManager = SplashScreenManager.Default
            If splashManager IsNot Nothing Then
                If Not splashManager.IsSplashFormVisible Then
                    splashManager.ShowWaitForm()
                End If
            End If
            If splashManager IsNot Nothing Then
                If splashManager.IsSplashFormVisible Then
                    splashManager.SetWaitFormDescription(p.a(917073230))
                End If
            End If

            Dim tbCfdiAduana As New CLS_CFDIAduanaBAL
            Dim tbCFDIClaveProdServ As New CLS_CFDIClaveProdServBAL
            Dim tbCFDIClaveUnidad As New CLS_CFDIClaveUnidadBAL
            Dim tbCFDICodigoPostal As New CLS_CFDICodigoPostalBAL
            Dim tbCFDICodigoPostal2 As New CLS_CFDICodigoPostal2BAL

            Dim tbCFDIFormaPago As New CLS_CFDIFormaPagoBAL
            Dim tbCFDIImpuesto As New CLS_CFDIImpuestoBAL
            Dim tbCFDIMetodoPago As New CLS_CFDIMetodoPagoBAL
            Dim tbCFDIMoneda As New CLS_CFDIMonedaBAL
            Dim tbCFDINumPedimentoAduana As New CLS_CFDINumPedimentoAduanaBAL
            Dim tbCFDIPais As New CLS_CFDIPaisBAL
            Dim tbCFDIPatenteAduanal As New CLS_CFDIPatenteAduanalBAL
            Dim tbCFDIRegimenFiscal As New CLS_CFDIRegimenFiscalBAL
            Dim tbCFDITipoComprobante As New CLS_CFDITipoComprobanteBAL
            Dim tbCFDITipoFactor As New CLS_CFDITipoFactorBAL
            Dim tbCFDITipoRelacion As New CLS_CFDITipoRelacionBAL
            Dim tbCFDIUsoCfdi As New CLS_CFDIUsoCfdiBAL

            Dim tbCCEColonia As New CLS_CCEColoniaBAL
            Dim tbCCEEstado As New CLS_CCEEstadoBAL
            Dim tbCCEIncoterm As New CLS_CCEIncotermBAL
            Dim tbCCELocalidad As New CLS_CCELocalidadBAL
            Dim tbCCEMotivoTraslado As New CLS_CCEMotivoTrasladoBAL
            Dim tbCCEMunicipio As New CLS_CCEMunicipioBAL
            Dim tbCCEUnidadAduana As New CLS_CCEUnidadAduanaBAL
            Dim tbCCEFraccionArancelaria As New CLS_CCEFraccionArancelariaBAL


            ' Each catalog's BAL builds its own book structure, all under the same book name, so
            ' that VerifyStruct gets all 25 structures in a single call.
            bookList.Add(tbCfdiAduana.GetBookStructure(bookname))
            bookList.Add(tbCFDIClaveProdServ.GetBookStructure(bookname))
            bookList.Add(tbCFDIClaveUnidad.GetBookStructure(bookname))
            bookList.Add(tbCFDICodigoPostal.GetBookStructure(bookname))
            bookList.Add(tbCFDICodigoPostal2.GetBookStructure(bookname))

            bookList.Add(tbCFDIFormaPago.GetBookStructure(bookname))
            bookList.Add(tbCFDIImpuesto.GetBookStructure(bookname))
            bookList.Add(tbCFDIMetodoPago.GetBookStructure(bookname))
            bookList.Add(tbCFDIMoneda.GetBookStructure(bookname))
            bookList.Add(tbCFDINumPedimentoAduana.GetBookStructure(bookname))
            bookList.Add(tbCFDIPais.GetBookStructure(bookname))
            bookList.Add(tbCFDIPatenteAduanal.GetBookStructure(bookname))
            bookList.Add(tbCFDIRegimenFiscal.GetBookStructure(bookname))
            bookList.Add(tbCFDITipoComprobante.GetBookStructure(bookname))
            bookList.Add(tbCFDITipoFactor.GetBookStructure(bookname))
            bookList.Add(tbCFDITipoRelacion.GetBookStructure(bookname))
            bookList.Add(tbCFDIUsoCfdi.GetBookStructure(bookname))

            bookList.Add(tbCCEColonia.GetBookStructure(bookname))
            bookList.Add(tbCCEEstado.GetBookStructure(bookname))
            bookList.Add(tbCCEIncoterm.GetBookStructure(bookname))
            bookList.Add(tbCCELocalidad.GetBookStructure(bookname))
            bookList.Add(tbCCEMotivoTraslado.GetBookStructure(bookname))
            bookList.Add(tbCCEMunicipio.GetBookStructure(bookname))
            bookList.Add(tbCCEUnidadAduana.GetBookStructure(bookname))
            bookList.Add(tbCCEFraccionArancelaria.GetBookStructure(bookname))


            ' VerifyStruct receives the live wait form so it can report its progress on it.
            struct.VerifyStruct(bookList, SplashScreenManager.Default)

            ' The help lists are created or fetched only after the structures have been checked.
            ' They cover the product-service, unit, payment, currency, country, use, tax-factor
            ' and CCE catalogs; the detail variants come right after their header versions.
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917073189))
            tbCFDIClaveProdServ.GetOrCreateClaveProdServAyuda()
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917073136))
            tbCFDIClaveProdServ.GetOrCreateClaveProdServAyudaDET()
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917073038))
            tbCFDIClaveUnidad.GetOrCreateClaveUnidadAyuda()
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917072987))
            tbCFDIClaveUnidad.GetOrCreateClaveUnidadAyudaDET()

            ' Runs between the help-list steps and the field formatting below, on the templates of
            ' all series.
            BindingPorcentajeIVAPrefactura()

            SplashScreenManager.Default.SetWaitFormDescription(p.a(917072919))
            tbCFDIFormaPago.GetOrCreateFormaPagoAyuda()
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917073878))
            tbCFDIMetodoPago.GetOrCreateMetodoPagoAyuda()
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917073768))
            tbCFDIMoneda.GetOrCreateMonedaAyuda()
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917073697))
            tbCFDIPais.GetOrCreatePaisAyuda()

            SplashScreenManager.Default.SetWaitFormDescription(p.a(917073634))
            tbCFDIPais.GetOrCreatePaisPefacturaAyuda()

            SplashScreenManager.Default.SetWaitFormDescription(p.a(917073593))
            tbCFDIUsoCfdi.GetOrCreateUsoCFDIAyuda()

            SplashScreenManager.Default.SetWaitFormDescription(p.a(917073535))
            tbCFDIUsoCfdi.GetOrCreateUsoCFDIPefacturaAyuda()

            SplashScreenManager.Default.SetWaitFormDescription(p.a(917073463))
            tbCFDITipoFactor.GetOrCreateTipoFactorPefacturaAyuda()

            SplashScreenManager.Default.SetWaitFormDescription(p.a(917066176))
            tbCCEColonia.GetOrCreateCCEColoniaAyuda()
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917066142))
            tbCCEEstado.GetOrCreateCCEEstadoAyuda()
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917066029))
            tbCCELocalidad.GetOrCreateCCELocalidadAyuda()
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917065981))
            tbCCEMotivoTraslado.GetOrCreateCCEMotivoTrasladoAyuda()
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917065856))
            tbCCEMunicipio.GetOrCreateCCEMunicipioAyuda()
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917065808))
            tbCCEUnidadAduana.GetOrCreateCCEUnidadAduanaAyuda()
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917066725))
            tbCCEIncoterm.GetOrCreateCCEIncotermAyuda()
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917066674))
            tbCCEFraccionArancelaria.GetOrCreateCCEFraccionArancelariaAyuda()
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917066588))

            ' Each call applies one field's visibility, mandatory flag and optional default,
            ' description or formula to every series' template. Empty strings and zero coordinates
            ' leave the existing values untouched.
            Me.AddFieldFormatCfdi(p.a(917066505), p.a(917066497), False, False, String.Empty, String.Empty, String.Empty)
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917066519))

            Me.AddFieldFormatCfdi(p.a(917066505), p.a(917066442), True, False, String.Empty, String.Empty, String.Empty)
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917066457))

            Me.AddFieldFormatCfdi(p.a(917066505), p.a(917066416), True, False, String.Empty, String.Empty, String.Empty)
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917066374))

            Me.AddFieldFormatCfdi(p.a(917066505), p.a(917066365), True, False, String.Empty, String.Empty, String.Empty)
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917066319))

            ' Sets only a description on this field, in addition to the visibility and mandatory
            ' flags.
            Me.AddFieldFormatCfdi(p.a(917066505), p.a(917066274), False, False, String.Empty, p.a(917066292), String.Empty)
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917066245))

            Me.AddFieldFormatCfdi(p.a(917066505), p.a(917067259), False, False, String.Empty, String.Empty, p.a(917067212))
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917067225))

            Me.AddFieldFormatCfdi(p.a(917066505), p.a(917067194), False, False, String.Empty, String.Empty, p.a(917067146))
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917067143))

            ' These three fields in the second section all get the same default value.
            Me.AddFieldFormatCfdi(p.a(917075314), p.a(917067120), False, False, p.a(917067077), String.Empty, String.Empty)
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917067101))
            Me.AddFieldFormatCfdi(p.a(917075314), p.a(917067019), False, False, p.a(917067077), String.Empty, String.Empty)
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917067025))
            Me.AddFieldFormatCfdi(p.a(917075314), p.a(917066957), False, False, p.a(917067077), String.Empty, String.Empty)
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917066961))


            Me.AddFieldFormatCfdi(p.a(917075314), p.a(917066934), False, True, String.Empty, String.Empty, String.Empty)
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917066906))

            ' This is the only plain call that passes coordinates, so it is also the only one that
            ' moves its field, to 45,185.
            Me.AddFieldFormatCfdi(p.a(917066505), p.a(917066874), False, True, String.Empty, String.Empty, String.Empty, 45, 185)
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917066825))

            ' Sets a formula and position only on templates of series whose operation type is
            ' Egreso.
            Me.AddFieldFormatCfdiEgreso(p.a(917066505), p.a(917066796), False, False, String.Empty, String.Empty, p.a(917066814), 633, 263)
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917066762))

            Me.AddFieldFormatCfdiEgreso(p.a(917075314), p.a(917067757), False, False, String.Empty, String.Empty, p.a(917067771))
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917067765))

            ' Two descriptions map to Factura and two to Pago. A description with no matching
            ' voucher type is skipped.
            UpdateTipoOperacionTiposComprobante(p.a(917067690), TipoOperacion.Factura)
            UpdateTipoOperacionTiposComprobante(p.a(917067707), TipoOperacion.NotaCredito)
            UpdateTipoOperacionTiposComprobante(p.a(917067648), TipoOperacion.Factura)
            UpdateTipoOperacionTiposComprobante(p.a(917067627), TipoOperacion.Retencion)
            UpdateTipoOperacionTiposComprobante(p.a(917067645), TipoOperacion.Traslado)
            UpdateTipoOperacionTiposComprobante(p.a(917067597), TipoOperacion.Pago)
            UpdateTipoOperacionTiposComprobante(p.a(917067609), TipoOperacion.Pago)
            UpdateTipoOperacionTiposComprobante(p.a(917067567), TipoOperacion.Anticipos)
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917067583))

            ' Adds a menu option under an existing parent. Nothing is created if the parent is
            ' missing or the option already exists.
            AddItemToMenu(p.a(917067541), p.a(917067518), p.a(917067462), p.a(917067472))

            ' The second menu option's command is the id of the subset, so it is added only when
            ' GetOrCreateSubset returns a subset.
            Dim subset As CLS_SubsetInfo = New CLS_RecepcionPagosBAL().GetOrCreateSubset()
            If subset IsNot Nothing Then
                AddItemToMenu(p.a(917067431), p.a(917067442), p.a(917067417), subset.Id.ToString())
            End If
            SplashScreenManager.Default.SetWaitFormDescription(p.a(917067412))

            ' The ribbon item is looked up by the same option name as the subset menu option just
            ' added, so it depends on that option existing.
            AddItemToRibbon(p.a(917067378), p.a(917067442))
            SplashScreenManager.CloseForm()

        Catch ex As Exception
            MessageBox.Show(String.Format(p.a(917067355), ex.Message))

        End Try

    End Sub

    ''' <summary>
    ''' Replaces a catalog book's header rows with the rows in tb and returns 1 on success. Every
    ''' column in tb must exist, under the same name, in the header table. Any failure is rethrown
    ''' as a new exception whose message names the book.
    ''' </summary>
    Public Function SaveCatalogo(BookName As String, tb As DataTable) As Integer

        Try

            ' CLS_MAESTRA maps the book name to its physical header table. TruncateLista, BulkIns
            ' and UpdateBulk each resolve the same name again from BookName.
            Dim HeaderTableName = New CLS_MAESTRA With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}.GetHeaderTableName(BookName)
            Dim sqlInsert = String.Format(p.a(917067322), HeaderTableName)
            ' The book id serves both as the folio value written on every row and, later, as a
            ' parameter to UpdateBulk.
            Dim idLibro = New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBook(BookName).Id
            ' The numeric id is stored as text, so book 42 is written as "42".
            Dim folContable As String = idLibro
            Dim fecha As DateTime = DateTime.Now
            Dim fechaFormat As String = fecha.ToShortDateString
            ' Round-trips today's date through its short-date text so that the time of day is
            ' dropped. ParseExact throws a FormatException if that text does not match the given
            ' format, and the Catch below turns it into the book-named exception.
            fecha = DateTime.ParseExact(fechaFormat, p.a(917067287), DateTimeFormatInfo.InvariantInfo)
            ' Runs on the header table before the adapter fills, so Fill sees the table as that
            ' command leaves it.
            TruncateLista(BookName)

            Dim _Conn As System.Data.SqlClient.SqlDataAdapter
            Dim _ComBuilder As System.Data.SqlClient.SqlCommandBuilder
            ' The first argument is the adapter's select command, formatted with the header table
            ' name. It gives the command builder and Fill their column schema.
            _Conn = New System.Data.SqlClient.SqlDataAdapter(sqlInsert, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

            _ComBuilder = New System.Data.SqlClient.SqlCommandBuilder(_Conn)
            Using _ComBuilder
                _ComBuilder.QuotePrefix = p.a(917068262)
                _ComBuilder.QuoteSuffix = p.a(917068286)
                ' Get the insert command and set it to the data adapter
                _Conn.InsertCommand = _ComBuilder.GetInsertCommand(True).Clone() ' Call Clone so that _ComBuilder can be garbage collected
                _Conn.DeleteCommand = _ComBuilder.GetDeleteCommand(True).Clone()
                _Conn.UpdateCommand = _ComBuilder.GetUpdateCommand(True).Clone()

                ' Filled from the header table itself, so its columns appear in the same order as
                ' the destination table. SqlBulkCopy depends on this, because no column mappings
                ' are set.
                Dim _data As New DataTable(p.a(917068278))

                _Conn.Fill(_data)

                ' Builds one new row per source row. The four fixed columns are set first, and the
                ' source's columns are then copied by name.
                For Each d As DataRow In tb.Rows
                    Dim _dr As DataRow = _data.NewRow
                    _dr(p.a(917068229)) = folContable
                    _dr(p.a(917077602)) = 0
                    _dr(p.a(917068242)) = fecha
                    _dr(p.a(917068195)) = p.a(917068209)

                    ' A missing column name makes the DataRow indexer throw, which aborts the
                    ' whole save. A source column that shares a name with one of the four fixed
                    ' columns overwrites the fixed value set above.
                    For Each _Col As DataColumn In d.Table.Columns
                        _dr(_Col.ColumnName) = d(_Col.ColumnName)
                    Next

                    _data.Rows.Add(_dr)
                Next
                ' All new rows go to the server in one bulk copy, and UpdateBulk then runs once
                ' over the table for this book id.
                BulkIns(BookName, _data)
                UpdateBulk(BookName)
            End Using


            Return 1
        Catch ex As Exception
            ' The message is written to the console and also carried by the rethrown exception,
            ' which reaches the message box in DescargarCatalogosCfdi33.
            Dim msg = String.Format(p.a(917068170), BookName, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

    ''' <summary>
    ''' Opens its own connection and runs a single command built from a fixed prefix followed by the
    ''' book's header table name.
    ''' </summary>
    Public Sub TruncateLista(BookName As String)
        Dim HeaderTableName = New CLS_MAESTRA With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}.GetHeaderTableName(BookName)
        Dim TableName As String
        TableName = HeaderTableName

        Dim Connection As New System.Data.SqlClient.SqlConnection
        Connection.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        Connection.Open()

        Dim Command As System.Data.SqlClient.SqlCommand
        Command = New System.Data.SqlClient.SqlCommand(p.a(917068136) & TableName, Connection)
        Command.ExecuteNonQuery()

        Connection.Close()
    End Sub

    ''' <summary>
    ''' Writes every row of dt into the book's header table in one SqlBulkCopy call on the system
    ''' connection string.
    ''' </summary>
    Public Sub BulkIns(BookName As String, dt As DataTable)
        Dim HeaderTableName = New CLS_MAESTRA With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}.GetHeaderTableName(BookName)
        Dim TableName As String
        TableName = HeaderTableName

        ' With no column mappings, columns are matched by position. dt must therefore follow the
        ' destination's column order, which the table filled in SaveCatalogo does.
        Using _BulkCopy As New SqlClient.SqlBulkCopy(PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            _BulkCopy.DestinationTableName = TableName
            _BulkCopy.WriteToServer(dt)
            _BulkCopy.Close()
        End Using

    End Sub
    ''' <summary>
    ''' Runs a single command over the book's header table after the bulk insert. The command is put
    ''' together from fixed pieces, the table name (used twice) and the book id.
    ''' </summary>
    Public Sub UpdateBulk(BookName As String)
        Dim HeaderTableName = New CLS_MAESTRA With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}.GetHeaderTableName(BookName)
        Dim TableName As String
        TableName = HeaderTableName

        Dim IdLibro = New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBook(BookName).Id

        Dim Connection As New System.Data.SqlClient.SqlConnection
        Connection.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        Connection.Open()

        Dim CommandString As String
        ' For a book with id 42 on header table T, the command reads prefix & T & middle & T &
        ' suffix & 42.
        CommandString = p.a(917068158) & TableName & p.a(917068108) & TableName & p.a(917068009) & IdLibro
        Dim Command As System.Data.SqlClient.SqlCommand
        Command = New System.Data.SqlClient.SqlCommand(CommandString, Connection)
        Command.ExecuteNonQuery()

        Connection.Close()

    End Sub

    ''' <summary>
    ''' For each series' book, rebinds one field in detail section "D" to a product binding field,
    ''' resolves its binding table through CLS_ProductBAL, makes it writable and definitive, and
    ''' saves it. Series whose template lacks the field are skipped.
    ''' </summary>
    Public Sub BindingPorcentajeIVAPrefactura()
        Dim _Book As New CoreFoundation.eBook.BusinessLayer.CLS_Book
        Dim serie_Bal As New CLS_SerieBAL

        For Each serieInf In serie_Bal.GetSeries()
            Dim bookDF As CLS_BookInfo = _Book.GetBook(serieInf.BookId)
            Dim fieldX = New CLS_Template_Fields

            ' This field name is also the one formatted by the second call on the p.a(917075314)
            ' section in ActualizarBooksCFDI33.
            fieldX.FieldName = p.a(917067019)
            fieldX.SectionType = "D"c
            fieldX.TemplateId = bookDF.TemplateId
            Dim Fields = CLS_Template_Fields.FindBy(fieldX)
            Dim BindingProdBAL = New DefaultBooks.CLS_ProductBAL
            If Fields IsNot Nothing Then
                If Fields.Count > 0 Then
                    fieldX = Fields.Item(0)
                    ' BindingField must be set before GetBindingTable is called, because the table
                    ' is resolved from that value.
                    fieldX.BindingField = p.a(917068019)
                    fieldX.BindingTable = BindingProdBAL.GetBindingTable(fieldX.BindingField)
                    fieldX.Read_Only = False
                    fieldX.Definitive = True
                    fieldX.Save()
                End If
            End If
        Next


    End Sub
    ''' <summary>
    ''' Formats one field on the template of every series returned by GetSeries. A template shared
    ''' by several series is found and saved once for each of them. Hide and isMandatory are always
    ''' overwritten, while the optional values are applied only when they are given.
    ''' </summary>
    Private Sub AddFieldFormatCfdi(ByVal secType As String, ByVal fieldName As String,
                                      ByVal hideField As Boolean, ByVal isMandatoryField As Boolean, ByVal defVal As String, ByVal description As String,
                                      ByVal formula As String, Optional xcord As Integer = 0, Optional ycord As Integer = 0)
        Dim _Book As New CoreFoundation.eBook.BusinessLayer.CLS_Book
        Dim serie_Bal As New CLS_SerieBAL

        For Each serieInf In serie_Bal.GetSeries()
            Dim bookDF As CLS_BookInfo = _Book.GetBook(serieInf.BookId)
            Dim fieldX = New CLS_Template_Fields

            fieldX.FieldName = fieldName
            ' CChar keeps only the first character of secType, which must match the one-character
            ' SectionType of the template field.
            fieldX.SectionType = CChar(secType)
            fieldX.TemplateId = bookDF.TemplateId
            Dim Fields = CLS_Template_Fields.FindBy(fieldX)

            If Fields IsNot Nothing Then
                If Fields.Count > 0 Then
                    fieldX = Fields.Item(0)
                    fieldX.Hide = hideField
                    fieldX.isMandatory = isMandatoryField

                    ' A null or empty default value, description or formula keeps whatever the
                    ' field already has.
                    If Not String.IsNullOrEmpty(defVal) Then
                        fieldX.DefaultValue = defVal
                    End If

                    If Not String.IsNullOrEmpty(description) Then
                        fieldX.Description = description
                    End If

                    If Not String.IsNullOrEmpty(formula) Then
                        fieldX.Formula = formula
                    End If

                    ' The optional coordinates default to 0, and zero or negative values leave the
                    ' field's position unchanged.
                    If xcord > 0 Then fieldX.Coord_X = xcord
                    If ycord > 0 Then fieldX.Coord_Y = ycord

                    fieldX.Save()
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same as AddFieldFormatCfdi, except that the change is limited to series whose operation type
    ''' is Egreso.
    ''' </summary>
    Private Sub AddFieldFormatCfdiEgreso(ByVal secType As String, ByVal fieldName As String,
                                     ByVal hideField As Boolean, ByVal isMandatoryField As Boolean, ByVal defVal As String, ByVal description As String,
                                     ByVal formula As String, Optional xcord As Integer = 0, Optional ycord As Integer = 0)
        Dim _Book As New CoreFoundation.eBook.BusinessLayer.CLS_Book
        Dim serie_Bal As New CLS_SerieBAL

        For Each Serie As CLS_SerieInfo In serie_Bal.GetSeries()
            Dim bookDF As CLS_BookInfo = _Book.GetBook(Serie.BookId)
            Dim fieldX = New CLS_Template_Fields

            ' Series of any other type are skipped, although their book has already been read.
            If Serie.OperationType = TypeCFD.Egreso Then
                fieldX.FieldName = fieldName
                fieldX.SectionType = CChar(secType)
                fieldX.TemplateId = bookDF.TemplateId
                Dim Fields = CLS_Template_Fields.FindBy(fieldX)

                If Fields IsNot Nothing Then
                    If Fields.Count > 0 Then
                        fieldX = Fields.Item(0)
                        fieldX.Hide = hideField
                        fieldX.isMandatory = isMandatoryField

                        If Not String.IsNullOrEmpty(defVal) Then
                            fieldX.DefaultValue = defVal
                        End If

                        If Not String.IsNullOrEmpty(description) Then
                            fieldX.Description = description
                        End If

                        If Not String.IsNullOrEmpty(formula) Then
                            fieldX.Formula = formula
                        End If

                        If xcord > 0 Then fieldX.Coord_X = xcord
                        If ycord > 0 Then fieldX.Coord_Y = ycord

                        fieldX.Save()
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets the operation type on the voucher type found by its description and saves it. Nothing
    ''' happens when no voucher type has that description.
    ''' </summary>
    Private Sub UpdateTipoOperacionTiposComprobante(desc As String, tp As TipoOperacion)
        Dim tb As New CLS_TipoComprobanteBAL

        Dim tp1 As CLS_TipoComprobanteInfo = tb.GetTipoComprobanteByDescription(desc)
        If tp1 IsNot Nothing Then
            tp1.TipoOperacion = tp
            tb.Save(tp1)
        End If

    End Sub


    ''' <summary>
    ''' Creates a child menu option under the parent named ParentName, for this program's code only.
    ''' ActionType chooses how Command is stored. Any exception is discarded, so a menu problem does
    ''' not stop ActualizarBooksCFDI33.
    ''' </summary>
    Public Sub AddItemToMenu(ParentName As String, OptionName As String, ActionType As String, Command As String)
        Try
            Dim ConfgObj As New CLS_MenuInfo
            Dim ConfgBal As New CLS_MENU
            ConfgObj.OptionName = ParentName
            ' Parents are matched by option name together with CLS_Publicadora.Identifier, so
            ' options belonging to other programs are ignored.
            ConfgObj.ProgramCode = BusinessLayer.CLS_Publicadora.Identifier
            Dim MenuCol As List(Of CLS_MenuInfo) = ConfgBal.FindBy(ConfgObj)
            If MenuCol IsNot Nothing Then
                If MenuCol.Count > 0 Then
                    ' When several parents share the name, the first one returned is used.
                    Dim ParentId As Integer = MenuCol(0).Id
                    ConfgObj = New CLS_MenuInfo
                    ConfgObj.ParentId = ParentId
                    ConfgObj.ProgramCode = BusinessLayer.CLS_Publicadora.Identifier
                    ConfgObj.OptionName = OptionName
                    MenuCol = ConfgBal.FindBy(ConfgObj)
                    ' The option is created only when the child lookup returns Nothing.
                    If MenuCol Is Nothing Then

                        ' Only two action types are handled, and any other value creates nothing.
                        Select Case ActionType

                            Case p.a(917067462)
                                ' The first action type stores Command together with a formatted
                                ' argument and no image.
                                ConfgBal.CreateMenuOption(ParentId, OptionName, String.Empty, p.a(917067462), String.Format(p.a(917067968), p.a(917067994)), Command, Nothing, String.Empty, BusinessLayer.CLS_Publicadora.Identifier)

                            Case p.a(917067417)
                                ' The second action type parses Command as an integer, such as the
                                ' subset id passed from ActualizarBooksCFDI33, and attaches the
                                ' PNG bytes of resource _35.
                                ConfgBal.CreateMenuOption(ParentId, OptionName, String.Empty, p.a(917067417), CInt(Command), PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources._35, System.Drawing.Imaging.ImageFormat.Png), String.Empty, BusinessLayer.CLS_Publicadora.Identifier)
                        End Select

                    End If
                End If
            End If
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Adds ItemName as a ribbon element under the group gr for this program, unless it is already
    ''' there. Nothing happens when the ribbon table is empty or the group is not found.
    ''' </summary>
    Private Sub AddItemToRibbon(gr As String, ItemName As String)
        Dim rbconf As New CLS_RibbonConfiguration
        Dim rbconfInfo As New CLS_RibbonConfigurationInfo
        Dim nvoId As Integer
        Dim dt = rbconf.GetSimpleTable
        If dt IsNot Nothing Then
            If dt.Rows.Count > 0 Then
                ' Filters the in-memory ribbon table by group name and program code, then takes
                ' the id column of the first match as the parent id.
                Dim drs = dt.Select(String.Format(p.a(917067950), gr, BusinessLayer.CLS_Publicadora.Identifier))
                If drs.Count > 0 Then
                    nvoId = CInt(drs(0)(p.a(917067920)))
                    ' Checks whether the item already exists under this parent, for the same
                    ' program, so that repeated runs do not add duplicates.
                    Dim rowExists = dt.Select(String.Format(p.a(917067883), ItemName, BusinessLayer.CLS_Publicadora.Identifier, nvoId))
                    If rowExists.Count <= 0 Then
                        'inserta la operación en ribbon
                        Dim menuOptions As DataTable = rbconf.GetOptionMenu
                        rbconfInfo = New CLS_RibbonConfigurationInfo
                        ' Takes the first menu option matching ItemName; column 0 is its id and
                        ' column 1 its description. If none matches, GetValue(0) throws, and the
                        ' exception reaches the Catch in ActualizarBooksCFDI33.
                        Dim drMenu As DataRow = menuOptions.Select(String.Format(p.a(917067820), ItemName)).GetValue(0)
                        Dim nvoMenuId As Integer = drMenu.Item(0)
                        Dim nvaDesc As String = drMenu.Item(1)
                        rbconfInfo.Descripcion = nvaDesc
                        rbconfInfo.ItemType = CLS_RibbonConfigurationInfo.TipoElemento.Elemento
                        rbconfInfo.MenuOptionId = nvoMenuId
                        ' The new element is placed at order 0 under the group's id and tagged
                        ' with this program's code.
                        rbconfInfo.Order = 0
                        rbconfInfo.ParentId = nvoId
                        rbconfInfo.ProgramCode = BusinessLayer.CLS_Publicadora.Identifier
                        rbconf.InsertChild(rbconfInfo)
                    End If

                End If
            End If
        End If
    End Sub
End Class
End Namespace
