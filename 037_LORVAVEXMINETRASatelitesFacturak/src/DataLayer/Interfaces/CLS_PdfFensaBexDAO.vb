Imports System.IO
Imports System.Text
Imports ExpertPdf

Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common

Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.GLOBAL

Namespace DataLayer.Interfaces
''' <summary>
''' Imports hotel invoice PDFs for the book named by BookName. Each file is converted to text,
''' parsed by fixed rows, columns and labels, queued through Insert and then archived.
''' </summary>
Public Class CLS_PdfFensaBexDAO
    Inherits CLS_GenericSQLInterfaseDAO


#Region " Private Structures "

    ''' <summary>
    ''' Row is a 0-based index into the line array; Col is a 1-based character position, as Mid
    ''' expects.
    ''' </summary>
    Private Structure Point
        Dim Row As Integer
        Dim Col As Integer
        Dim Found As Boolean
    End Structure

#End Region

#Region " Constants "

    ''' <summary>
    ''' Selects the header table both for the defaults row and for GetDocumentId.
    ''' </summary>
    Public Const BookName As String = "FensaBexPlayacarCfg"

#End Region

#Region " Constructors "
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal SQLConnString As String)
        MyBase.New(SQLConnString)
    End Sub

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Realiza la carga de documentos desde un directorio de intercambio.
    ''' <remarks>
    ''' Se hara una busqueda de los archivos de intercambio (.pdf) dentro de un directorio indicado en el archivo de configuracion
    ''' se convertiran los archivos a una version archivos de texto (.txt) de los cuales se obtendra la informacion del documento
    ''' se llenara una estructura de operacion y se hara el insert a la tabla de trabajo de la interface, desde ahi el navegador la
    ''' pondra en linea.
    ''' </remarks>
    ''' </summary>
    Public Sub ImportDocuments()
        Dim vMetodoPago As String
        Dim vRazonSocial As String
        Dim vCalle As String
        Dim vCodigoPostal As String
        Dim vEstado As String
        Dim vFirstConcept As Boolean = True
        Try
            ' Verifico que exista un directorio de configuracion de la interface para buscar el archivo de configuracion XML.
            If Not gSystemConfig Is Nothing Then

                ' Verifico que se tenga un directorio de intercambio de documenetos PDF.
                If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then

                    Dim mColStart, mColEnd As Point
                    ' Declared outside the loop, so when a failure happens before it is set, the
                    ' error handler gets the previous file's archive folder, or "" for the first
                    ' file.
                    Dim mDirectorioCarga As String = ""
                    ' Verifico que se tengan archivos de intercambio.
                    Dim mFiles() As String = Directory.GetFiles(gSystemConfig.InputDirectory, "*.pdf")
                    ' Si se tienen archivos a imporat los paso a txt.
                    If Not mFiles Is Nothing AndAlso mFiles.Length > 0 Then
                        ' Recorro la lista de archivos y los importo uno por uno.
                        For Each mFile As String In mFiles
                            ' Abro el arcvhivo para leer todo su contenido
                            Dim mFileInfo As New FileInfo(mFile)
                            Dim mMasterReader As StreamReader = Nothing
                            Dim mDetailReader As StreamReader = Nothing

                            Try
                                ' Verifico que sea un archivo.
                                If String.Compare(mFileInfo.Extension, ".pdf", True) = 0 Then
                                    Dim mPDFFileName As String = mFileInfo.FullName
                                    Dim mCPOFileName As String = Replace(mFileInfo.FullName, mFileInfo.Extension, ".cpo")
                                    vMetodoPago = ""
                                    vRazonSocial = ""
                                    vCalle = ""
                                    vCodigoPostal = ""
                                    vEstado = ""

                                    ' Paso el archivo PDF a TXT.
                                    mPDFFileName = ConvertPdfToText(mPDFFileName)

                                    ' Verifico el directorio y el archivo Existe.
                                    If File.Exists(mPDFFileName) Then
                                        ' Abro el archivo TXT para que pueda ser leido.
                                        mMasterReader = New StreamReader(mPDFFileName, System.Text.Encoding.UTF8)
                                        If Not mMasterReader Is Nothing Then ' Pudo abrir el archivo para leer.
                                            ' INICIO EL PROCESO DE IMPORTACION
                                            Dim mMasterData As New ArrayList ' Contiene las lineas del archivo.
                                            Dim mDataLine As String = ""
                                            Dim mDataLines() As String

                                            ' Verifico que pueda leer el archivo para importarlo.
                                            If Not mDataLine Is Nothing Then
                                                ' Me salgo de la importacion hasta que no pueda seguir leyendo las lineas del archivo.
                                                Do Until mMasterReader.Peek() < 0
                                                    ' Agrego la nueva fila a la lista.
                                                    mMasterData.Add(mMasterReader.ReadLine())
                                                Loop
                                                ' Closed here so the .txt file can be deleted after
                                                ' archiving.
                                                mMasterReader.Close()

                                                mDataLines = mMasterData.ToArray(GetType(System.String))

                                                ' Realiza la carga de los datos del Maestro a una estructura de operation en la cual se va
                                                ' leyendo el archivo y se van llenando las partes de la estructura.
                                                Dim mInvoice As New eBOOK.DataLayer.CLS_MAESTRA()
                                                mInvoice.ConnectionString = ConnectionString

                                                Dim mTableName As String = mInvoice.GetHeaderTableName(BookName)

                                                If Not String.IsNullOrEmpty(mTableName) Then
                                                    ' Obtengo el nombre del book derivado del nombre del archivo de configuracion XML
                                                    '-----------------------------------------------------

                                                    Dim mStrSQL As String = String.Format("select top 1 * from {0} where num_doc > 0;", mTableName)

                                                    ' Se pone un objeto DataTable en la cual llegaran los datos del documento en la tabla Detalle_OI
                                                    Dim mDatatable As DataTable

                                                    ' Inicializo el DataTable, obteniendo la informacion de los detalles de la tabla Detalle_OP
                                                    mDatatable = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(mStrSQL, CONFIG.SystemConnectionString)

                                                    ' When the header table has no row with num_doc > 0,
                                                    ' nothing is inserted, moved or reported. The PDF
                                                    ' stays in the input folder for the next run and its
                                                    ' .txt stays beside it.
                                                    If Not mDatatable Is Nothing AndAlso mDatatable.Rows.Count > 0 Then

                                                        Dim mSerie As String = mDatatable.Rows(0).Item("Serie").ToString.Trim

                                                        ' Llena la estructura de la informacion del documento parsea los datos obtenidos de los archivos de texto.
                                                        ' Creo la Estructura para grabar la operacion.
                                                        Dim mOperation As New CLS_InterfaseGenericOperationInfo
                                                        With mOperation

                                                            ' Both dates are the import time, not a date taken
                                                            ' from the PDF.
                                                            .FechaFactura = Now()
                                                            .InvoiceDate = Now()
                                                            .CondicionesPago = mDatatable.Rows(0).Item("CondicionesPago").ToString.Trim
                                                            .FolioSerie = mSerie
                                                            .FormaPago = mDatatable.Rows(0).Item("FormaPago").ToString.Trim
                                                            .MetodoPago = mDatatable.Rows(0).Item("MetodoPago")
                                                            .Moneda = "MXN"
                                                            ' Row 6 from column 50, plus the leading number of
                                                            ' the file name. Val stops at the first non-numeric
                                                            ' character and gives 0 when there is none, so
                                                            ' "A100" on row 6 and a file "20567.pdf" yield
                                                            ' "A100/20567".
                                                            .NumeroControl = String.Format("{0}/{1}", GetMappedStringValue(mDataLines, 6, 50, 30), Val(System.IO.Path.GetFileNameWithoutExtension(mPDFFileName)).ToString)
                                                            .NumeroOrden = GetMappedStringValue(mDataLines, 6, 50, 30)

                                                            ' Busco la fecha del folio.
                                                            mColStart = PointOfStringInText(mDataLines, "Fecha de Hoy:")
                                                            ' Starts at the label itself, not after it, so the
                                                            ' stored text includes "Fecha de Hoy:" and at most
                                                            ' the 12 characters that follow.
                                                            .Observaciones3 = IIf(mColStart.Found, GetMappedStringValue(mDataLines, mColStart.Row, mColStart.Col, 25), "")
                                                            ' Busco el nombre del huesped.
                                                            mColStart = PointOfStringInText(mDataLines, "Huesped:")
                                                            ' Also starts at the label, so "Huesped:" is part of
                                                            ' the 50 characters kept.
                                                            .Observaciones4 = IIf(mColStart.Found, GetMappedStringValue(mDataLines, mColStart.Row, mColStart.Col, 50), "")

                                                            ' Paridad stays unchanged when the column is DBNull.
                                                            If Not IsDBNull(mDatatable.Rows(0).Item("Paridad")) Then .Paridad = CDec(mDatatable.Rows(0).Item("Paridad"))


                                                            ' Busco el subtotal.
                                                            mColStart = PointOfStringInText(mDataLines, "Sub Total:")
                                                            .Subtotal = IIf(mColStart.Found, GetMappedDecimalValue(mDataLines, mColStart.Row, mColStart.Col + Len("Sub Total:"), 50), 0)

                                                            ' Busco el PORCENTAJE DE ISH.
                                                            mColStart = PointOfStringInText(mDataLines, "ISH ")
                                                            ' The rate is the single character right after "ISH
                                                            ' " and the amount starts four columns further. With
                                                            ' "ISH " at column 20, the rate is column 24 and the
                                                            ' amount is read from column 28.
                                                            .ISHPorciento = IIf(mColStart.Found, GetMappedDecimalValue(mDataLines, mColStart.Row, mColStart.Col + Len("ISH "), 1), 0)
                                                            ' Busco el MONTO de ISH.
                                                            mColStart = PointOfStringInText(mDataLines, "ISH ")
                                                            .ISHImporte = IIf(mColStart.Found, GetMappedDecimalValue(mDataLines, mColStart.Row, mColStart.Col + Len("ISH ") + 4, 50), 0)

                                                            ' Busco el PORCENTAJE del IVA.
                                                            mColStart = PointOfStringInText(mDataLines, "IVA ")
                                                            ' The rate is the two characters after "IVA ", and
                                                            ' the amount starts four columns past the rate's
                                                            ' start, as with ISH.
                                                            .TasaIva = IIf(mColStart.Found, GetMappedDecimalValue(mDataLines, mColStart.Row, mColStart.Col + Len("IVA "), 2), 0)
                                                            ' Busco el MONTO del IVA.
                                                            mColStart = PointOfStringInText(mDataLines, "IVA ")
                                                            .TotalIva = IIf(mColStart.Found, GetMappedDecimalValue(mDataLines, mColStart.Row, mColStart.Col + Len("IVA ") + 4, 50), 0)

                                                            ' Busco el total.
                                                            mColStart = PointOfStringInText(mDataLines, "TOTAL:")
                                                            .TotalImporte = IIf(mColStart.Found, GetMappedDecimalValue(mDataLines, mColStart.Row, mColStart.Col + Len("TOTAL:"), 50), 0)

                                                            ' Obtiene la información del tipo de comprobante.
                                                            Dim mTipoComprobante As New CLS_TipoComprobanteBAL
                                                            .TipoComprobante = mTipoComprobante.GetTipoComprobanteByClave("F")
                                                            .TipoComprobante.Descripcion = "F"

                                                            ' Cargo ciertos datos desde la tabla Maestra de la interfase.
                                                            ' ------------------------------------------------------------------------------

                                                            ' Obtiene la información de la sucursal.
                                                            Dim mSucursalBAL As New BusinessLayer.CLS_SucursalBAL
                                                            .Sucursal = mSucursalBAL.GetSucursal(CInt(mDatatable.Rows(0).Item("SucursalId")))

                                                            ' Obtiene la información de la serie.
                                                            Dim mSerieBAL As New BusinessLayer.CLS_SerieBAL
                                                            .Serie = mSerieBAL.GetSeriesBySerie(.FolioSerie)

                                                            ' Obtiene la información del cliente.
                                                            ' Busco el RFC del cliente.

                                                            mColStart = PointOfStringInText(mDataLines, "DESCRIPTION")
                                                            If mColStart.Found Then
                                                                mColStart = PointOfStringInText(mDataLines, "DESCRIPTION")
                                                                ' In this layout the RFC is on the row right after
                                                                ' "DESCRIPTION", from column 5.
                                                                .Receptor.Rfc = IIf(mColStart.Found, GetMappedStringValue(mDataLines, mColStart.Row + 1, 5, 50).Trim, "")
                                                                ' Busco la Razon Social del cliente.
                                                                mColStart = PointOfStringInText(mDataLines, "SA DE CV")
                                                                ' The name is row 8 from column 1. When "SA DE CV"
                                                                ' sits on row 9, row 9 is appended, reading
                                                                ' mColStart.Col + 8 characters, e.g. 20 when the
                                                                ' suffix starts at column 12.
                                                                vRazonSocial = GetMappedStringValue(mDataLines, 8, 1, 50) &
                                                                               IIf(mColStart.Found And mColStart.Row = 9, GetMappedStringValue(mDataLines, 9, 1, mColStart.Col + Len("SA DE CV")), "")
                                                                mColEnd = PointOfStringInText(mDataLines, "DESCRIPTION")
                                                                vCodigoPostal = IIf(mColEnd.Found, GetMappedStringValue(mDataLines, mColEnd.Row - 1, mDataLines(mColEnd.Row - 1).Length - 5, 6).Trim, .Receptor.DomicilioFical.CodigoPostal)
                                                                mColEnd = PointOfStringInText(mDataLines, "DESCRIPTION")
                                                                vEstado = IIf(mColEnd.Found, GetMappedStringValue(mDataLines, mColEnd.Row - 1, mDataLines(mColEnd.Row - 1).Length - 8, 3).Trim, "")
                                                                ' Recupero la calle del cliente.
                                                                mColStart.Row = IIf(Not mColStart.Found Or mColStart.Row = 8, 9, mColStart.Row)
                                                                ' Row was reassigned on the line above, so Col is 1
                                                                ' only when "SA DE CV" was not found. Otherwise it
                                                                ' is the column just past the suffix, applied to the
                                                                ' row chosen above, so keep these two lines in this
                                                                ' order.
                                                                mColStart.Col = IIf(Not mColStart.Found Or mColStart.Row = 8, 1, mColStart.Col + Len("SA DE CV"))
                                                                ' Covers rows from the street start through the row
                                                                ' before DESCRIPTION. Only the first row is cut at
                                                                ' Col; later rows are read from column 1 and joined
                                                                ' with a space.
                                                                For StartRow As Integer = mColStart.Row To mColEnd.Row - 1
                                                                    For StartCol As Integer = mColStart.Col To mDataLines(StartRow).Length
                                                                        vCalle = vCalle & Mid(mDataLines(StartRow), StartCol, 1)
                                                                    Next
                                                                    mColStart.Col = 1
                                                                    vCalle = vCalle & " "
                                                                Next
                                                                ' Drops the last nine characters, the span of the
                                                                ' row before DESCRIPTION from which state and postal
                                                                ' code were read. For a 40-character row that is
                                                                ' columns 32 to 40. If the trimmed text is shorter
                                                                ' than nine characters, Mid gets a negative length
                                                                ' and throws.
                                                                vCalle = Mid(vCalle.Trim, 1, Len(vCalle.Trim) - 9)

                                                                ' Paso de forma perezosa el nobre del cliente 1 a 1
                                                                .Receptor.RazonSocial = vRazonSocial
                                                                .Receptor.NombreComercial = vRazonSocial

                                                                ' Domicilio Fiscal archivo (pendientes del Call y
                                                                .Receptor.DomicilioFical.Calle = vCalle.Trim
                                                                .Receptor.DomicilioFical.Estado = vEstado
                                                                .Receptor.DomicilioFical.CodigoPostal = vCodigoPostal
                                                                .Receptor.DomicilioFical.Pais = "México"
                                                            Else
                                                                mColStart = PointOfStringInText(mDataLines, "Conceptos")
                                                                ' In this layout the RFC is on the row just before
                                                                ' "Conceptos", and postal code, state and street end
                                                                ' two rows above it.
                                                                .Receptor.Rfc = IIf(mColStart.Found, GetMappedStringValue(mDataLines, mColStart.Row - 1, 5, 50).Trim, "")
                                                                ' Busco la Razon Social del cliente.
                                                                mColStart = PointOfStringInText(mDataLines, "SA DE CV")
                                                                vRazonSocial = GetMappedStringValue(mDataLines, 8, 1, 50) &
                                                                               IIf(mColStart.Found And mColStart.Row = 9, GetMappedStringValue(mDataLines, 9, 1, mColStart.Col + Len("SA DE CV")), "")
                                                                mColEnd = PointOfStringInText(mDataLines, "Conceptos")
                                                                ' IIf evaluates both arguments, so
                                                                ' mDataLines(mColEnd.Row - 2) is read even when
                                                                ' "Conceptos" is missing. Row is then 0, index -2
                                                                ' throws, and the file goes to the per-file error
                                                                ' handler.
                                                                vCodigoPostal = IIf(mColEnd.Found, GetMappedStringValue(mDataLines, mColEnd.Row - 2, mDataLines(mColEnd.Row - 2).Length - 5, 6).Trim, .Receptor.DomicilioFical.CodigoPostal)
                                                                mColEnd = PointOfStringInText(mDataLines, "Conceptos")
                                                                vEstado = IIf(mColEnd.Found, GetMappedStringValue(mDataLines, mColEnd.Row - 2, mDataLines(mColEnd.Row - 2).Length - 8, 3).Trim, "")
                                                                ' Recupero la calle del cliente.
                                                                mColStart.Row = IIf(Not mColStart.Found Or mColStart.Row = 8, 9, mColStart.Row)
                                                                ' Same rule as in the DESCRIPTION layout: because
                                                                ' Row was already reassigned, Col is 1 only when "SA
                                                                ' DE CV" was not found.
                                                                mColStart.Col = IIf(Not mColStart.Found Or mColStart.Row = 8, 1, mColStart.Col + Len("SA DE CV"))
                                                                For StartRow As Integer = mColStart.Row To mColEnd.Row - 2
                                                                    For StartCol As Integer = mColStart.Col To mDataLines(StartRow).Length
                                                                        vCalle = vCalle & Mid(mDataLines(StartRow), StartCol, 1)
                                                                    Next
                                                                    mColStart.Col = 1
                                                                    vCalle = vCalle & " "
                                                                Next
                                                                vCalle = Mid(vCalle.Trim, 1, Len(vCalle.Trim) - 9)

                                                                ' Paso de forma perezosa el nobre del cliente 1 a 1
                                                                .Receptor.RazonSocial = vRazonSocial
                                                                .Receptor.NombreComercial = vRazonSocial

                                                                ' Domicilio Fiscal archivo (pendientes del Call y
                                                                .Receptor.DomicilioFical.Calle = vCalle
                                                                .Receptor.DomicilioFical.Estado = vEstado
                                                                .Receptor.DomicilioFical.CodigoPostal = vCodigoPostal
                                                                .Receptor.DomicilioFical.Pais = "México"
                                                            End If

                                                            ' Impuestos desglosados
                                                            Dim mImpuestoInfo As New CLS_ImpuestoInfo
                                                            ' Only IVA goes into Impuestos; ISH stays in
                                                            ' ISHPorciento and ISHImporte.
                                                            mImpuestoInfo.Importe = .TotalIva
                                                            mImpuestoInfo.Tasa = .TasaIva
                                                            .Impuestos.Add(mImpuestoInfo)

                                                            .ExpedidoEn = .Sucursal

                                                            .FacturakFileNameTXT = mFileInfo.Name
                                                            .esEditable = CBool(mDatatable.Rows(0).Item("EsEditable"))

                                                            ' Se cargan los detalles del documento, primero se cargara el concepto y luego se cargaran los detalles.
                                                            ' ----------------------------------------------------------------

                                                            ' Primer Concepto el cual llevara insertados diversos detalles.
                                                            mColStart = PointOfStringInText(mDataLines, "Conceptos")
                                                            mColEnd = PointOfStringInText(mDataLines, "Sub Total:")

                                                            vMetodoPago = ""
                                                            vFirstConcept = True
                                                            .Detalle.Clear()

                                                            ' Reads the rows strictly between "Conceptos" and
                                                            ' "Sub Total:". Without "Conceptos" the scan starts
                                                            ' at row 1; without "Sub Total:" the end is -1 and
                                                            ' no lines are added. Columns are fixed: reference
                                                            ' 1-10, description 15-64, first amount 65-86,
                                                            ' second amount 87-108.
                                                            For RowDetail As Integer = mColStart.Row + 1 To mColEnd.Row - 1
                                                                Dim mDetail As New CLS_OperacionDetalleInfo
                                                                mDetail.Observaciones = GetMappedStringValue(mDataLines, RowDetail, 1, 10)
                                                                mDetail.Cantidad = 1
                                                                mDetail.Unidades = "SERVICIO"
                                                                mDetail.Descripcion = GetMappedStringValue(mDataLines, RowDetail, 15, 50)
                                                                mDetail.ExtraNumerico1 = GetMappedDecimalValue(mDataLines, RowDetail, 65, 22)
                                                                mDetail.ExtraNumerico2 = GetMappedDecimalValue(mDataLines, RowDetail, 87, 22)
                                                                mDetail.ValorUnitario = mDetail.ExtraNumerico1
                                                                mDetail.Importe = mDetail.ExtraNumerico1
                                                                ' A line with both amounts non-zero is kept in
                                                                ' Detalle but flagged ExcluirDelCFD, and the first
                                                                ' such line's description becomes MetodoPago.
                                                                mDetail.ExcluirDelCFD = IIf(mDetail.ExtraNumerico1 <> 0 And mDetail.ExtraNumerico2 <> 0, True, False)
                                                                If (mDetail.ExtraNumerico1 <> 0 And mDetail.ExtraNumerico2 <> 0) And vFirstConcept Then
                                                                    vMetodoPago = mDetail.Descripcion
                                                                    vFirstConcept = False
                                                                End If

                                                                .Detalle.Add(mDetail)
                                                            Next

                                                            ' Without such a line, the MetodoPago from the
                                                            ' template row is kept.
                                                            .MetodoPago = IIf(vMetodoPago.Trim <> String.Empty, vMetodoPago, .MetodoPago)

                                                            ' Muevo el archivo PDF al directorio de backup de esta importacion y elimino el archivo TXT.
                                                            '' Genero el Directorio completo de destino de los archivos en el servidor.
                                                            mDirectorioCarga = String.Format("{0}{1}\{2}",
                                                                                       mod_path_(gSystemConfig.InputDirectory),
                                                                                       Format(Now, "_yyyyMM"),
                                                                                       (mSerie & "\"))
                                                            '' Creo el directorio de backup si no existe.
                                                            If Not Directory.Exists(mDirectorioCarga) Then
                                                                Directory.CreateDirectory(mDirectorioCarga)
                                                            End If

                                                            'verificamos que no exista el archivo
                                                            Dim mFullFileNameBack As String = System.IO.Path.Combine(mDirectorioCarga, mFileInfo.Name)

                                                            ' File.Move throws when the target exists, so an
                                                            ' earlier copy with the same name is removed first.
                                                            If System.IO.File.Exists(mFullFileNameBack) Then System.IO.File.Delete(mFullFileNameBack)

                                                            ' The PDF is archived and the .txt deleted before
                                                            ' Insert runs, so if Insert throws, the catch
                                                            ' handles a file that is already gone from the input
                                                            ' folder.
                                                            System.IO.File.Move(mFile, String.Format("{0}{1}", mod_path_(mDirectorioCarga), mFileInfo.Name))

                                                            File.Delete(mPDFFileName)

                                                            ' ------------------------------------------------------------------
                                                            ' Inserta el documento en la tabla, con esto le estaria cediendo el control
                                                            ' de la transferencia al navegador para generar el documento.
                                                            ' ------------------------------------------------------------------
                                                            ' -------------------------------------------------
                                                            Me.Insert(mOperation)
                                                            ' -------------------------------------------------
                                                        End With
                                                    End If

                                                Else
                                                    ' No se tiene la referencia de la tabla de maestro de trabajo.
                                                    Throw New Exception(String.Format("No fue posible encontrar la tabla de encabezado del book {0}", BookName))
                                                End If
                                            End If
                                        End If
                                    Else
                                        Throw New Exception("No encontré la tabla de detalle.")
                                    End If
                                End If
                            Catch ex As Exception
                                If Not mMasterReader Is Nothing Then
                                    mMasterReader.Close()
                                    mMasterReader.Dispose()
                                End If

                                If Not mDetailReader Is Nothing Then
                                    mDetailReader.Close()
                                    mDetailReader.Dispose()
                                End If

                                ' The error is handled here and not rethrown, so the loop
                                ' continues with the next file.
                                Dim friendlyMessage = "ErrorImportacion:" & mFileInfo.Name & ":" & ex.Message
                                ex = New CoreException(ex.Message, friendlyMessage)

                                ' Guardo los archivos erroneos para ser importados
                                CoreException.CoreException_MoverArchivosImportacion_AError(mFileInfo.Name, mDirectorioCarga)

                                ' Enviar correo
                                CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & mFileInfo.Name, "")

                                SetNewMensaje(friendlyMessage)
                            End Try
                        Next
                    End If
                Else
                    Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                End If
            Else
                Throw New Exception("Debe completar la configuración de la interface.")
            End If

        Catch ex As Exception
            Dim mMessageError As String = String.Format("CLS_FilesGenericDAO.ImportDocuments: {0}", ex.Message)
            Console.WriteLine(mMessageError)
            Throw New Exception(mMessageError)
        End Try
    End Sub

    ''' <summary>
    ''' Convierte el stream de un archivo en un arreglo de lineas.
    ''' </summary>
    ''' <param name="mFile">Especifica el archivo ya abierto para lectura.</param>
    ''' <remarks></remarks>
    Private Function SplitDataIntoStrings(ByVal mFile As StreamReader) As String()
        ' Splits the rest of the stream on "|" rather than on line breaks, and returns Nothing
        ' when the reader is Nothing.
        Dim mData As String
        Dim mMasterData As String() = Nothing

        If Not mFile Is Nothing Then
            mData = mFile.ReadToEnd()

            If Not mData Is Nothing Then
                ' Separo las lineas de la data original en arreglos de cadenas.
                mMasterData = mData.Split("|"c)
            End If
        End If

        Return mMasterData
    End Function

    ''' <summary>
    ''' Convierte el PDF a TXT.
    ''' </summary>
    ''' <param name="PdfFileName">Especifica el archivo PDF para abrir y convertir a TXT.</param>
    ''' <remarks></remarks>
    Private Function ConvertPdfToText(ByVal PdfFileName As String) As String
        Dim mTXTFileName As String
        Dim mUnits = 1
        Dim mPageNumber = 1
        Dim mTextFormat As TextLayout = 0
        Dim mKeepLigaturesMode = False
        Dim mEncoding As Encoding = Encoding.UTF8
        Dim mOutputPageLayout = False
        Dim mOwnerPassword As String = String.Empty
        Dim mRemoteConversion As String = Nothing

        Try
            ' Obtengo el nombre del archivo sin extension.
            mTXTFileName = Path.GetFileNameWithoutExtension(PdfFileName)
            ' Obtengo el PATH del archivo y el nombre del archivo con Extension TXT
            mTXTFileName = mod_path_(gSystemConfig.InputDirectory) & mTXTFileName & ".txt"

            ' Create a PdfToTextConverter instance
            Dim toText As New PdfToTextConverter()

            ' Set the conversion license key.
            If mRemoteConversion IsNot Nothing Then
                toText.LicenseKey = mRemoteConversion
            End If

            ' Set Text Layout method, while converting
            ' you can choose between:
            ' toText.TextLayout.StripText
            ' toText.TextLayout.PreserveLayout
            ' To keep lines rendered as in the pdf document, use:
            toText.TextLayout = mTextFormat
            ' Set the measurement unit of leftMargin/rightMargin options.
            toText.Units = mUnits
            toText.PageNumber = mPageNumber
            ' Set to include Page Breaks on the output text file.
            toText.OutputPageLayout = mOutputPageLayout

            ' Convert the file.
            Dim fullText As String = toText.ConvertToText(PdfFileName)
            ' Splits on CR only, so each later piece keeps its leading LF, and Write adds no
            ' break. Lines stay LF-separated while whitespace-only pieces are dropped. The fixed
            ' row numbers used in ImportDocuments (6, 8, 9) count lines of this output with blank
            ' lines already removed.
            Dim tmpArray = fullText.Split(Chr(13))
            ' Overwrites any .txt of the same name left from an earlier run.
            Dim mFileEscritura As New StreamWriter(mTXTFileName)

            For Each mLin As String In tmpArray

                If mLin.Trim <> String.Empty Then
                    mFileEscritura.Write(mLin)
                End If
            Next

            mFileEscritura.Close()
            Return mTXTFileName

        Catch ex As Exception
            Dim mMessageError As String = String.Format("CLS_FensaBexDAO.ConvertPdfToText: {0}", ex.Message)
            Throw New Exception(mMessageError)
        End Try
    End Function

    ''' <summary>
    ''' Scans rows top to bottom and returns the first row containing the text. Row is the 0-based
    ''' index into DataArray, and Col is the 1-based start of the last occurrence in that row
    ''' (InStrRev). When nothing matches, Found is False and Row and Col stay 0, so callers must
    ''' check Found before using them.
    ''' </summary>
    Private Function PointOfStringInText(ByVal DataArray() As String, ByVal StrToFind As String) As Point
        Try
            Dim mResult As Point
            Dim mLen As Integer
            Dim mData As String

            If Not DataArray Is Nothing AndAlso DataArray.Length > 0 Then
                For mRow As Integer = 0 To DataArray.Length - 1
                    mData = DataArray(mRow)
                    mLen = InStrRev(mData, StrToFind)
                    If mLen > 0 Then
                        mResult.Row = mRow
                        mResult.Col = mLen
                        mResult.Found = True
                        Return mResult
                    End If
                Next
            End If

            Return mResult

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Row is a 0-based line index and Col a 1-based column, with Col 0 read as 1. A Col past the
    ''' line end gives "", and a Row outside the array throws, wrapped with this method's name.
    ''' </summary>
    Private Function GetMappedStringValue(ByVal DataArray() As String, ByVal Row As Integer, ByVal Col As Integer, ByVal Len As Integer) As String
        Try
            Dim mResult As String
            Dim mDataLine As String

            If Not DataArray Is Nothing AndAlso DataArray.Length > 0 Then
                mDataLine = DataArray(Row)
                mResult = Mid(mDataLine, IIf(Col = 0, 1, Col), Len)
            Else
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
            End If

            Return mResult.Trim
        Catch ex As Exception
            Dim mMesageError As String = String.Format("CLS_FensaBexDAO.GetMappedStringValue: {0}", ex.Message)
            Throw New Exception(mMesageError)
        End Try
    End Function

    ''' <summary>
    ''' Unlike GetMappedStringValue, Col 0 is not mapped to 1, and Mid throws for a start below 1.
    ''' Thousands commas are removed and Val reads only the leading number, so "  1,234.50 MXN"
    ''' gives 1234.5 and text without digits gives 0.
    ''' </summary>
    Private Function GetMappedDecimalValue(ByVal DataArray() As String, ByVal Row As Integer, ByVal Col As Integer, ByVal Len As Integer) As Decimal
        Try
            Dim mResult As String
            Dim mDataLine As String

            If Not DataArray Is Nothing AndAlso DataArray.Length > 0 Then
                mDataLine = DataArray(Row)
                mResult = Mid(mDataLine, Col, Len).Replace(",", "")
            Else
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
            End If

            Return CDec(Val(mResult))
        Catch ex As Exception
            Dim mMesageError As String = String.Format("CLS_FensaBexDAO.GetMappedDecimalValue: {0}", ex.Message)
            Throw New Exception(mMesageError)
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Returns num_doc of a row with num_doc &gt; 0 from the book's header table, or 0 when there
    ''' is none.
    ''' </summary>
    Public Function GetDocumentId() As Integer
        Try

            Dim mMaestra As New eBOOK.DataLayer.CLS_MAESTRA
            mMaestra.ConnectionString = Me.ConnectionString
            Dim mTableName As String = mMaestra.GetHeaderTableName(BookName)

            If Not String.IsNullOrEmpty(mTableName) Then
                Dim sb As New StringBuilder()

                sb.AppendLine(String.Format("if exists(select top 1 num_doc from {0} where num_Doc > 0)", mTableName))
                sb.AppendLine(String.Format("select top 1 num_doc from {0} where num_Doc > 0;", mTableName))
                sb.AppendLine("else")
                sb.AppendLine("select 0;")

                Return CInt(LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(sb.ToString, ConnectionString))
            Else
                Throw New Exception(String.Format("No pude encontrar la tabla de encabezado del book {0}", BookName))
            End If
        Catch ex As Exception
            Dim mMessageError As String = String.Format("CLS_XMLBrisavanMeridaDAO.GetDocumentId: {0}", ex.Message)
            Console.WriteLine(mMessageError)
            Throw New Exception(mMessageError)
        End Try
    End Function

End Class
End Namespace
