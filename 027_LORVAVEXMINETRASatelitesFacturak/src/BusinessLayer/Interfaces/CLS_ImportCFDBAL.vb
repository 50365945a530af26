' Collects invoice files from an input folder and its numbered subfolders into a DataTable held by
' the data-access object, adding one row per file not already listed. Every constructor builds
' that object first, because the connection string, the import table and the progress table are
' read and written straight through it. LoadFilesFromDirectory gathers the top-level files, then
' the files that PoblarSubCarpeta finds through ValidarFolioCarpeta. It may shorten long paths and
' skips files already in the table. For each new file it stores the file's text and a piece cut
' from the file name, and AsignarFolioCarpeta adds the folder's number. Load errors are rethrown
' with a formatted message, while the folder helpers swallow their own errors.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.EVRERA.Data.GeneralTables
Imports System.Globalization
Imports System.IO
Imports System.Windows.Forms

Namespace BusinessLayer.Interfaces

    ''' <summary>
    ''' Define a clase  base para la importación de archivos de facturas recibidas, emitidas, nomina
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class CLS_ImportCFDBAL
        ''' <summary>
        ''' Holds the import and progress tables, so a constructor must create it before any
        ''' delegating property is used.
        ''' </summary>
        Dim DAO_ImportCFDXML As CLS_ImportCFDXMLDAO
        ''' <summary>
        ''' Taken from the clock once, when the instance is created, not each time it is read.
        ''' </summary>
        Dim m_Month As Integer = Now.Month
        Dim m_Year As Integer = Now.Year
        Dim m_SendingEmail As Boolean = False


        Public Sub New(ByVal eCFDDirection As CLS_ComprobanteInfo.eCFDDirection, ByVal sProcessedDirectory As String)
            Me.ProcessedDirectory = sProcessedDirectory
            Me.CFDDirection = eCFDDirection
            Me.DAO_ImportCFDXML = New CLS_ImportCFDXMLDAO(Me.CFDDirection)
        End Sub

        ''' <summary>
        ''' Direction is fixed to received invoices, and True is passed as the second argument to
        ''' the data-access object, unlike in the other constructors.
        ''' </summary>
        Public Sub New(ByVal sProcessedDirectory As String)
            Me.ProcessedDirectory = sProcessedDirectory
            Me.CFDDirection =
          CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
            Me.DAO_ImportCFDXML = New CLS_ImportCFDXMLDAO(Me.CFDDirection, True)

        End Sub

        Public Sub New(ByVal eCFDDirection As CLS_ComprobanteInfo.eCFDDirection,
                   ByVal sProcessedDirectory As String,
                        ByVal ImportStatusCFD As eImportStatusCFD)
            Me.ProcessedDirectory = sProcessedDirectory
            Me.CFDDirection = eCFDDirection
            Me.DAO_ImportCFDXML = New CLS_ImportCFDXMLDAO(Me.CFDDirection, ImportStatusCFD)
        End Sub

        ''' <summary>
        ''' The connection string reaches the data-access object here and can later be replaced
        ''' through ConnectionString, which writes to the same place.
        ''' </summary>
        Public Sub New(ByVal eCFDDirection As CLS_ComprobanteInfo.eCFDDirection,
                  ByVal sProcessedDirectory As String,
                       ByVal ImportStatusCFD As eImportStatusCFD, ByVal ConnString As String)
            Me.ProcessedDirectory = sProcessedDirectory
            Me.CFDDirection = eCFDDirection
            Me.DAO_ImportCFDXML = New CLS_ImportCFDXMLDAO(Me.CFDDirection, ImportStatusCFD, ConnString)
        End Sub

        ''' <summary>
        ''' Agregado para el proceso nuevo de CFDi recibidos mediante correo electronico
        ''' </summary>
        Public Sub New(ByVal eCFDDirection As CLS_ComprobanteInfo.eCFDDirection,
                        ByVal sProcessedDirectory As String,
                        ByVal ImportStatusCFD As eImportStatusCFD,
                        ByVal SoloSat As Boolean)
            Me.ProcessedDirectory = sProcessedDirectory
            Me.CFDDirection = eCFDDirection
            ' Only this constructor sets ValidarSoloEnSAT, so the others leave it False.
            Me.ValidarSoloEnSAT = SoloSat
            Me.DAO_ImportCFDXML = New CLS_ImportCFDXMLDAO(Me.CFDDirection, ImportStatusCFD)
        End Sub
        ''' <summary>
        ''' ProcessedDirectory stays Nothing and CFDDirection stays at the enum's zero value until
        ''' they are set.
        ''' </summary>
        Public Sub New()
            Me.DAO_ImportCFDXML = New CLS_ImportCFDXMLDAO()
        End Sub

        Public Property ConnectionString As String
            Get
                Return Me.DAO_ImportCFDXML.ConnectionString
            End Get
            Set(value As String)
                Me.DAO_ImportCFDXML.ConnectionString = value
            End Set
        End Property


        ''' <summary>
        ''' Contiene la información de la tabla ImportCFDXML.xsd
        ''' </summary>
        Public Property ImportCFDXMLTable() As DataTable
            Get
                ' The table lives in the data-access object, so the rows that
                ' LoadFilesFromDirectory adds are kept there.
                Return Me.DAO_ImportCFDXML.ImportCFDXMLTable
            End Get
            Set(ByVal value As DataTable)
                Me.DAO_ImportCFDXML.ImportCFDXMLTable = value
            End Set
        End Property

        Public Property ProgressTable() As ProgressTableDataTable
            Get
                Return Me.DAO_ImportCFDXML.ProgressTable
            End Get
            Set(ByVal value As ProgressTableDataTable)
                Me.DAO_ImportCFDXML.ProgressTable = value
            End Set
        End Property

        ''' <summary>
        ''' Contiene el directorio de cfd procesados
        ''' </summary>
        Private m_ProcessedDirectory As String
        Public Property ProcessedDirectory() As String
            Get
                Return Me.m_ProcessedDirectory
            End Get
            Set(ByVal value As String)
                Me.m_ProcessedDirectory = value
            End Set
        End Property
        ''' <summary>
        ''' Contiene el directorio temporal en el cual se descomprimen los archivos
        ''' </summary>
        Private m_TempPath As String = IO.Path.Combine(Environment.CurrentDirectory, p.a(917033567))
        Private m_CFDDirection As CLS_ComprobanteInfo.eCFDDirection

        Public Property CFDDirection() As CLS_ComprobanteInfo.eCFDDirection
            Get
                Return Me.m_CFDDirection
            End Get
            Set(ByVal value As CLS_ComprobanteInfo.eCFDDirection)
                Me.m_CFDDirection = value
            End Set
        End Property
        Public Property TempPath() As String
            Get
                Return Me.m_TempPath
            End Get
            Set(ByVal value As String)
                Me.m_TempPath = value
            End Set
        End Property

        ''' <summary>
        ''' Agregado para el proceso nuevo de ICFDi recibidos mediante servicio SAT
        ''' </summary>
        Private m_ValidarSoloEnSAT As Boolean
        Private _activarFtp As Boolean

        Public Property ValidarSoloEnSAT() As Boolean
            Get
                Return Me.m_ValidarSoloEnSAT
            End Get
            Set(ByVal value As Boolean)
                Me.m_ValidarSoloEnSAT = value
            End Set
        End Property

        Public Property ActivarFTP() As Boolean
            Get
                Return Me._activarFtp
            End Get
            Set(ByVal value As Boolean)
                Me._activarFtp = value
            End Set
        End Property

        Public Sub ProcessFacturas()
            Try
                System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo(p.a(917000949))
                ' The loop has no exit condition. It ends only through an exception, such as an
                ' interruption of the sleeping thread, whose message is then shown in a message
                ' box.
                While True
                    System.Threading.Thread.Sleep(5000)
                End While

            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Carga la lista de archivos ubicados en el directorio de facturas recibidas
        ''' </summary>
        Public Function LoadFilesFromDirectory(ByVal InputDirectory As String) As Boolean
            Dim filename, PathAux As String
            Dim afilename() As String
            Dim nRow As System.Data.DataRow

            Try
                ' A null, empty or missing directory raises an exception, which the catch below
                ' wraps and rethrows.
                If (Not String.IsNullOrEmpty(InputDirectory) AndAlso (Directory.Exists(InputDirectory))) Then

                    afilename = Directory.GetFiles(InputDirectory, p.a(917020220))
                    Dim sarhivos As New List(Of String)

                    sarhivos.AddRange(afilename)


                    ' Top-level files come first, then files from qualifying immediate subfolders.
                    ' A file cannot appear in both lists.
                    sarhivos.AddRange(PoblarSubCarpeta(InputDirectory))


                    afilename = sarhivos.ToArray()

                    If (Not afilename Is Nothing) Then
                        If afilename.Length > 0 Then
                            For i As Integer = 0 To afilename.Length - 1
                                filename = afilename(i)
                                If filename.Length > 250 AndAlso filename.LastIndexOf(Path.DirectorySeparatorChar) < 149 Then
                                    ' Paths over 250 characters whose folder part fits within the
                                    ' first 150 characters are cut to the first 150
                                    ' characters plus the last 4, so a 300-character path becomes
                                    ' 154 characters. The file is renamed on disk only when that
                                    ' shorter name is free; otherwise the long path is used
                                    ' unchanged.
                                    PathAux = filename.Substring(0, 150) & filename.Substring(filename.Length - 4, 4)
                                    'validamos si el acortado existe
                                    If Not (New FileInfo(PathAux)).Exists Then
                                        Dim s = filename
                                        Dim d = PathAux
                                        System.IO.File.Move(s, d)
                                        filename = PathAux
                                    End If
                                End If
                                Dim nFileInfo As System.IO.FileInfo
                                Dim drFinds() As DataRow
                                Dim filterExpression As String
                                ' The filter compares the table's path column with the path after
                                ' a fixed substring is removed. Files already present match and
                                ' are skipped, so repeated calls add only new files.
                                filterExpression = String.Format(p.a(917229319), p.a(917229335), filename.Replace(p.a(917073929), String.Empty))
                                drFinds = Me.ImportCFDXMLTable.Select(filterExpression)

                                If (Not drFinds Is Nothing) AndAlso (drFinds.Length = 0) Then

                                    nFileInfo = New System.IO.FileInfo(filename)
                                    ' A listed file may have vanished since the listing, so rows
                                    ' are added only for files still present.
                                    If (nFileInfo.Exists) Then
                                        nRow = Me.ImportCFDXMLTable.NewRow()
                                        nRow.Item(p.a(917229335)) = filename
                                        If Me.ImportCFDXMLTable.Columns.Contains(p.a(917076703)) Then
                                            nRow.Item(p.a(917076703)) = nFileInfo.Name
                                        End If
                                        nRow.Item(p.a(917229305)) = ReadTextFile(nFileInfo.FullName, Nothing)
                                        ' This reads back the name column set above. If the table
                                        ' lacks that column, the lookup throws and the whole load
                                        ' ends through the catch.
                                        Dim NomArch As String = CStr(nRow(p.a(917076703)))
                                        ' All three markers must appear in the name. And evaluates
                                        ' every IndexOf, with no short-circuit.
                                        If NomArch.IndexOf(p.a(917002034)) >= 0 And NomArch.IndexOf(p.a(916994801)) >= 0 And NomArch.IndexOf(p.a(916994761)) >= 0 Then
                                            ' Keeps the text after the second occurrence of the
                                            ' first marker, up to the end marker. For a name
                                            ' A<m>B<m>C<e>D the result is C. If there is no second
                                            ' marker, IndexOf gives -1, +1 makes 0, and the text
                                            ' after the first marker is kept.
                                            Dim aux As String = NomArch.Substring(NomArch.IndexOf(p.a(916994801)) + 1)
                                            aux = aux.Substring(aux.IndexOf(p.a(916994801)) + 1)
                                            ' The end marker may occur only before the cut point,
                                            ' so it is checked again on the shortened text.
                                            If aux.IndexOf(p.a(916994761)) >= 0 Then
                                                aux = aux.Substring(0, aux.IndexOf(p.a(916994761)))
                                                nRow(p.a(917031127)) = aux
                                            End If
                                        End If
                                        ' The folder number must be set before the row is added.
                                        ' This call may also add the folder-number column to the
                                        ' table.
                                        Me.AsignarFolioCarpeta(nFileInfo, nRow)
                                        Me.ImportCFDXMLTable.Rows.Add(nRow)
                                    End If

                                End If
                            Next
                        End If
                    End If
                Else
                    Throw New Exception(p.a(917229258))
                End If

            Catch ex As Exception

                Dim msg As String
                ' The new exception carries only the original message, not the original exception
                ' or its stack trace.
                msg = String.Format(p.a(917229240), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function

        ''' <summary>
        ''' Returns the number after the first underscore when the upper-cased first 11 characters
        ''' of the folder name equal a fixed prefix and that number is positive; every other case
        ''' gives 0. A name of the form PREFIX_25_X gives 25. Names shorter than 11 characters, or a
        ''' non-numeric second part, throw inside the Try and also give 0.
        ''' </summary>
        Private Function ValidarFolioCarpeta(ByVal Carpeta As String) As Integer

            Try
                Dim sDirInfo As New IO.DirectoryInfo(Carpeta)

                If sDirInfo.Exists AndAlso sDirInfo.Name.ToUpper().Substring(0, 11) = p.a(917229165) Then
                    Dim Datos As String() = sDirInfo.Name.Split("_"c)

                    If Datos.Length >= 2 Then
                        ' CInt parses the trimmed text, so " 7 " becomes 7, while zero or a
                        ' negative value returns 0.
                        Return If(CInt(Datos(1).Trim()) > 0, CInt(Datos(1).Trim()), 0)
                    End If
                End If

            Catch ex As Exception

            End Try


            Return 0


        End Function

        ''' <summary>
        ''' Only the immediate subdirectories matching the pattern are scanned, and only those with
        ''' a positive folder number. Their files use the same pattern as the top-level search. An
        ''' exception stops the scan and returns the files gathered so far.
        ''' </summary>
        Private Function PoblarSubCarpeta(ByVal Carpeta As String) As List(Of String)


            Dim sTemp As New List(Of String)

            Try
                Dim ArchivosDirectorios As String() = Directory.GetDirectories(Carpeta, p.a(917229183))
                Dim Archivos As String()

                For I = 0 To ArchivosDirectorios.Length - 1

                    Dim Folio As Integer
                    Folio = ValidarFolioCarpeta(ArchivosDirectorios(I))

                    If (Folio > 0) Then

                        Archivos = Directory.GetFiles(ArchivosDirectorios(I), p.a(917020220))

                        If (Archivos IsNot Nothing AndAlso Archivos.Length > 0) Then
                            sTemp.AddRange(Archivos)
                        End If

                    End If

                Next


            Catch ex As Exception

            End Try

            Return sTemp
        End Function

        ''' <summary>
        ''' The number comes from the file's own folder, so files at the top level get one only if
        ''' the input folder itself qualifies. The Integer column is added to the table the first
        ''' time a qualifying file is seen, and rows without a number keep DBNull there. Any error
        ''' is ignored and leaves the row unchanged.
        ''' </summary>
        Private Sub AsignarFolioCarpeta(ByVal fileInfo As System.IO.FileInfo, ByVal nRow As System.Data.DataRow)
            Try

                If (Not nRow Is Nothing) Then
                    Dim FloderCarpeta As Integer = Me.ValidarFolioCarpeta(fileInfo.DirectoryName)


                    If (FloderCarpeta > 0) Then
                        If Not nRow.Table.Columns.Contains(p.a(917102588)) Then
                            nRow.Table.Columns.Add(p.a(917102588), GetType(Integer))
                        End If
                        nRow(p.a(917102588)) = FloderCarpeta
                    End If

                End If
            Catch
            End Try
        End Sub
    End Class
End Namespace
