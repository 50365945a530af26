Imports System
Imports System.Data
Imports System.Xml
Imports System.Linq
Imports System.IO
Imports System.Reflection

Namespace BusinessLayer

#Region "Infraestructura"

    ''' <summary>
    ''' Clase base para hacer el mapeo de los campos en la BD vs. campos en las clases.
    ''' </summary>
    Public Class CLS_EntityObject

#Region "    Propiedades de Clase    "

        ''' <summary>
        ''' Hashtable utilizado para hacer el mapeo de los campos en la BD vs. campos en las clases.
        ''' En el caso de tener DB de diferentes versiones, aqui se mantiene el mapeo por versión.
        ''' </summary>
        Public Property [FieldMapping] As Hashtable

#End Region

        ''' <summary>
        ''' Llena un objeto de la entidad con la línea de un DataSet
        ''' </summary>
        ''' <param name="EntityObject">Objeto destino.</param>
        ''' <param name="Row">Fila de origen</param>
        Public Sub FillEntityObject(ByRef EntityObject As Object, Row As DataRow)
            Try
                For Each MyPropertiInfo As Reflection.PropertyInfo In EntityObject.GetType().GetProperties()
                    ' Mapping keys are property names and values are column names. With no
                    ' mapping, the property name is used as the column name.
                    Dim MyNewColumnName As String = FindFieldMapped(MyPropertiInfo.Name)
                    If [MyNewColumnName] Is Nothing Then
                        MyNewColumnName = MyPropertiInfo.Name
                    End If
                    ' A property with no matching column keeps its current value, and a Nothing
                    ' row leaves the object unchanged.
                    If Not Row Is Nothing AndAlso MyPropertiInfo.CanWrite AndAlso Row.Table.Columns.Contains(MyNewColumnName) Then
                        Dim MyValue As Object
                        MyValue = Row(MyNewColumnName)

                        Dim MyProperty As Type = MyPropertiInfo.PropertyType
                        ' Color and TimeSpan are converted through a storage type. A Color is
                        ' stored as its ARGB integer (opaque red is -65536) and a TimeSpan as its
                        ' text ("01:30:00" for 90 minutes). The value is turned back into the
                        ' property type after conversion.
                        Select Case MyPropertiInfo.PropertyType
                            Case GetType(System.Drawing.Color)
                                MyProperty = GetType(Integer)
                            Case GetType(System.TimeSpan)
                                MyProperty = GetType(String)
                        End Select

                        ' A DBNull bound for a string target is replaced first, so the conversion
                        ' gets a string. For other types DBNull reaches CTypeDynamic unchanged.
                        If (IsDBNull(MyValue) AndAlso MyProperty Is GetType(String)) Then
                            MyValue = String.Empty
                        End If

                        Dim MyValueConverted As Object = CTypeDynamic(MyValue, MyProperty)
                        Select Case MyPropertiInfo.PropertyType
                            Case GetType(String)
                                If MyValueConverted Is Nothing OrElse IsDBNull(MyValueConverted) OrElse String.IsNullOrEmpty(MyValueConverted) Then
                                    MyValueConverted = String.Empty
                                End If
                            Case GetType(Boolean)
                                If MyValueConverted Is Nothing OrElse IsDBNull(MyValueConverted) OrElse String.IsNullOrEmpty(MyValueConverted) Then
                                    MyValueConverted = False
                                End If
                            Case GetType(System.Drawing.Color)
                                MyValueConverted = Color.FromArgb(MyValueConverted)
                            Case GetType(System.TimeSpan)
                                MyValueConverted = TimeSpan.Parse(MyValueConverted.ToString)
                        End Select

                        MyPropertiInfo.SetValue(EntityObject, MyValueConverted, Nothing)
                    End If
                Next
            Catch ex As Exception
                ' Only the message is rethrown. The original exception type and stack trace are
                ' not kept.
                Throw New Exception(String.Format("{0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Obtiene una fila con datos del objeto
        ''' </summary>
        ''' <param name="EntityObject">Objeto de origen.</param>
        Public Function GetEntityRow(ByVal EntityObject As Object) As DataRow
            Try
                ' Each call builds a new one-row table. The row is not added to it, so the caller
                ' must add it before the table holds any data.
                Dim MyRow As DataRow = New DataTable().NewRow
                For Each MyPropertiInfo As Reflection.PropertyInfo In EntityObject.GetType().GetProperties()
                    'coloco el tipo de datos
                    Dim MyNewColumnName As String = FindFieldMapped(MyPropertiInfo.Name)
                    If [MyNewColumnName] Is Nothing Then
                        MyNewColumnName = MyPropertiInfo.Name
                    End If
                    ' Column types follow the same storage types as FillEntityObject, so a saved
                    ' row loads back into the same property types.
                    Dim MyType As Type = MyPropertiInfo.PropertyType
                    Select Case MyPropertiInfo.PropertyType
                        Case GetType(System.Drawing.Color)
                            MyType = GetType(Integer)
                        Case GetType(System.TimeSpan)
                            MyType = GetType(String)
                    End Select
                    'Añado la columna si es necesario
                    If Not MyRow.Table.Columns.Contains(MyNewColumnName) Then
                        MyRow.Table.Columns.Add(MyNewColumnName, MyType)
                    End If
                    'Obtengo el valor desde la instancia del objeto enviado
                    Dim MyValue As Object = MyPropertiInfo.GetValue(EntityObject, Nothing)
                    'Valido el valor para guardarlo
                    Select Case MyPropertiInfo.PropertyType
                        Case GetType(String)
                            If MyValue Is Nothing OrElse IsDBNull(MyValue) OrElse String.IsNullOrEmpty(MyValue) Then
                                MyValue = String.Empty
                            End If
                        Case GetType(System.Drawing.Color)
                            MyValue = MyValue.ToArgb
                        Case GetType(System.TimeSpan)
                            MyValue = MyValue.ToString()
                    End Select
                    MyRow(MyNewColumnName) = MyValue
                Next

                Return MyRow
            Catch ex As Exception
                Throw New Exception(String.Format("{0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Obtiene el campo mapeado. 
        ''' </summary>
        ''' <param name="FieldName">Campo en la base de datos.</param>
        ''' <returns>Campo mapeado</returns>
        Public Function FindFieldMapped(ByVal FieldName As String) As String
            Try
                ' Lookup uses the exact property name as given. A Nothing or blank name, or a
                ' missing key, returns Nothing.
                If FieldMapping IsNot Nothing AndAlso FieldName IsNot Nothing AndAlso Not String.IsNullOrEmpty(FieldName.Trim) AndAlso FieldMapping.ContainsKey(FieldName) Then
                    Dim MyFieldMapped As String = FieldMapping(FieldName)
                    ' A blank mapped value counts as no mapping.
                    If MyFieldMapped IsNot Nothing AndAlso Not String.IsNullOrEmpty(MyFieldMapped.Trim) Then
                        Return MyFieldMapped
                    End If
                End If
                Return Nothing
            Catch ex As Exception
                Throw New Exception(String.Format("{0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Clase para cargar y guardar objetos en archivos xml.
        ''' </summary>
        Public Class EntityXml

            ''' <summary>
            ''' Each EntityXml owns its own mapper. FieldMapping reads and writes that mapper's
            ''' table.
            ''' </summary>
            Private MyMapper As CLS_EntityObject

            ''' <summary>
            ''' With no arguments, the current directory and "Config.xml" are used, which resolves
            ''' to Config.ini.
            ''' </summary>
            Public Sub New()
                MyMapper = New CLS_EntityObject()
                ValidateFileName()
            End Sub

            Public Sub New(FileName As String, FilePath As String, DataSetName As String, TableName As String)
                _FileName = FileName
                _FilePath = FilePath
                _TableName = TableName
                _DataSetName = DataSetName
                MyMapper = New CLS_EntityObject()
                ValidateFileName()
            End Sub

#Region "    Propiedades de Clase    "

            Public ReadOnly Property [FilePath] As String
            Public ReadOnly Property [FileName] As String
            Public ReadOnly Property TableName As String
            Public ReadOnly Property DataSetName As String
            Public ReadOnly Property FullFileName As String
            Public ReadOnly Property [EntityDataSet] As DataSet
            Public Property [FieldMapping] As Hashtable
                Get
                    Return MyMapper.FieldMapping
                End Get
                Set(value As Hashtable)
                    MyMapper.FieldMapping = value
                End Set
            End Property

#End Region

            ''' <summary>
            ''' Cargar un objeto de un archivo XML.
            ''' </summary>
            ''' <param name="EntityObject">Objeto instanciado.</param>
            Public Sub Load(ByRef EntityObject As Object)
                ' The data set name defaults to the file name as stored, extension included.
                If DataSetName Is Nothing OrElse String.IsNullOrEmpty(DataSetName.Trim) Then
                    _DataSetName = _FileName
                End If
                Dim MyDS As DataSet = New DataSet(DataSetName)
                Try
                    'Valido la configuración
                    If Not ValidateFileName() Then
                        ' With no file yet, the object's current values are written as a new file
                        ' and the object is left unchanged.
                        CreateNewFile(EntityObject, MyDS)
                        Exit Sub
                    End If

                    'Reeemplazo los datos con lo guardado en el archivo
                    MyDS.ReadXml(FullFileName)

                    'Recupero el registro almacenado en el archivo
                    If TableName Is Nothing OrElse String.IsNullOrEmpty(TableName) Then
                        ' The table name defaults to the entity's type name, so a file only
                        ' matches when it is loaded into a class of the same name or an explicit
                        ' TableName is given.
                        _TableName = EntityObject.GetType().Name
                    End If

                    If MyDS IsNot Nothing Then
                        ' A file without this table, or with an empty table, is overwritten with
                        ' the object's current values.
                        If MyDS.Tables.Count > 0 AndAlso MyDS.Tables.Contains(TableName) AndAlso MyDS.Tables(TableName).Rows.Count > 0 Then
                            MyMapper.FillEntityObject(EntityObject, MyDS.Tables(0).Rows(0))
                        Else
                            CreateNewFile(EntityObject, MyDS)
                        End If
                    Else
                        Throw New Exception("La clase EntityXml está mal instanciada y el DataSet no se ha creado.")
                    End If
                Catch ex As Exception
                    Throw New Exception(String.Format("Error cargando la clase desde el archivo: {0}", ex.Message))
                Finally
                    ' Any data set left by an earlier Load or Save is disposed before being
                    ' replaced.
                    If _EntityDataSet IsNot Nothing Then
                        _EntityDataSet.Dispose()
                    End If
                    _EntityDataSet = MyDS
                    MyDS.Dispose()
                End Try
            End Sub

            ''' <summary>
            ''' Guardar un objeto a un archivo XML.
            ''' </summary>
            ''' <param name="EntityObject">Objeto instanciado.</param>
            Public Sub Save(ByVal EntityObject As Object)
                If DataSetName Is Nothing OrElse String.IsNullOrEmpty(DataSetName.Trim) Then
                    _DataSetName = _FileName
                End If
                Dim DSVeltania As DataSet = New DataSet(DataSetName)
                Try
                    'Valido la configuración
                    ValidateFileName()
                    ' Save always rewrites the whole file with a single row.
                    CreateNewFile(EntityObject, DSVeltania)
                Catch ex As Exception
                    Throw New Exception(String.Format("Error guardando la clase desde el archivo: {0}", ex.Message))
                Finally
                    If _EntityDataSet IsNot Nothing Then
                        _EntityDataSet.Dispose()
                    End If
                    _EntityDataSet = DSVeltania
                    DSVeltania.Dispose()
                End Try
            End Sub

            ''' <summary>
            ''' Función que crear el archivo Xml con los campos de clase.
            ''' </summary>
            ''' <param name="Entity">Objeto que representa la clase como tal.</param>
            ''' <param name="DSVeltania">Dataset que va almacenar los datos.</param>
            Private Sub CreateNewFile(Entity As Object, ByRef DSVeltania As DataSet)
                Try
                    If TableName Is Nothing OrElse String.IsNullOrEmpty(TableName) Then
                        _TableName = Entity.GetType().Name
                    End If
                    Dim MyRowData As DataRow = MyMapper.GetEntityRow(Entity)
                    'Defino el nombre de la tabla
                    MyRowData.Table.TableName = TableName
                    ' The row must be attached to its table before writing, or the file would hold
                    ' no data.
                    MyRowData.Table.Rows.Add(MyRowData)

                    DSVeltania.Tables.Add(MyRowData.Table)

                    'Creo el archivo si no existe
                    If Not File.Exists([FullFileName]) Then
                        ' The file is created only if missing. WriteXml then replaces its whole
                        ' content.
                        File.Create([FullFileName]).Close()
                    End If
                    'Guardo en el archivo de XML el valor sincronizado
                    DSVeltania.WriteXml([FullFileName])
                Catch ex As Exception
                    Throw New Exception(String.Format("Error creando la configuración: {0}", ex.Message))
                End Try
            End Sub

            ''' <summary>
            ''' Función que valida los nombres de los archivos y las rutas.
            ''' </summary>
            ''' <returns>Cuando este validado, devuelve verdadero; sino falso.</returns>
            Private Function ValidateFileName() As Boolean
                Try
                    If FilePath Is Nothing OrElse String.IsNullOrEmpty(FilePath) Then
                        _FilePath = Environment.CurrentDirectory
                    End If
                    If FileName Is Nothing OrElse String.IsNullOrEmpty(FileName) Then
                        _FileName = "Config.xml"
                    End If

                    ' The extension is always replaced with ".ini", although the content is XML.
                    ' For example, FileName "Settings.xml" becomes "Settings.ini" in FilePath.
                    _FullFileName = IO.Path.Combine(FilePath, String.Format("{0}.ini", Path.GetFileNameWithoutExtension(_FileName)))

                    If Not Directory.Exists(FilePath) Then
                        Directory.CreateDirectory(FilePath)
                    End If

                    ' Returns only whether the file exists. The missing folder is still created
                    ' and FullFileName is still set.
                    Return IO.File.Exists(_FullFileName)
                Catch ex As Exception
                    Throw New Exception(String.Format("Error validando el archivo: {0}", ex.Message))
                End Try
            End Function

        End Class
    End Class

    Public Class CLS_EventLog

        ''' <summary>
        ''' By default entries go to the "Application" log under source "Minetra". Any failure,
        ''' including lacking the rights to create a source, returns False instead of throwing.
        ''' </summary>
        Public Shared Function WriteToEventLog(Entry As String, Optional AppName As String = "Minetra", Optional EventType As EventLogEntryType = EventLogEntryType.Information, _
                                                   Optional LogName As String = "Application") As Boolean

            Dim objEventLog As New EventLog()

            Try
                'Register the App as an Event Source
                If Not EventLog.SourceExists(AppName) Then
                    EventLog.CreateEventSource(AppName, LogName)
                End If

                objEventLog.Source = AppName

                'WriteEntry is overloaded; this is one
                'of the simpler versions
                objEventLog.WriteEntry(Entry, EventType)

                Return True
            Catch Ex As Exception
                Return False
            Finally
                objEventLog.Dispose()
            End Try

        End Function

        Public Shared Sub AppendToLogFile(ByVal Message As String)
            ' The folder is relative to the current directory, not to the executable, so it moves
            ' if the current directory changes.
            Dim FilePath As String = IO.Path.Combine(Environment.CurrentDirectory(), "Logs")
            If Not IO.Directory.Exists(FilePath) Then
                IO.Directory.CreateDirectory(FilePath)
            End If

            ' Create a new file 
            Dim p As String = IO.Path.Combine(FilePath, String.Format("{0}_log_{1}.txt", IO.Path.GetFileName(FilePath), Date.Now.ToString("ddMMyyyy")))

            Dim FI As System.IO.StreamWriter
            ' The file name holds the date as day, month and four-digit year. Each day gets its
            ' own file, and existing files are appended to rather than replaced.
            If Not System.IO.File.Exists(p) Then
                FI = System.IO.File.CreateText(p)
            Else
                FI = System.IO.File.AppendText(p)
            End If

            ' Write to the file:  
            FI.WriteLine(String.Format("{0} - {1}", Date.Now.ToString, Message))

            ' Close the stream:  
            FI.Flush()
            FI.Close()
        End Sub

        ''' <summary>
        ''' Writes an entry to the log LogName under the source Source.
        ''' </summary>
        Public Shared Function Log(Source As String, LogName As String, Message As String, EventType As EventLogEntryType, EventId As Integer) As Boolean
            Return WriteToEventLog(Message, If(String.IsNullOrWhiteSpace(Source), "Minetra", Source), EventType, If(String.IsNullOrWhiteSpace(LogName), "Application", LogName))
        End Function

        ''' <summary>
        ''' Writes the whole file, retrying while another process holds it, for at most
        ''' TimeOut milliseconds; then the last error is thrown.
        ''' </summary>
        Public Shared Sub FileWriteAllText(FileName As String, Text As String, TimeOut As Integer)
            RetryWhileLocked(Sub() IO.File.WriteAllText(FileName, Text), TimeOut)
        End Sub

        ''' <summary>
        ''' Reads the whole file, retrying while another process holds it, for at most TimeOut
        ''' milliseconds; then the last error is thrown.
        ''' </summary>
        Public Shared Function FileReadAllText(FileName As String, TimeOut As Integer) As String
            Dim Text As String = Nothing
            RetryWhileLocked(Sub() Text = IO.File.ReadAllText(FileName), TimeOut)
            Return Text
        End Function

        Private Shared Sub RetryWhileLocked(Action As Action, TimeOut As Integer)
            Dim Watch As Stopwatch = Stopwatch.StartNew()
            Do
                Try
                    Action()
                    Return
                Catch ex As IO.IOException When Watch.ElapsedMilliseconds < TimeOut AndAlso Not TypeOf ex Is IO.FileNotFoundException AndAlso Not TypeOf ex Is IO.DirectoryNotFoundException
                    Threading.Thread.Sleep(50)
                End Try
            Loop
        End Sub
    End Class

#End Region

End Namespace
