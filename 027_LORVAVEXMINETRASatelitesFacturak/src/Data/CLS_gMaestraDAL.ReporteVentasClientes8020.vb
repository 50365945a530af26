Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book

Namespace Data
    Partial Public Class CLS_gMaestraDAL

        Private Function GetReporteAuxiliarScript1(tipocambio As String) As String
            Dim TablaMaestra2012 As String
            Dim TablaMaestra2013 As String
            Dim TablaMaestra As String

            Dim Constructor = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = _lookupConnectionString}
            TablaMaestra2012 = Constructor.GetHeaderTableName(Global.p.a(917102267))
            TablaMaestra2013 = Constructor.GetHeaderTableName(Global.p.a(917102214))
            TablaMaestra = Constructor.GetHeaderTableName(Global.p.a(917076025))
            Dim miLibro As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            Dim MiLibroData = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book
            Dim ejercicio2012 = MiLibroData.GetBook(Global.p.a(917102267)).Id
            Dim ejercicio2013 = MiLibroData.GetBook(Global.p.a(917102214)).Id
            Dim Script As String = (Global.p.a(917279195) & String.Format(Global.p.a(917279074), TablaMaestra2012) & Global.p.a(917062579) &
                Global.p.a(917262317) &
                String.Format(Global.p.a(917279058), TablaMaestra2012, LORVAVEX.EVRERA.[Global].gUsuario.Login) & Global.p.a(917062579) &
                String.Format(Global.p.a(917279647)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917279608)) & Global.p.a(917062579) &
                String.Format(String.Format(Global.p.a(917279550), TablaMaestra)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917279462)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917279394)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917279339)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917107866)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917279317)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917279282)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280248)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280175)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280144)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280070)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280062)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280011)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917107866)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280030), TablaMaestra2012, tipocambio) & Global.p.a(917062579) &
                String.Format(Global.p.a(917279931), TablaMaestra2012) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280715)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281222), TablaMaestra) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281167)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281143)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281080)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917107866)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280993)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280980)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280920)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280842)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280817)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281769), tipocambio, TablaMaestra2012) & Global.p.a(917062579) &
                Global.p.a(917281707) &
                String.Format(Global.p.a(917250114), TablaMaestra2012, ejercicio2012, LORVAVEX.EVRERA.[Global].gUsuario.Login) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281664), ejercicio2012) & Global.p.a(917062579) &
                String.Format(Global.p.a(917250335), TablaMaestra2013) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281623), tipocambio, TablaMaestra2013) & Global.p.a(917062579) &
                Global.p.a(917250152) &
                String.Format(Global.p.a(917250114), TablaMaestra2013, ejercicio2013, LORVAVEX.EVRERA.[Global].gUsuario.Login) & Global.p.a(917062579) &
                String.Format(Global.p.a(917250073), ejercicio2013) & Global.p.a(917062579) &
                Global.p.a(917261934) &
                String.Format(Global.p.a(917281509), TablaMaestra2012) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280715)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281222), TablaMaestra) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281167)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281143)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281080)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917107866)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280993)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280980)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280920)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280842)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280817)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281769), tipocambio, TablaMaestra2012) & Global.p.a(917062579) &
                Global.p.a(917281335) &
                String.Format(Global.p.a(917250114), TablaMaestra2012, ejercicio2012, LORVAVEX.EVRERA.[Global].gUsuario.Login) & Global.p.a(917062579) &
                String.Format(Global.p.a(917282287), ejercicio2012) & Global.p.a(917062579) &
                String.Format(Global.p.a(917250335), TablaMaestra2013) & Global.p.a(917062579) &
                String.Format(Global.p.a(917282232), tipocambio, TablaMaestra2013) & Global.p.a(917062579) &
                Global.p.a(917250152) &
                String.Format(Global.p.a(917250114), TablaMaestra2013, ejercicio2013, LORVAVEX.EVRERA.[Global].gUsuario.Login) & Global.p.a(917062579) &
                String.Format(Global.p.a(917250073), ejercicio2013) & Global.p.a(917062579) &
                Global.p.a(917254573) &
                String.Format(Global.p.a(917244414), tipocambio) & Global.p.a(917062579)).ToString()
            Return Script

        End Function

        Private Function GetReporteAuxiliarScript2(tipocambio As String) As String
            Dim TablaMaestra2012 As String
            Dim TablaMaestra2013 As String
            Dim TablaMaestra As String
            Dim Constructor = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = _lookupConnectionString}
            TablaMaestra2012 = Constructor.GetHeaderTableName(Global.p.a(917102267))
            TablaMaestra2013 = Constructor.GetHeaderTableName(Global.p.a(917102214))
            TablaMaestra = Constructor.GetHeaderTableName(Global.p.a(917076025))
            Dim miLibro As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            Dim MiLibroData = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book
            Dim ejercicio2012 = MiLibroData.GetBook(Global.p.a(917102267)).Id
            Dim ejercicio2013 = MiLibroData.GetBook(Global.p.a(917102214)).Id

            Dim Script_ As String = (Global.p.a(917279195) & String.Format(Global.p.a(917279074), TablaMaestra2012) & Global.p.a(917062579) &
                Global.p.a(917262317) &
                String.Format(Global.p.a(917282167), TablaMaestra2012, LORVAVEX.EVRERA.[Global].gUsuario.Login) & Global.p.a(917062579) &
                String.Format(Global.p.a(917279647)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917279608)) & Global.p.a(917062579) &
                String.Format(String.Format(Global.p.a(917279550), TablaMaestra)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917279462)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917279394)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917279339)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917107866)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917279317)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917279282)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280248)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280175)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280144)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280070)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280062)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280011)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917107866)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280030), TablaMaestra2012, tipocambio) & Global.p.a(917062579) &
                String.Format(Global.p.a(917279931), TablaMaestra2012) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280715)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281222), TablaMaestra) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281167)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281143)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281080)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917107866)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280993)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280980)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280920)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280842)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280817)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281769), tipocambio, TablaMaestra2012) & Global.p.a(917062579) &
                Global.p.a(917281707) &
                String.Format(Global.p.a(917250114), TablaMaestra2012, ejercicio2012, LORVAVEX.EVRERA.[Global].gUsuario.Login) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281664), ejercicio2012) & Global.p.a(917062579) &
                String.Format(Global.p.a(917250335), TablaMaestra2013) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281623), tipocambio, TablaMaestra2013) & Global.p.a(917062579) &
                Global.p.a(917250152) &
                String.Format(Global.p.a(917250114), TablaMaestra2013, ejercicio2013, LORVAVEX.EVRERA.[Global].gUsuario.Login) & Global.p.a(917062579) &
                String.Format(Global.p.a(917250073), ejercicio2013) & Global.p.a(917062579) &
                Global.p.a(917261934) &
                String.Format(Global.p.a(917281509), TablaMaestra2012) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280715)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281222), TablaMaestra) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281167)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281143)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281080)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917107866)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280993)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280980)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280920)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280842)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280817)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281769), tipocambio, TablaMaestra2012) & Global.p.a(917062579) &
                Global.p.a(917281335) &
                String.Format(Global.p.a(917250114), TablaMaestra2012, ejercicio2012, LORVAVEX.EVRERA.[Global].gUsuario.Login) & Global.p.a(917062579) &
                String.Format(Global.p.a(917282287), ejercicio2012) & Global.p.a(917062579) &
                String.Format(Global.p.a(917250335), TablaMaestra2013) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281623), tipocambio, TablaMaestra2013) & Global.p.a(917062579) &
                Global.p.a(917250152) &
                String.Format(Global.p.a(917250114), TablaMaestra2013, ejercicio2013, LORVAVEX.EVRERA.[Global].gUsuario.Login) & Global.p.a(917062579) &
                String.Format(Global.p.a(917250073), ejercicio2013) & Global.p.a(917062579) &
                Global.p.a(917254573) &
                String.Format(Global.p.a(917244414), tipocambio) & Global.p.a(917062579)).ToString()
            Return Script_

        End Function

        Private Function GetReporteAuxiliarScript3(tipocambio As String) As String
            Dim TablaMaestra2012 As String
            Dim TablaMaestra As String
            Dim Constructor = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = _lookupConnectionString}
            TablaMaestra2012 = Constructor.GetHeaderTableName(Global.p.a(917102267))
            Constructor.GetHeaderTableName(Global.p.a(917102214))
            TablaMaestra = Constructor.GetHeaderTableName(Global.p.a(917076025))
            Dim miLibro As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            Dim MiLibroData = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book
            Dim ejercicio2012 = MiLibroData.GetBook(Global.p.a(917102267)).Id
            Dim ejercicio2013 = MiLibroData.GetBook(Global.p.a(917102214)).Id

            Dim Script As String = (Global.p.a(917282722) & String.Format(Global.p.a(917279074), TablaMaestra2012) & Global.p.a(917062579) &
                Global.p.a(917262317) &
                String.Format(Global.p.a(917282671), TablaMaestra2012, LORVAVEX.EVRERA.[Global].gUsuario.Login) & Global.p.a(917062579) &
                String.Format(Global.p.a(917279647)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917279608)) & Global.p.a(917062579) &
                String.Format(String.Format(Global.p.a(917279550), TablaMaestra)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917279462)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917279394)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917279339)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917107866)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917279317)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917279282)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280248)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280175)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280144)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280070)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280062)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280011)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917107866)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280030), TablaMaestra2012, tipocambio) & Global.p.a(917062579) &
                String.Format(Global.p.a(917275057), TablaMaestra2012) & Global.p.a(917062579) &
                String.Format(Global.p.a(917274845), tipocambio, TablaMaestra2012) & Global.p.a(917062579) &
                Global.p.a(917281707) &
                String.Format(Global.p.a(917250114), TablaMaestra2012, ejercicio2012, LORVAVEX.EVRERA.[Global].gUsuario.Login) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281664), ejercicio2012) & Global.p.a(917062579) &
                Global.p.a(917261934) &
                String.Format(Global.p.a(917275293), TablaMaestra2012) & Global.p.a(917062579) &
                String.Format(Global.p.a(917276091)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281222), TablaMaestra) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281167)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281143)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281080)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917107866)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280993)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280980)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280920)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280842)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917280817)) & Global.p.a(917062579) &
                String.Format(Global.p.a(917281769), tipocambio, TablaMaestra2012) & Global.p.a(917062579) &
                Global.p.a(917281335) &
                String.Format(Global.p.a(917250114), TablaMaestra2012, ejercicio2012, LORVAVEX.EVRERA.[Global].gUsuario.Login) & Global.p.a(917062579) &
                String.Format(Global.p.a(917282287), ejercicio2012) & Global.p.a(917062579) &
                Global.p.a(917254573) &
                String.Format(Global.p.a(917244414), tipocambio) & Global.p.a(917062579)).ToString()
            Return Script

        End Function


        Public Function GerReporteVentasClientes8020GenericScript(ByVal Satellite As Integer, ByVal FieldMaestra As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo.FieldNames) As String
            Try
                Dim Constructor = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                Dim Table As Object = String.Empty
                Dim TableData As String = String.Empty
                Dim HeaderTable As String = String.Empty
                Dim XMLTable As String = String.Empty
                Dim ReportHeaderTable As String = Constructor.GetHeaderTableName(Global.p.a(917074413))

                If Satellite = LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.Enumerados.BOOK_TYPE_SATELLITE.FACTURAK Then

                    Table = Constructor.GetHeaderTableName(String.Format(Global.p.a(917267145), Global.p.a(917102267)))
                    TableData = Global.p.a(917276513)

                    XMLTable = Global.p.a(917276506)
                Else
                    Table = Constructor.GetHeaderTableName(Global.p.a(917102267))
                    TableData = Global.p.a(917276402)

                    XMLTable = Global.p.a(917276332)

                End If

                If ExisteTabla(TableData, ConnectionString) Then
                    HeaderTable = Global.p.a(917101501)
                Else
                    HeaderTable = Global.p.a(917101486)
                End If

                Dim Builder = New Text.StringBuilder

                Builder.AppendLine(String.Format(Global.p.a(917284291), HeaderTable, TableData))
                Builder.AppendLine(Global.p.a(917276229))
                Builder.AppendLine(Global.p.a(917276217))
                Builder.AppendLine(Global.p.a(917101389))
                Builder.AppendLine(Global.p.a(917101380))
                Builder.AppendLine(Global.p.a(917276184))
                Builder.AppendLine(Global.p.a(917277138))
                Builder.AppendLine()
                Builder.AppendLine(Global.p.a(917288135))
                Builder.AppendLine(Global.p.a(917277033))
                Builder.AppendLine()

                Builder.AppendLine(Global.p.a(917276934))
                Builder.AppendLine(String.Format(Global.p.a(917276893), FieldMaestra.RFCReceptor, FieldMaestra.RazonSocialReceptor))
                Builder.AppendLine(Global.p.a(917276811))
                Builder.AppendLine(String.Format(Global.p.a(917276804), FieldMaestra.TipoDeCambio, FieldMaestra.Iva))
                Builder.AppendLine(String.Format(Global.p.a(917276761), FieldMaestra.Iva))
                Builder.AppendLine(Global.p.a(917276707))
                Builder.AppendLine(Global.p.a(917276725))
                Builder.AppendLine(String.Format(Global.p.a(917276804), FieldMaestra.TipoDeCambio, FieldMaestra.Subtotal))
                Builder.AppendLine(String.Format(Global.p.a(917276761), FieldMaestra.Subtotal))
                Builder.AppendLine(Global.p.a(917276686))
                Builder.AppendLine(Global.p.a(917276725))
                Builder.AppendLine(String.Format(Global.p.a(917276804), FieldMaestra.TipoDeCambio, FieldMaestra.Total))
                Builder.AppendLine(String.Format(Global.p.a(917276761), FieldMaestra.Total))
                Builder.AppendLine(Global.p.a(917276695))
                Builder.AppendLine(String.Format(Global.p.a(917277688), Table))
                Builder.AppendLine(String.Format(Global.p.a(917277642), ReportHeaderTable, FieldMaestra.RFCReceptor))
                Builder.AppendLine(Global.p.a(917277612))
                Builder.AppendLine(String.Format(Global.p.a(917277624), FieldMaestra.Origen, FieldMaestra.TipoComprobante))
                Builder.AppendLine(String.Format(Global.p.a(917277589), FieldMaestra.Cancelado, FieldMaestra.FechaFacturacion))
                Builder.AppendLine()
                Builder.AppendLine(Global.p.a(917276934))
                Builder.AppendLine(String.Format(Global.p.a(917276893), FieldMaestra.RFCReceptor, FieldMaestra.RazonSocialReceptor))
                Builder.AppendLine(Global.p.a(917277420))
                Builder.AppendLine(String.Format(Global.p.a(917277432), FieldMaestra.TipoDeCambio, FieldMaestra.Iva))
                Builder.AppendLine(String.Format(Global.p.a(917277363), FieldMaestra.Iva))
                Builder.AppendLine(Global.p.a(917276707))
                Builder.AppendLine(Global.p.a(917276725))
                Builder.AppendLine(String.Format(Global.p.a(917277329), FieldMaestra.TipoDeCambio, FieldMaestra.Subtotal))
                Builder.AppendLine(String.Format(Global.p.a(917277225), FieldMaestra.Subtotal))
                Builder.AppendLine(Global.p.a(917276686))
                Builder.AppendLine(Global.p.a(917276725))
                Builder.AppendLine(String.Format(Global.p.a(917277236), FieldMaestra.TipoDeCambio, FieldMaestra.Total))
                Builder.AppendLine(String.Format(Global.p.a(917277225), FieldMaestra.Total))
                Builder.AppendLine(Global.p.a(917278154))
                Builder.AppendLine(String.Format(Global.p.a(917277688), Table))
                Builder.AppendLine(String.Format(Global.p.a(917277642), ReportHeaderTable, FieldMaestra.RFCReceptor))
                Builder.AppendLine(Global.p.a(917277612))
                Builder.AppendLine(String.Format(Global.p.a(917278175), FieldMaestra.Origen, FieldMaestra.TipoComprobante))
                Builder.AppendLine(String.Format(Global.p.a(917277589), FieldMaestra.Cancelado, FieldMaestra.FechaFacturacion))
                Builder.AppendLine()
                Builder.AppendLine(Global.p.a(917278089))
                Builder.AppendLine(Global.p.a(917278023))
                Builder.AppendLine(Global.p.a(917277989))
                Builder.AppendLine(Global.p.a(917277927))
                Builder.AppendLine(Global.p.a(917286156))
                Builder.AppendLine(Global.p.a(917277816))
                Builder.AppendLine(Global.p.a(917277784))
                Builder.AppendLine()
                Builder.AppendLine(Global.p.a(917286082))
                Builder.AppendLine(Global.p.a(917315679))

                LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(Builder.ToString(), Me.ConnectionString)

                Return XMLTable
            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class
End Namespace
