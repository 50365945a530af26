' Imports pipe-delimited document files from the configured input folder into SQL Server, then
' files them under a monthly sent folder. ImportDocuments finds each main file whose name ends in
' db.txt and requires its _VU companion. For each one it builds a single T-SQL batch that inserts
' a header row into TblOperacionesGenericas and one TblOperacionesGenericasConceptos row per _VU
' line, and it skips both when the Serie and Folio pair already exists. ReadData turns the main
' file into one field array, and the Id returned by the batch decides whether ImportConceptosInfo
' reads the optional _Det file into a single vehicle record. IsInsideFolder checks that the
' Serie-named destination stays under the monthly folder before the three files are moved there.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL

Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Namespace DataLayer.Interfaces
''' <summary>
''' Instance state is limited to the connection string. ImportDocuments takes its input folder from
''' gSystemConfig and runs its batch against Config.SystemConnectionString.
''' </summary>
Public Class CLS_FilesAgenciasSelneliaDAO

#Region "Constructores"
    ''' <summary>
    ''' Stores the given string through the property with no check, so an empty or Nothing value is
    ''' kept as it is.
    ''' </summary>
    Public Sub New(ByVal SQLConnString As String)
        Me.SQLConnectionString = SQLConnString

    End Sub
#End Region

#Region "Propiedades"
    Private _SQLConnectionString As String
    Public Property SQLConnectionString() As String
        Get
            Return Me._SQLConnectionString
        End Get
        Set(ByVal Value As String)
            Me._SQLConnectionString = Value
        End Set
    End Property
#End Region


