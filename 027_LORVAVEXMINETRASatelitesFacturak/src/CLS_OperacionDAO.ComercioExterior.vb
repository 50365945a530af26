' Saves a foreign-trade complement for an operation as three levels of book rows: one header row,
' one row per goods item and one row per specific description of each item. Each level's Id
' becomes the Master_Id of the level below it. The rows are written in that order through the
' shared field gb, which is replaced by a new book dataset before each insert.
Option Explicit On
Option Strict Off
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Actualizaciones
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

#Region "Metodos Genericos"
#Region "Variables de clase"

#End Region

#End Region

#Region "Metodos Complementos"
#Region "Comercio Exterior"
    ''' <summary>
    ''' Only the first element of OperacionInfo.CCE is read, so at least one element must exist. It
    ''' returns True when every row is written and otherwise lets the exception reach the caller, so
    ''' it never returns False.
    ''' </summary>
    Public Overridable Function InsertCCE(ByVal OperacionInfo As CLS_OperacionInfo) As Boolean

        Dim drBookDataset As DataRow


        Dim Comp As Boolean = False

        Try
            ' The book is loaded with a filter on the operation Id, so its HeaderTable holds only
            ' rows already linked to this operation plus the one added here.
            gb = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_ComercioExteriorBAL.BookName, String.Format("Master_Id = {0}", OperacionInfo.Id))
            drBookDataset = gb.HeaderTable.NewRow
            drBookDataset("Master_Id") = OperacionInfo.Id 'Req
            drBookDataset("Version") = OperacionInfo.CCE(0).Version

            drBookDataset("TipoOperacion") = OperacionInfo.CCE(0).TipoOperacion
            drBookDataset("ClaveDePedimento") = OperacionInfo.CCE(0).ClaveDePedimento
            drBookDataset("CertificadoOrigen") = OperacionInfo.CCE(0).CertificadoOrigen
            drBookDataset("NumCertificadoOrigen") = OperacionInfo.CCE(0).NumCertificadoOrigen

            drBookDataset("NumeroExportadorConfiable") = OperacionInfo.CCE(0).NumeroExportadorConfiable

            drBookDataset("Incoterm") = OperacionInfo.CCE(0).Incoterm
            drBookDataset("Subdivision") = OperacionInfo.CCE(0).Subdivision

            drBookDataset("Observaciones") = OperacionInfo.CCE(0).Observaciones
            drBookDataset("TipoCambioUSD") = OperacionInfo.CCE(0).TipoCambioUSD
            drBookDataset("TotalUSD") = OperacionInfo.CCE(0).TotalUSD

            drBookDataset("CveTransferencia") = OperacionInfo.CCE(0).Emisor.Curp
            drBookDataset("CveTransferecia_r") = OperacionInfo.CCE(0).Receptor.Curp
            drBookDataset("Reg_Isr_Rec") = OperacionInfo.CCE(0).Receptor.NumRegIdTrib
            drBookDataset("Reg_Isr_Dest") = OperacionInfo.CCE(0).Destinatario.NumRegIdTrib

            drBookDataset("rfc_Dest") = OperacionInfo.CCE(0).Destinatario.Rfc
            drBookDataset("Curp_Dest") = OperacionInfo.CCE(0).Destinatario.Curp
            drBookDataset("nombre_c_Dest") = OperacionInfo.CCE(0).Destinatario.Nombre

            drBookDataset("calle_c_Dest") = OperacionInfo.CCE(0).Destinatario.Domicilio.Calle
            drBookDataset("noExterior_c_Dest") = OperacionInfo.CCE(0).Destinatario.Domicilio.NumeroExterior
            drBookDataset("noInterior_c_Dest") = OperacionInfo.CCE(0).Destinatario.Domicilio.NumeroInterior
            drBookDataset("colonia_c_Dest") = OperacionInfo.CCE(0).Destinatario.Domicilio.Colonia
            drBookDataset("localidad_c_Dest") = OperacionInfo.CCE(0).Destinatario.Domicilio.Localidad
            drBookDataset("referencia_c_Dest") = OperacionInfo.CCE(0).Destinatario.Domicilio.Referencia
            drBookDataset("municipio_c_Dest") = OperacionInfo.CCE(0).Destinatario.Domicilio.Municipio
            drBookDataset("estado_c_Dest") = OperacionInfo.CCE(0).Destinatario.Domicilio.Estado
            drBookDataset("pais_c_Dest") = OperacionInfo.CCE(0).Destinatario.Domicilio.Pais
            drBookDataset("codigoPostal_c_Dest") = OperacionInfo.CCE(0).Destinatario.Domicilio.CodigoPostal

            ' The row must be added and Update called before the Id is read below, because the
            ' goods rows need that Id as their Master_Id.
            gb.HeaderTable.Rows.Add(drBookDataset)
            gb.Update()

            ' Devuelve el Id insertado
            Dim drComercio() As DataRow = gb.HeaderTable.Select("Master_Id = " & OperacionInfo.Id)
            ' The last matching row is taken as the new header. For example, if rows with Id 7 and
            ' Id 12 both have this Master_Id, 12 is used.
            Dim intComercio As Integer = CInt(drComercio(drComercio.Length - 1).Item("Id"))
            Dim sec As Integer = 0
            ' Each goods item gets its own dataset filtered on intComercio, so gb always points at
            ' the book for the current level.
            For Each oCCEMerc As CLS_Mercancia In OperacionInfo.CCE(0).Mercancias
                gb = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_MercanciaBAL.BookName, String.Format("Master_Id = {0}", intComercio))
                drBookDataset = gb.HeaderTable.NewRow
                drBookDataset("Master_Id") = intComercio 'Req
                drBookDataset("NoIdentificacion") = oCCEMerc.NoIdentificacion
                drBookDataset("FraccionArancelaria") = oCCEMerc.FraccionArancelaria

                drBookDataset("CantidadAduana") = oCCEMerc.CantidadAduana

                drBookDataset("UnidadAduana") = oCCEMerc.UnidadAduana

                drBookDataset("ValorUnitarioAduana") = oCCEMerc.ValorUnitarioAduana

                drBookDataset("ValorDolares") = oCCEMerc.ValorDolares

                gb.HeaderTable.Rows.Add(drBookDataset)
                gb.Update()
                ' The row at index sec is taken as the one just inserted. With three goods items,
                ' the first pass reads index 0 and the third reads index 2, which assumes the rows
                ' come back in insertion order.
                Dim intMerc As Integer = CInt(gb.HeaderTable.Select("Master_Id = " & intComercio)(sec).Item("Id"))
                For Each oCCEDescEspMerc As CLS_DescripcionEspecifica In oCCEMerc.DescripcionesEspecificas
                    ' Description rows use BookName3 from the complement DAO and are linked
                    ' through intMerc. An item with no descriptions adds nothing here.
                    gb = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(DataLayer.Complementos.CLS_ComercioExteriorDAO.BookName3, String.Format("Master_Id = {0}", intMerc))
                    drBookDataset = gb.HeaderTable.NewRow
                    drBookDataset("Master_Id") = intMerc 'Req
                    drBookDataset("Marca") = oCCEDescEspMerc.Marca
                    drBookDataset("Modelo") = oCCEDescEspMerc.Modelo
                    drBookDataset("SubModelo") = oCCEDescEspMerc.SubModelo
                    drBookDataset("NumeroSerie") = oCCEDescEspMerc.NumeroSerie
                    gb.HeaderTable.Rows.Add(drBookDataset)
                    gb.Update()
                Next
                ' sec is advanced only after an item's descriptions are saved, keeping it equal to
                ' the number of goods rows already inserted.
                sec += 1
            Next

            ' Comp is set only after every level has been written. Rows saved before an exception
            ' stay written, because each Update runs on its own.
            Comp = True
        Catch ex As Exception
            Throw ex
        End Try

        Return Comp

    End Function

#End Region
#End Region

End Class
