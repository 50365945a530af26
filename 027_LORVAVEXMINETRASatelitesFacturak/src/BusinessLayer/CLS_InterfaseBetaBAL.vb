' Imports invoices received from outside and copies issued invoice XML files to folders set per
' client. Each instance owns one CLS_ImportCFDBAL set up for received invoices and passes its XML
' table through a property. ImportReceivedCFDs then runs that object's load, validate, import and
' save steps in that order. The shared SaveFile_XML_InputDirectory works apart from any instance:
' it finds the invoice's client and series and, when both qualify, copies the stored XML file into
' the client's folder.
Imports System.Xml
Imports System.IO
Imports LORVAVEX.EVRERA.GLOBAL
Imports CFDFisico
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces

Namespace BusinessLayer
Public Class CLS_InterfaseBetaBAL
    ''' <summary>
    ''' Created in the constructor. Both the property and ImportReceivedCFDs rely on it.
    ''' </summary>
    Private mImportCFDBAL As CLS_ImportCFDBAL
    Public Property ImportCFDXMLTable() As DataTable
        Get
            Return mImportCFDBAL.ImportCFDXMLTable
        End Get
        Set(ByVal value As DataTable)
            mImportCFDBAL.ImportCFDXMLTable = value
        End Set
    End Property

    Public Sub New(OutputDirectory As String)
        mImportCFDBAL = New CLS_ImportCFDBAL(CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas, OutputDirectory)
    End Sub

    ''' <summary>
    ''' The order matters: files are loaded from the configured import path, validated, imported,
    ''' and only then saved while the session is closed.
    ''' </summary>
    Public Sub ImportReceivedCFDs()
        Try
            Call mImportCFDBAL.LoadFilesFromDirectory(gInterfaseBetaConfig.ImportPath)
            Call mImportCFDBAL.ValidateSATRequirements()
            Call mImportCFDBAL.ImportCFDs()
            Call mImportCFDBAL.SaveAndFinishSesion()
        Catch ex As Exception
            Dim ExceptionMessage As String = String.Format("Error en ImportReceivedCFDs(), metodo sin documentar del modulo [InterfaseBetBAL]: {0}", ex.Message)
            Console.WriteLine(ExceptionMessage)

            ' The console line and the thrown exception carry the same text; only the original
            ' exception's message is passed on.
            Throw New Exception(ExceptionMessage)
        End Try

    End Sub
    ''' <summary>
    ''' Runs only when the client is found, its Observaciones is not blank, and the series has
    ''' BookId above 0. In every other case it returns without copying anything.
    ''' </summary>
    Public Shared Sub SaveFile_XML_InputDirectory(GenericSQLOperation As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo, ComprobanteInfo As CLS_ComprobanteInfo)
        Try

            Dim l_ClienteBAL As New CLS_ClienteBAL
            Dim l_ClienteInfo As CLS_ClienteInfo
            Dim l_SerieInfo As CLS_SerieInfo

            ' The RFC is trimmed before the lookup. If no client is found, the method does
            ' nothing.
            l_ClienteInfo = l_ClienteBAL.GetClienteByRfc(ComprobanteInfo.ReceptorRfc.Trim())

            If Not l_ClienteInfo Is Nothing Then
                ' Observaciones holds the destination folder. If it is Nothing, Trim throws, and
                ' the error is wrapped by the Catch below.
                If l_ClienteInfo.Observaciones.Trim() <> String.Empty Then
                    Dim s As New CLS_SerieBAL()
                    l_SerieInfo = s.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                    If l_SerieInfo.BookId > 0 Then

                        ' The source folder is built as output directory \Facturas
                        ' emitidas\XML_SAT\year\month\series\. The year is padded to four digits
                        ' and the month to two, so month 3 becomes 03.
                        Dim DriveC As String = String.Format("{0}\Facturas emitidas\XML_SAT\{1}\{2}\{3}\", PROCNASA.Funciones.mod_path_(gSystemConfig.OutputDirectory), Format(Year(ComprobanteInfo.InvoiceDate), "0000"), Format(Month(ComprobanteInfo.InvoiceDate), "00"), l_SerieInfo.Serie)
                        ' With series "A " and folio 15 the name is "A_FA_15". The series is
                        ' trimmed here but not in the folder path above.
                        Dim FileName As String = String.Format("{0}_FA_{1}", l_SerieInfo.Serie.Trim(), ComprobanteInfo.FolioNumber)

                        If Not Directory.Exists(DriveC) Then Throw New Exception("El directorio XML_SAT No existe")

                        Dim DirectoryOutput As String = PROCNASA.Funciones.mod_path_(l_ClienteInfo.Observaciones)
                        If Not Directory.Exists(DirectoryOutput) Then Directory.CreateDirectory(DirectoryOutput)
                        ' Dir returns the matching name as it is found on disk. That same name is
                        ' used for both the source and the copy, so the copy keeps the on-disk
                        ' name.
                        Dim FileNameReal As String = Dir(DriveC.Trim() + FileName + ".XML", vbNormal)
                        FileCopy(DriveC + FileNameReal, DirectoryOutput + FileNameReal)
                    End If
                End If

            End If
        Catch ex As Exception
            ' Only the message text is passed on; the original exception is not attached.
            Throw New Exception(String.Format("Error en SaveFile_XML_InputDirectory(), metodo sin documentar del modulo [InterfaseBetBAL]: {0}", ex.Message))
        End Try

    End Sub
End Class


End Namespace