#Region "Operaciones "

    ''' <summary>
    ''' Works through every matching file in one pass. A failure on one file is caught inside the
    ''' loop and handed to SetNewMensaje, so the next file is still tried. Missing configuration, a
    ''' missing folder setting or an unreadable folder ends the whole call with an exception.
    ''' </summary>
    Public Sub ImportDocuments()

        Try
            ' gSystemConfig is a global. When it is Nothing, the Else at the bottom throws, and
            ' the outer Catch turns that into the prefixed exception.
            If gSystemConfig IsNot Nothing Then
                If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                    ' Matches names ending in db.txt, such as F001db.txt. The companions
                    ' F001db_VU.txt and F001db_Det.txt end in _VU.txt and _Det.txt, so they are
                    ' never taken as main files. A folder that does not exist makes GetFiles
                    ' throw, and the outer Catch rethrows it.
                    Dim ListaArchivos As String() = IO.Directory.GetFiles(gSystemConfig.InputDirectory, "*db.txt")

                    If ListaArchivos IsNot Nothing Then
                        ' An empty input folder does nothing and raises no error.
                        If ListaArchivos.Length > 0 Then

                            For Each archivo As String In ListaArchivos
                                ' This Try is per file. Anything thrown while reading, building
                                ' SQL, executing or moving for this file lands in the Catch at the
                                ' bottom of the loop, and the next file is processed.
                                Try

                                    Dim Archivo_dic1 As IO.FileInfo = New IO.FileInfo(archivo)

                                    ' With a three-letter extension in the pattern,
                                    ' Directory.GetFiles also matches longer extensions that begin
                                    ' with txt, such as F001db.txtold. This case-insensitive
                                    ' comparison keeps only files whose extension is exactly .txt.
                                    If String.Compare(Archivo_dic1.Extension, ".txt", True) = 0 Then


                                        Dim Archivo_dic1_Path As String = Archivo_dic1.FullName

                                        ' Built by replacing the extension text in the full path,
                                        ' so C:\Carga\F001db.txt becomes C:\Carga\F001db_VU.txt.
                                        ' The _Det path below is built the same way.
                                        Dim Archivo_dic2_Path As String = Replace(Archivo_dic1.FullName, Archivo_dic1.Extension, "_VU.txt")

                                        Dim Archivo_dic3_Path As String = Replace(Archivo_dic1.FullName, Archivo_dic1.Extension, "_Det.txt")

                                        Dim sr1 As IO.StreamReader
                                        Dim sr2 As IO.StreamReader

                                        ' The main file and its _VU file are both required. The
                                        ' _Det file is optional and is looked at only after the
                                        ' insert. Without a _VU file, the Else throws a message
                                        ' that the per-file Catch reports.
                                        If IO.File.Exists(Archivo_dic1_Path) AndAlso IO.File.Exists(Archivo_dic2_Path) Then
                                            ' Both readers are opened before the Try, so the
                                            ' Finally can close them on every path out of the
                                            ' block.
                                            sr1 = New IO.StreamReader(Archivo_dic1_Path, System.Text.Encoding.UTF7)
                                            sr2 = New IO.StreamReader(Archivo_dic2_Path, System.Text.Encoding.UTF7)
                                            Try

                                            If sr1 IsNot Nothing Then
                                                ' ReadData returns the whole file split on pipes, so
                                                ' the file holds one header record. Fields 0 and 5
                                                ' are never read. The code needs at least 112 fields
                                                ' (indices 0 to 111); with fewer, an index error
                                                ' ends this file before any SQL runs, so nothing is
                                                ' written.
                                                Dim registros_dic1() As String = Me.ReadData(sr1)

                                                If registros_dic1 IsNot Nothing Then
                                                    Dim StrBuilder As New System.Text.StringBuilder

                                                    ' @Serie holds field 3, and IF NOT EXISTS tests that
                                                    ' Serie together with the Folio from field 12. When
                                                    ' a re-imported file's pair is already stored, the
                                                    ' whole BEGIN…END block is skipped, header and
                                                    ' concept rows alike.
                                                    StrBuilder.AppendLine(String.Format("DECLARE @{0} VARCHAR(100) = '{1}'", "Serie", Funciones.sqlEscape(registros_dic1(3).Trim)))
                                                    StrBuilder.Append(String.Format("IF NOT EXISTS (SELECT 1 FROM TblOperacionesGenericas WHERE Serie = @Serie AND {0} = '{1}')", "Folio", Funciones.sqlEscape(registros_dic1(12).Trim)))
                                                    StrBuilder.AppendLine(" BEGIN")
                                                    StrBuilder.AppendLine("INSERT INTO TblOperacionesGenericas (")
                                                    ' The column list and the VALUES list below are
                                                    ' positional and must keep the same length and
                                                    ' order: 119 fixed columns, plus up to five optional
                                                    ' ones at the end.
                                                    StrBuilder.Append(String.Format("[{0}]", "Documento"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "IdTipoDocumento"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Serie"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Consecutivo"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "FechaRecepcion"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "EmpresaFiscal"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "RazonSocialFiscal"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Ejecutivo"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Referencia"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "ReferenciaCliente"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "MonedaId"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Folio"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Domicilio"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Numero"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Colonia"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Estado"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Ciudad"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Pais"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "FiscalCP"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "ClienteRFC"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "ClienteCorreo"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "FiscalTelefono"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "AgenteAduanal"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "FormaPago"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "CondicionesPago"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "UsoCFDI"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "NumeroRegistro"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "DocumentoIdentidad"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Tipo"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "FiscalReferencia"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "FechaDocumento"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "FechaVencimientoPago"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "CFDIRelacionado"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "TipoCambio"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "SubTotal"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Descuentos"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Impuesto01Base"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Impuesto01Total"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Tasa"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Impuesto"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Otros"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Adicionales"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Retencion"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Comentarios"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Origen"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Destino"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Booking"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "BL"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Vuelo"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Anticipo"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Detraccion"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Impuesto01Tasa"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "ClienteTotal"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "TipoCambioPago"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Pagado"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "EstatusPago"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "ClienteSerie"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "ClienteFolio"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "FolioSIC"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Complemento"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "PedimentoAduana"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "PedimentoFecha"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "PedimentoConsecutivo"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "PedimentoPatente"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "PedimentoNumero"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "PedimentoAduana2"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "PedimentoFecha2"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "PedimentoPatente2"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "PedimentoNumero2"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Datos1"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Datos2"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Datos3"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Datos4"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Contenedor1"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Contenedor2"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Shipper"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "MasterBL"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "HouseBL"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "MercanciaDescripcion"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "FacturaExportacion"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "FacturaAduanal"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "PagoEnParcialidades"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "PagosParcialidades"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Finalidad"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "DescripcionImpoExportacion"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Cita"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Impo"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Expo"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "CobrarTA"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Regimen"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Distribuidor"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "EmbarqueCliente1"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "EmbarqueCliente2"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "AduanaRazonSocial"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "AduanaDomicilio"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "AduanaCiudad"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "AduanaEstado"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "AduanaPais"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "AduanaCP"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "AduanaNumero"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "AduanaFecha"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "AduanaEpedimento"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "PedimentoFechaPago"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "CuentasAduanas"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "MercanciaEmpaque"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "FacturacionIncoterm"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "FacturacionMedioTransporte"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Volumen"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Volumen2"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "PesoBruto"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "MercanciaPeso"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "MercanciaPesoTotal"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "MercanciaCantidad1"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "MercanciaCantidad2"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "MercanciaCantidad3"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "MercanciaCantidadUMC"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "ImporteFacturaMN"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "ImporteFacturaUSD"))
                                                    StrBuilder.Append(String.Format(", [{0}]", "Tratamiento"))
                                                    ' Optional trailing columns are added only when the
                                                    ' file has the matching field. The same Length tests
                                                    ' are repeated in the VALUES part, so a 114-field
                                                    ' file adds CantidadOriginal and UnidadMedidaClave
                                                    ' to both lists and nothing more. Changing one set
                                                    ' of tests without the other breaks the column count
                                                    ' of the INSERT.
                                                    If registros_dic1.Length > 112 Then
                                                        StrBuilder.Append(String.Format(", [{0}]", "CantidadOriginal"))
                                                    End If
                                                    If registros_dic1.Length > 113 Then
                                                        StrBuilder.Append(String.Format(", [{0}]", "UnidadMedidaClave"))
                                                    End If
                                                    If registros_dic1.Length > 114 Then
                                                        StrBuilder.Append(String.Format(", [{0}]", "CantidadFraccion"))
                                                    End If
                                                    If registros_dic1.Length > 115 Then
                                                        StrBuilder.Append(String.Format(", [{0}]", "UnidadComercial"))
                                                    End If
                                                    If registros_dic1.Length > 116 Then
                                                        StrBuilder.Append(String.Format(", [{0}]", "ValorDolares"))
                                                    End If
                                                    StrBuilder.Append(")"c)
                                                    StrBuilder.Append(" VALUES (")
                                                    ' Values follow the column order above, not the
                                                    ' file's field numbers. Up to the 40th column,
                                                    ' position and field index agree, except that the
                                                    ' 5th position takes the current time instead of
                                                    ' field 5.
                                                    StrBuilder.Append(String.Format("'{0}'", Funciones.sqlEscape(registros_dic1(1).Trim)))
                                                    ' Val reads the leading number of the text and gives
                                                    ' 0 for empty or non-numeric input, so 7A becomes 7
                                                    ' and ABC becomes 0. CStr turns that Double back
                                                    ' into text before it is quoted.
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(CStr(Val(registros_dic1(2).Trim)))))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(3).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(CStr(Val(registros_dic1(4).Trim)))))
                                                    ' FechaRecepcion is the time of this run, written as
                                                    ' year-month-day with a 24-hour clock, rather than
                                                    ' any field of the file.
                                                    StrBuilder.Append(String.Format(", '{0}'", Format(Now, "yyyy-MM-dd HH:mm:ss")))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(6).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(7).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(8).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(9).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(10).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(CStr(Val(registros_dic1(11).Trim)))))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(12).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(13).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(14).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(15).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(16).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(17).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(18).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(19).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(20).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(21).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(22).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(23).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(24).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(25).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(26).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(27).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(28).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(29).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(30).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(31).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(32).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(33).Trim)))
                                                    ' TipoCambio through Impuesto, columns 34 to 40,
                                                    ' take numbers through Val and are still written
                                                    ' inside quotes.
                                                    StrBuilder.Append(String.Format(", '{0}'", Val(registros_dic1(34).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Val(registros_dic1(35).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Val(registros_dic1(36).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Val(registros_dic1(37).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Val(registros_dic1(38).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Val(registros_dic1(39).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Val(registros_dic1(40).Trim)))
                                                    ' Otros and Adicionales are always sent as 0. From
                                                    ' the 43rd column on, each value therefore comes
                                                    ' from two fields earlier: Retencion, the 43rd
                                                    ' column, reads field 41.
                                                    StrBuilder.Append(String.Format(", '{0}'", 0))
                                                    StrBuilder.Append(String.Format(", '{0}'", 0))
                                                    StrBuilder.Append(String.Format(", '{0}'", Val(registros_dic1(41).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(42).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(43).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(44).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(45).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(46).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(47).Trim)))
                                                    ' Anticipo through TipoCambioPago, columns 50 to 54,
                                                    ' read fields 48 to 52 as numbers, keeping the
                                                    ' offset of two.
                                                    StrBuilder.Append(String.Format(", '{0}'", Val(registros_dic1(48).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Val(registros_dic1(49).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Val(registros_dic1(50).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Val(registros_dic1(51).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Val(registros_dic1(52).Trim)))
                                                    ' Pagado, EstatusPago and Complemento get 0, and
                                                    ' ClienteSerie, ClienteFolio and FolioSIC get empty
                                                    ' strings. That raises the offset to eight:
                                                    ' PedimentoAduana, the 61st column, reads field 53.
                                                    StrBuilder.Append(String.Format(", '{0}'", 0))
                                                    StrBuilder.Append(String.Format(", '{0}'", 0))
                                                    StrBuilder.Append(String.Format(", '{0}'", String.Empty))
                                                    StrBuilder.Append(String.Format(", '{0}'", String.Empty))
                                                    StrBuilder.Append(String.Format(", '{0}'", String.Empty))
                                                    StrBuilder.Append(String.Format(", '{0}'", 0))
                                                    ' Columns 61 to 107 are text taken from fields 53 to
                                                    ' 99 in order. For example, Tratamiento's neighbour
                                                    ' Volumen is column 108, so the last text column
                                                    ' here, MercanciaEmpaque's group, ends at field 99.
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(53).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(54).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(55).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(56).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(57).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(58).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(59).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(60).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(61).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(62).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(63).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(64).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(65).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(66).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(67).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(68).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(69).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(70).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(71).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(72).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(73).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(74).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(75).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(76).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(77).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(78).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(79).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(80).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(81).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(82).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(83).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(84).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(85).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(86).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(87).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(88).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(89).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(90).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(91).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(92).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(93).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(94).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(95).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(96).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(97).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(98).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(99).Trim)))
                                                    ' Volumen through ImporteFacturaUSD, columns 108 to
                                                    ' 118, come from fields 100 to 110 as numbers.
                                                    ' Tratamiento then takes field 111 as text.
                                                    StrBuilder.Append(String.Format(", '{0}'", Val(registros_dic1(100).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Val(registros_dic1(101).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Val(registros_dic1(102).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Val(registros_dic1(103).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Val(registros_dic1(104).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Val(registros_dic1(105).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Val(registros_dic1(106).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Val(registros_dic1(107).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Val(registros_dic1(108).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Val(registros_dic1(109).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Val(registros_dic1(110).Trim)))
                                                    StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(111).Trim)))
                                                    If registros_dic1.Length > 112 Then
                                                        ' CantidadOriginal and ValorDolares are written
                                                        ' without quotes, unlike the numbers in the fixed
                                                        ' part of the list.
                                                        StrBuilder.Append(String.Format(", {0}", Val(registros_dic1(112).Trim)))
                                                    End If
                                                    If registros_dic1.Length > 113 Then
                                                        StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(113).Trim)))
                                                    End If
                                                    If registros_dic1.Length > 114 Then
                                                        StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(114).Trim)))
                                                    End If
                                                    If registros_dic1.Length > 115 Then
                                                        StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(registros_dic1(115).Trim)))
                                                    End If
                                                    If registros_dic1.Length > 116 Then
                                                        StrBuilder.Append(String.Format(", {0}", Val(registros_dic1(116).Trim)))
                                                    End If
                                                    ' Closes the VALUES list of the header insert.
                                                    ' Everything added after this point still runs
                                                    ' inside the same IF block.
                                                    StrBuilder.Append(")" & vbCrLf)
                                                    StrBuilder.ToString()
                                                    ' T-SQL variables are scoped to the batch, not to
                                                    ' the BEGIN block, so @OperacionId is declared even
                                                    ' when the duplicate check skips the block. In that
                                                    ' case it stays NULL, and the final SELECT yields 0.
                                                    StrBuilder.AppendLine("DECLARE @OperacionId INT")
                                                    ' Read right after the header insert, so it holds
                                                    ' that insert's identity before any concept row is
                                                    ' written.
                                                    StrBuilder.AppendLine("SET @OperacionId = SCOPE_IDENTITY()")

                                                    ' Each line of the _VU file becomes one concept
                                                    ' insert tied to the header through @OperacionId. An
                                                    ' empty _VU file gives a header with no concepts.
                                                    While Not sr2.EndOfStream
                                                        Dim vehUsadoAnterior As String = sr2.ReadLine()
                                                        ' Field 0 of each line is ignored and fields 1 to 19
                                                        ' are read, so a line needs at least 20
                                                        ' pipe-separated parts. A blank line splits into a
                                                        ' single part, and the index error abandons the
                                                        ' whole file; since no SQL has run yet, nothing is
                                                        ' written for it.
                                                        Dim datos_Registros_VehUsado() As String = Split(vehUsadoAnterior, "|")

                                                        ' There are 22 columns after OperacionId. The three
                                                        ' provider columns always get empty strings, so file
                                                        ' fields and positions part there: NumeroPedimento
                                                        ' reads field 14 and Observaciones reads field 19.
                                                        StrBuilder.AppendLine("INSERT INTO TblOperacionesGenericasConceptos (")
                                                        StrBuilder.Append(String.Format("[{0}]", "OperacionId"))
                                                        StrBuilder.Append(String.Format(", [{0}]", "Cantidad"))
                                                        StrBuilder.Append(String.Format(", [{0}]", "IdConcepto"))
                                                        StrBuilder.Append(String.Format(", [{0}]", "Codigo"))
                                                        StrBuilder.Append(String.Format(", [{0}]", "Descripcion"))
                                                        StrBuilder.Append(String.Format(", [{0}]", "Unidad"))
                                                        StrBuilder.Append(String.Format(", [{0}]", "FacCveUnidad"))
                                                        StrBuilder.Append(String.Format(", [{0}]", "Precio"))
                                                        StrBuilder.Append(String.Format(", [{0}]", "SubTotal"))
                                                        StrBuilder.Append(String.Format(", [{0}]", "Descuentos"))
                                                        StrBuilder.Append(String.Format(", [{0}]", "Tasa"))
                                                        StrBuilder.Append(String.Format(", [{0}]", "Impuesto"))
                                                        StrBuilder.Append(String.Format(", [{0}]", "Importe"))
                                                        StrBuilder.Append(String.Format(", [{0}]", "FacCveProdServ"))
                                                        StrBuilder.Append(String.Format(", [{0}]", "ProveedorNombre"))
                                                        StrBuilder.Append(String.Format(", [{0}]", "ProveedorDocumento"))
                                                        StrBuilder.Append(String.Format(", [{0}]", "ProveedorXml"))
                                                        StrBuilder.Append(String.Format(", [{0}]", "NumeroPedimento"))
                                                        StrBuilder.Append(String.Format(", [{0}]", "Pedimento"))
                                                        StrBuilder.Append(String.Format(", [{0}]", "Aduana"))
                                                        StrBuilder.Append(String.Format(", [{0}]", "FechaPedimento"))
                                                        StrBuilder.Append(String.Format(", [{0}]", "FacNoIdentificacion"))
                                                        StrBuilder.Append(String.Format(", [{0}])", "Observaciones"))
                                                        StrBuilder.Append(" VALUES")
                                                        StrBuilder.Append(" (@OperacionId")
                                                        ' Cantidad, IdConcepto and the amounts in fields 7
                                                        ' to 12 go through Val, so non-numeric text in those
                                                        ' fields becomes 0.
                                                        StrBuilder.Append(String.Format(", '{0}'", Val(datos_Registros_VehUsado(1).Trim)))
                                                        StrBuilder.Append(String.Format(", '{0}'", Val(datos_Registros_VehUsado(2).Trim)))
                                                        StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(datos_Registros_VehUsado(3).Trim)))
                                                        StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(datos_Registros_VehUsado(4).Trim)))
                                                        StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(datos_Registros_VehUsado(5).Trim)))
                                                        StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(datos_Registros_VehUsado(6).Trim)))
                                                        StrBuilder.Append(String.Format(", '{0}'", Val(datos_Registros_VehUsado(7).Trim)))
                                                        StrBuilder.Append(String.Format(", '{0}'", Val(datos_Registros_VehUsado(8).Trim)))
                                                        StrBuilder.Append(String.Format(", '{0}'", Val(datos_Registros_VehUsado(9).Trim)))
                                                        StrBuilder.Append(String.Format(", '{0}'", Val(datos_Registros_VehUsado(10).Trim)))
                                                        StrBuilder.Append(String.Format(", '{0}'", Val(datos_Registros_VehUsado(11).Trim)))
                                                        StrBuilder.Append(String.Format(", '{0}'", Val(datos_Registros_VehUsado(12).Trim)))
                                                        StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(datos_Registros_VehUsado(13).Trim)))
                                                        StrBuilder.Append(String.Format(", '{0}'", String.Empty))
                                                        StrBuilder.Append(String.Format(", '{0}'", String.Empty))
                                                        StrBuilder.Append(String.Format(", '{0}'", String.Empty))
                                                        StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(datos_Registros_VehUsado(14).Trim)))
                                                        StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(datos_Registros_VehUsado(15).Trim)))
                                                        StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(datos_Registros_VehUsado(16).Trim)))
                                                        StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(datos_Registros_VehUsado(17).Trim)))
                                                        StrBuilder.Append(String.Format(", '{0}'", Funciones.sqlEscape(datos_Registros_VehUsado(18).Trim)))
                                                        StrBuilder.Append(String.Format(", '{0}')", Funciones.sqlEscape(datos_Registros_VehUsado(19).Trim)))
                                                        StrBuilder.AppendLine()
                                                        ' Each concept insert ends with its own semicolon
                                                        ' line, which separates it from the next INSERT in
                                                        ' the batch.
                                                        StrBuilder.Append(";")
                                                        StrBuilder.AppendLine()

                                                    End While
                                                    ' END closes the IF NOT EXISTS block opened before
                                                    ' the header, so the duplicate check also covers
                                                    ' every concept row.
                                                    StrBuilder.AppendLine("END")

                                                    ' The readers are closed before the files are moved,
                                                    ' since an open handle keeps File.Move from taking
                                                    ' the file. The Finally closes them again on every
                                                    ' path.
                                                    sr1.Close()
                                                    sr2.Close()

                                                    ' The header text built above is wrapped with SET
                                                    ' NOCOUNT ON, which suppresses the row-count message
                                                    ' of each insert, and with XACT_ABORT plus an
                                                    ' explicit transaction around all inserts.
                                                    Dim Sql_Insert As New System.Text.StringBuilder("SET NOCOUNT ON")
                                                    Sql_Insert.AppendLine()
                                                    Sql_Insert.AppendLine("SET XACT_ABORT ON")
                                                    Sql_Insert.AppendLine("BEGIN TRANSACTION")
                                                    Sql_Insert.Append(StrBuilder.ToString)
                                                    Sql_Insert.AppendLine("COMMIT TRANSACTION")
                                                    ' MAX over the row with Id = @OperacionId returns
                                                    ' that Id when the header was inserted in this
                                                    ' batch. When a duplicate was skipped, @OperacionId
                                                    ' is NULL, no row matches, MAX is NULL and ISNULL
                                                    ' turns it into 0.
                                                    Sql_Insert.AppendLine("SELECT ISNULL(MAX(Id), 0)")
                                                    Sql_Insert.AppendLine("FROM TblOperacionesGenericas")
                                                    Sql_Insert.AppendLine("WHERE Serie = @Serie")
                                                    Sql_Insert.AppendLine("AND Id = @OperacionId")
                                                    ' The header, all concept rows and the final SELECT
                                                    ' go to the server as one batch, and the header and
                                                    ' concept rows run in one transaction that any error
                                                    ' rolls back. ISNULL guarantees a number, so CInt
                                                    ' never receives DBNull.
                                                    Dim OperacionId As Integer = CInt(SqlHelper.ExecuteScalar(Sql_Insert.ToString, Config.SystemConnectionString))
                                                    ' Vehicle data from the _Det file is imported only
                                                    ' for a newly inserted header. A duplicate returns
                                                    ' 0, so a rerun does not read the _Det file again.
                                                    If OperacionId > 0 Then
                                                        If IO.File.Exists(Archivo_dic3_Path) Then

                                                            ' Receives the _Det path, the Serie after passing
                                                            ' through sqlEscape, and the new header Id. Errors
                                                            ' raised inside its own Try are reported there and
                                                            ' do not stop the move below.
                                                            ImportConceptosInfo(Archivo_dic3_Path, Funciones.sqlEscape(registros_dic1(3).Trim), OperacionId)
                                                        End If
                                                    End If

                                                    ' The destination is Enviados\<yyyyMM>\<Serie>\
                                                    ' under the input folder, with the month taken from
                                                    ' the current clock, so each month's files gather in
                                                    ' their own folder.
                                                    Dim Enviados_BasePath As String = String.Format("{0}Enviados\{1}\", Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now, "yyyyMM"))
                                                    Dim Enviados_GeneradosPath As String = String.Format("{0}{1}\", Enviados_BasePath, registros_dic1(3).Trim)

                                                    ' The Serie comes from the file and becomes a folder
                                                    ' name. A value such as ..\..\Otro would resolve
                                                    ' outside the monthly folder, so the exception stops
                                                    ' the move and the per-file Catch reports it. The
                                                    ' header is already committed at this point, and the
                                                    ' files stay in the input folder.
                                                    If Not IsInsideFolder(Enviados_BasePath, Enviados_GeneradosPath) Then
                                                        Throw New Exception("La serie del documento no corresponde a una carpeta válida de Enviados")
                                                    End If

                                                    ' CreateDirectory also creates missing parents, so
                                                    ' the Enviados and month folders appear on first
                                                    ' use.
                                                    If Not IO.Directory.Exists(Enviados_GeneradosPath) Then IO.Directory.CreateDirectory(Enviados_GeneradosPath)

                                                    ' Move failures are reported as a message. Files not
                                                    ' yet moved stay in the input folder and are picked
                                                    ' up again next run, where the duplicate check keeps
                                                    ' the header from being inserted twice.
                                                    Try
                                                        ' Target names mirror the input names, for example
                                                        ' F001db.txt, F001db_VU.txt and F001db_Det.txt
                                                        ' inside the Serie folder.
                                                        Dim Archivo_dic101 As String = IO.Path.Combine(Enviados_GeneradosPath, Archivo_dic1.Name)
                                                        Dim Archivo_dic102 As String = IO.Path.Combine(Enviados_GeneradosPath, Replace(Archivo_dic1.Name, Archivo_dic1.Extension, "_VU.txt"))
                                                        Dim Archivo_dic103 As String = IO.Path.Combine(Enviados_GeneradosPath, Replace(Archivo_dic1.Name, Archivo_dic1.Extension, "_Det.txt"))

                                                        ' File.Move without an overwrite option fails when
                                                        ' the target exists, so same-named copies from an
                                                        ' earlier run are deleted first.
                                                        If IO.File.Exists(Archivo_dic101) Then IO.File.Delete(Archivo_dic101)
                                                        If IO.File.Exists(Archivo_dic102) Then IO.File.Delete(Archivo_dic102)
                                                        If IO.File.Exists(Archivo_dic103) Then IO.File.Delete(Archivo_dic103)

                                                        ' The main and _VU files were checked to exist
                                                        ' above, while the _Det file is moved only when
                                                        ' present.
                                                        IO.File.Move(Archivo_dic1_Path, String.Format("{0}{1}", Funciones.mod_path_(Enviados_GeneradosPath), Archivo_dic1.Name))
                                                        IO.File.Move(Archivo_dic2_Path, String.Format("{0}{1}", Funciones.mod_path_(Enviados_GeneradosPath), Replace(Archivo_dic1.Name, Archivo_dic1.Extension, "_VU.txt")))
                                                        If IO.File.Exists(Archivo_dic3_Path) Then
                                                            IO.File.Move(Archivo_dic3_Path, String.Format("{0}{1}", Funciones.mod_path_(Enviados_GeneradosPath), Replace(Archivo_dic1.Name, Archivo_dic1.Extension, "_Det.txt")))
                                                        End If

                                                    Catch err As Exception
                                                        ' Only the move failure is reported. Files already
                                                        ' moved stay moved, and the loop goes on to the next
                                                        ' input file.
                                                        SetNewMensaje(String.Format("Ocurrió el siguiente error: {0}.", err.Message))
                                                    End Try
                                                End If
                                            End If
                                            Finally
                                                sr1.Close()
                                                sr2.Close()
                                            End Try

                                        Else
                                            ' Thrown inside the per-file Try, so the Catch below
                                            ' reports it and the loop continues. Nothing has been
                                            ' written to the database for this file.
                                            Throw New Exception("El documento no contiene archivo de Vehículos usados")
                                        End If
                                    End If ' Archivo_dic1.extensión = .txt
                                Catch ex As Exception
                                    ' Every per-file failure ends here. The message goes to
                                    ' SetNewMensaje, and files that were not moved remain in the
                                    ' input folder for the next run.
                                    SetNewMensaje(String.Format("Ocurrió el siguiente error: {0}.", ex.Message))
                                End Try

                            Next

                        End If
                    End If
                Else
                    ' Leaves the inner logic and reaches the outer Catch, which prefixes the text
                    ' and rethrows it. The same happens for the configuration check below.
                    Throw New Exception("El directorio para guardar los archivos de carga no se ha definido.")
                End If
            Else
                Throw New Exception("Error en objeto Configuración.")
            End If

        Catch ex As Exception

            ' Writes the prefixed text to the console and throws a new exception carrying it. A
            ' missing gSystemConfig, for example, surfaces as An error ocurred:Error en objeto
            ' Configuración.. with the doubled period coming from the format string.
            Dim strMessage As String = String.Format("An error ocurred:{0}.", ex.Message)

            Console.WriteLine(strMessage)

            Throw New Exception(strMessage)

        End Try

    End Sub
    ''' <summary>
    ''' Both paths are made absolute, stripped of trailing separators and given exactly one. That
    ''' way C:\Carga\Enviados\X\ counts as inside C:\Carga\Enviados\, while C:\Carga\EnviadosX\ does
    ''' not, although the raw strings share a prefix. The comparison ignores case, and a candidate
    ''' equal to the base counts as inside.
    ''' </summary>
    Private Function IsInsideFolder(ByVal BasePath As String, ByVal CandidatePath As String) As Boolean
        Dim baseFull As String = IO.Path.GetFullPath(BasePath).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Dim candidateFull As String = IO.Path.GetFullPath(CandidatePath).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) & IO.Path.DirectorySeparatorChar

        Return candidateFull.StartsWith(baseFull, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Reads the whole stream as one record and splits on every pipe, so line breaks are not
    ''' separators: a trailing CRLF stays at the end of the last field, and the callers' Trim
    ''' removes it. An empty file gives a single empty field, so the caller's first index past 0
    ''' throws. Nothing is returned only when the reader is Nothing.
    ''' </summary>
    Private Function ReadData(ByVal ReaderSource As IO.StreamReader) As String()
        Dim Registro_dic1a As String
        Dim Registros_dic1a() As String = Nothing

        If ReaderSource IsNot Nothing Then
            Registro_dic1a = ReaderSource.ReadToEnd

            If Registro_dic1a IsNot Nothing Then
                Registros_dic1a = Registro_dic1a.Split("|"c)
            End If
        End If

        Return Registros_dic1a
    End Function

    ''' <summary>
    ''' Reads the _Det file as one pipe-split record and inserts a single vehicle record linked to
    ''' the generic header. The Serie lookup and the DAO construction happen before the Try, so an
    ''' exception there reaches the caller's per-file Catch and the files are not moved. Errors
    ''' after that point are reported here, and 0 is returned.
    ''' </summary>
    Private Function ImportConceptosInfo(ByVal VehiculosUsados As String, ByVal Documento As String, ByVal idOperacion As Integer) As Integer
        Dim cls_serieDAO As New CLS_SerieDAO()
        ' The BookId of the Serie found here is copied into the vehicle record further down.
        Dim serieInfo As CLS_SerieInfo = cls_serieDAO.GetSerieBySerie(Documento)
        Dim vehiculosUsadosDAO As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos.CLS_VehiculosUsadosDAO()
        Dim vehiculoUsadoInfo As EntityObjects.Complementos.CLS_VehiculoUsadoInfo
        Try

            'Leemos el archivo de VU (Vehiculos usados)
            Dim sr2 As IO.StreamReader = New IO.StreamReader(VehiculosUsados, System.Text.Encoding.UTF7)
            Dim datos_Registros_VehUsado() As String
            Dim srResult As String

            If sr2 IsNot Nothing Then
                srResult = sr2.ReadToEnd
                sr2.Close()
            End If

            If srResult IsNot Nothing Then
                datos_Registros_VehUsado = srResult.Split("|"c)
            End If

            ' Fields 1 to 12 are read and field 0 is ignored, so the _Det record needs at least 13
            ' parts; fewer throws an index error that the Catch reports.
            If datos_Registros_VehUsado IsNot Nothing Then
                vehiculoUsadoInfo = New EntityObjects.Complementos.CLS_VehiculoUsadoInfo

                ' Text fields pass through sqlEscape before they are stored in the entity that
                ' Insert receives.
                vehiculoUsadoInfo.NumeroSerie = Funciones.sqlEscape(datos_Registros_VehUsado(1).Trim)
                vehiculoUsadoInfo.Marca = Funciones.sqlEscape(datos_Registros_VehUsado(2).Trim)
                vehiculoUsadoInfo.Tipo = Funciones.sqlEscape(datos_Registros_VehUsado(3).Trim)
                vehiculoUsadoInfo.NumeroMotor = CStr(IIf(Funciones.sqlEscape(datos_Registros_VehUsado(4).Trim).Length <= 17, Funciones.sqlEscape(datos_Registros_VehUsado(4).Trim), Funciones.sqlEscape(datos_Registros_VehUsado(4).Trim).Substring(0, 17)))
                vehiculoUsadoInfo.ClaveVehicular = Funciones.sqlEscape(datos_Registros_VehUsado(5).Trim)
                vehiculoUsadoInfo.Modelo = Funciones.sqlEscape(datos_Registros_VehUsado(6).Trim)
                vehiculoUsadoInfo.NIV = String.Empty
                vehiculoUsadoInfo.AduanaNumero = Funciones.sqlEscape(datos_Registros_VehUsado(7).Trim)
                ' CDate parses with the current culture and throws on text it cannot read. The
                ' Catch reports that error, and no vehicle row is written.
                vehiculoUsadoInfo.AduanaFecha = CDate(datos_Registros_VehUsado(8).ToString().Trim())
                vehiculoUsadoInfo.Aduana = Funciones.sqlEscape(datos_Registros_VehUsado(9).Trim)
                ' Val followed by CDec turns empty or non-numeric amounts into 0 instead of
                ' failing.
                vehiculoUsadoInfo.MontoAdquisicion = CDec(Val(datos_Registros_VehUsado(10).Trim))
                vehiculoUsadoInfo.Valor = CDec(Val(datos_Registros_VehUsado(11).Trim))
                vehiculoUsadoInfo.MontoEnajenacion = CDec(Val(datos_Registros_VehUsado(12).Trim))
                ' The record links to the generic header through OperacionGenericId, while
                ' OperacionId is fixed at 0.
                vehiculoUsadoInfo.OperacionGenericId = idOperacion
                vehiculoUsadoInfo.OperacionId = 0
                vehiculoUsadoInfo.OperacionBookId = serieInfo.BookId

                ' The only write in this method. Every assignment above has to succeed first, so a
                ' bad field leaves no partial vehicle record.
                vehiculosUsadosDAO.Insert(vehiculoUsadoInfo)

            End If
        Catch ex As Exception
            ' Reports the error and returns 0. The header and concepts are already committed by
            ' then, and the caller still moves the files.
            SetNewMensaje(String.Format("Ocurrió el siguiente error: {0}.", ex.Message))
            Return 0
        End Try

    End Function
#End Region

End Class
End Namespace
