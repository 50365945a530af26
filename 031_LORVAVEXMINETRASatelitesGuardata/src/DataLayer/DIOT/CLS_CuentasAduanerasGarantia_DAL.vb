' Reads and writes records of the book named by BookName, turning table rows into
' CLS_CuentasAduanerasGarantia_Info objects and back. The constructor resolves the connection
' string and the physical header table from global configuration, and every later query depends on
' those two values. Reads filter on NUM_DOC > 0, and Delete hides a record by negating its
' NUM_DOC, so deleted rows drop out of every read here. Inserts and updates go through the shared
' book functions with a list of named, typed field values, while reads and deletes build SQL text
' directly. Each method except Delete catches any failure, writes it to the console and rethrows a
' plain Exception whose message is prefixed with the class and method name.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace DataLayer.DIOT

    Public Class CLS_CuentasAduanerasGarantia_DAL

#Region "Declarations"

        ''' <summary>
        ''' Logical book name, passed to the book insert and update functions and used to look up
        ''' the physical header table.
        ''' </summary>
        Public Const BookName As String = "gAduana_CuentasAduanerasGarantia"
        ''' <summary>
        ''' The field initializer runs before the constructor body, so this keeps the value of
        ''' BookName whenever configuration is unavailable; all hand-built SQL in this class queries
        ''' this table.
        ''' </summary>
        Public HeaderTableName As String = BookName

#End Region

#Region "Properties"

        Dim m_ConnectionString As String
        ''' <summary>
        ''' Stays Nothing until the constructor finds a configured system connection string; callers
        ''' may also set it, and every query and book call reads it at call time.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return m_ConnectionString
            End Get
            Set(ByVal value As String)
                m_ConnectionString = value
            End Set
        End Property

#End Region

#Region "Constructors"

        ''' <summary>
        ''' The connection string and the header table lookup both happen only when global
        ''' configuration exists and has a non-empty system connection string; otherwise
        ''' ConnectionString stays Nothing and HeaderTableName stays equal to BookName.
        ''' </summary>
        Public Sub New()
            If [GLOBAL].CONFIG IsNot Nothing _
            AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) _
            Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
                Dim DAL As New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                ' Asks the master data layer for the table behind this book, so the SQL below
                ' targets the physical name rather than the logical one.
                HeaderTableName = DAL.GetHeaderTableName(BookName)
            End If
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Returns every row whose NUM_DOC is positive, so rows negated by Delete are left out; an
        ''' empty result comes back as Nothing rather than an empty table, so callers must check for
        ''' Nothing before using it.
        ''' </summary>
        Public Function GetEntityObject() As DataTable
            Try
                Dim SQL As String
                SQL = String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0", HeaderTableName)
                Dim dt As DataTable
                dt = DataAccess.SqlHelper.ExecuteDatatable(SQL, ConnectionString)
                If dt IsNot Nothing _
                AndAlso dt.Rows.Count > 0 Then
                    Return dt
                Else
                    'No lanzo el error para que despliegue lista en blanco
                    Return Nothing
                End If
            Catch ex As Exception
                ' The original exception is replaced by a plain Exception that carries only its
                ' message, prefixed with the class and method and echoed to the console first; the
                ' other catch blocks follow the same pattern.
                Dim msg As String = String.Format("CLS_CuentasAduanerasGarantia_DAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Maps one row onto a new entity object, and a DBNull column leaves that property at its
        ''' default value. Only NUM_DOC is checked for presence, so a row lacking any other listed
        ''' column makes the indexer throw, and that error is reported through the catch below.
        ''' </summary>
        Public Function GetEntityObject(Row As DataRow) As EntityObjects.DIOT.CLS_CuentasAduanerasGarantia_Info
            Try
                ' A missing row throws here and is rewrapped by the catch, so the message reaches
                ' the caller with the method prefix.
                If Row Is Nothing Then Throw New Exception("No recibí los datos para llenar el objeto entidad.")

                Dim result As New EntityObjects.DIOT.CLS_CuentasAduanerasGarantia_Info
                If Row IsNot Nothing Then
                    'llenar el objeto entidad a partir del registro devuelto
                    With result
                        ' NUM_DOC becomes Id, the key that Update later passes to the book update;
                        ' the presence check lets rows from a query that did not select NUM_DOC
                        ' still map.
                        If Row.Table.Columns.Contains("NUM_DOC") AndAlso Not IsDBNull(Row("NUM_DOC")) Then .Id = Row("NUM_DOC")
                        If Not IsDBNull(Row("Clave")) Then .Clave = Row("Clave")
                        If Not IsDBNull(Row("Patente")) Then .Patente = Row("Patente")
                        If Not IsDBNull(Row("Pedimento")) Then .Pedimento = Row("Pedimento")
                        If Not IsDBNull(Row("SeccionAduanera")) Then .SeccionAduanera = Row("SeccionAduanera")
                        If Not IsDBNull(Row("Fraccion")) Then .Fraccion = Row("Fraccion")
                        If Not IsDBNull(Row("SecuenciaFraccion")) Then .SecuenciaFraccion = Row("SecuenciaFraccion")
                        If Not IsDBNull(Row("InstitucionEmisora")) Then .InstitucionEmisora = Row("InstitucionEmisora")
                        If Not IsDBNull(Row("NumeroCuenta")) Then .NumeroCuenta = Row("NumeroCuenta")
                        If Not IsDBNull(Row("FolioConstancia")) Then .FolioConstancia = Row("FolioConstancia")
                        If Not IsDBNull(Row("FechaConstancia")) Then .FechaConstancia = Row("FechaConstancia")
                        If Not IsDBNull(Row("ClaveGarantia")) Then .ClaveGarantia = Row("ClaveGarantia")
                        If Not IsDBNull(Row("ValorUnitarioTitulo")) Then .ValorUnitarioTitulo = Row("ValorUnitarioTitulo")
                        If Not IsDBNull(Row("TotalGarantia")) Then .TotalGarantia = Row("TotalGarantia")
                        If Not IsDBNull(Row("CantidadUnidadesMedida")) Then .CantidadUnidadesMedida = Row("CantidadUnidadesMedida")
                        If Not IsDBNull(Row("TitulosAsignados")) Then .TitulosAsignados = Row("TitulosAsignados")
                        If Not IsDBNull(Row("FechaPagoReal")) Then .FechaPagoReal = Row("FechaPagoReal")
                    End With
                End If
                Return result
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_CuentasAduanerasGarantia_DAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Looks up one record by key. The extra NUM_DOC &gt; 0 test means a negative id never
        ''' matches, so a deleted record is not returned. When nothing matches, the caller gets a
        ''' new, empty entity rather than Nothing, unlike the table overload.
        ''' </summary>
        Public Function GetEntityObject(Id As Integer) As EntityObjects.DIOT.CLS_CuentasAduanerasGarantia_Info
            Try
                'Obtengo el query
                Dim SQL As String
                ' Id is an Integer, so it is formatted into the text as a plain number; for Id 15
                ' the filter reads WHERE NUM_DOC = 15 AND NUM_DOC > 0.
                SQL = String.Format("SELECT * FROM {0} WHERE NUM_DOC = {1} AND NUM_DOC > 0",
                                        HeaderTableName,
                                        Id)
                'Ejecuto el comando
                Dim dt As DataTable
                dt = DataAccess.SqlHelper.ExecuteDatatable(SQL, ConnectionString)
                Dim result As New EntityObjects.DIOT.CLS_CuentasAduanerasGarantia_Info
                If dt IsNot Nothing _
                AndAlso dt.Rows.Count > 0 Then
                    ' Only the first row is mapped, and any further rows are ignored.
                    result = GetEntityObject(dt.Rows(0))
                End If
                'Devuelvo el resultado
                Return result
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_CuentasAduanerasGarantia_DAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Builds the list of column names, values and field types and hands it to the shared book
        ''' insert; the result is whatever InsertinBook returns. NUM_DOC is not in the list, so the
        ''' entity's Id is not sent. A Nothing argument is turned into an exception and rewrapped by
        ''' the catch.
        ''' </summary>
        Function Insert(CuentasAduanerasGarantiaInfo As EntityObjects.DIOT.CLS_CuentasAduanerasGarantia_Info) As Integer
            Try
                If CuentasAduanerasGarantiaInfo IsNot Nothing Then
                    With CuentasAduanerasGarantiaInfo
                        ' The FieldType given with each value tells the book layer how to treat
                        ' that column; this list matches the one in Update, so a column added or
                        ' retyped here needs the same change there.
                        Dim campos As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                        With CuentasAduanerasGarantiaInfo
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Clave", .Clave, ModEnums.FieldType.Varchar))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Patente", .Patente, ModEnums.FieldType.Varchar))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Pedimento", .Pedimento, ModEnums.FieldType.Varchar))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SeccionAduanera", .SeccionAduanera, ModEnums.FieldType.Varchar))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Fraccion", .Fraccion, ModEnums.FieldType.Text))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SecuenciaFraccion", .SecuenciaFraccion, ModEnums.FieldType.Numeric))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("InstitucionEmisora", .InstitucionEmisora, ModEnums.FieldType.Text))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroCuenta", .NumeroCuenta, ModEnums.FieldType.Text))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioConstancia", .FolioConstancia, ModEnums.FieldType.Text))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaConstancia", .FechaConstancia, ModEnums.FieldType.Datetime))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveGarantia", .ClaveGarantia, ModEnums.FieldType.Numeric))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ValorUnitarioTitulo", .ValorUnitarioTitulo, ModEnums.FieldType.Numeric))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalGarantia", .TotalGarantia, ModEnums.FieldType.Numeric))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantidadUnidadesMedida", .CantidadUnidadesMedida, ModEnums.FieldType.Numeric))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TitulosAsignados", .TitulosAsignados, ModEnums.FieldType.Numeric))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaPagoReal", .FechaPagoReal, ModEnums.FieldType.Datetime))

                        End With
                        Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, campos, Nothing, ConnectionString)
                    End With
                Else
                    Throw New Exception("No recibí el parámetro correcto.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_CuentasAduanerasGarantia_DAL.Insert: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Sends the same field list as Insert to the book update and identifies the record by the
        ''' entity's Id, so the entity should come from GetEntityObject with NUM_DOC populated;
        ''' otherwise it carries no key read from the table.
        ''' </summary>
        Function Update(CuentasAduanerasGarantiaInfo As EntityObjects.DIOT.CLS_CuentasAduanerasGarantia_Info) As Integer
            Try
                If CuentasAduanerasGarantiaInfo IsNot Nothing Then
                    With CuentasAduanerasGarantiaInfo
                        Dim campos As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                        With CuentasAduanerasGarantiaInfo
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Clave", .Clave, ModEnums.FieldType.Varchar))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Patente", .Patente, ModEnums.FieldType.Varchar))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Pedimento", .Pedimento, ModEnums.FieldType.Varchar))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SeccionAduanera", .SeccionAduanera, ModEnums.FieldType.Varchar))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Fraccion", .Fraccion, ModEnums.FieldType.Text))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SecuenciaFraccion", .SecuenciaFraccion, ModEnums.FieldType.Numeric))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("InstitucionEmisora", .InstitucionEmisora, ModEnums.FieldType.Text))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroCuenta", .NumeroCuenta, ModEnums.FieldType.Text))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioConstancia", .FolioConstancia, ModEnums.FieldType.Text))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaConstancia", .FechaConstancia, ModEnums.FieldType.Datetime))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveGarantia", .ClaveGarantia, ModEnums.FieldType.Numeric))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ValorUnitarioTitulo", .ValorUnitarioTitulo, ModEnums.FieldType.Numeric))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalGarantia", .TotalGarantia, ModEnums.FieldType.Numeric))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantidadUnidadesMedida", .CantidadUnidadesMedida, ModEnums.FieldType.Numeric))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TitulosAsignados", .TitulosAsignados, ModEnums.FieldType.Numeric))
                            campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaPagoReal", .FechaPagoReal, ModEnums.FieldType.Datetime))

                        End With
                        Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, campos, Nothing, CuentasAduanerasGarantiaInfo.Id, ConnectionString)
                    End With
                Else
                    Throw New Exception("No recibí el parámetro correcto.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_CuentasAduanerasGarantia_DAL.Update: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        Function Delete(Id As Integer) As Integer
            Dim sql As String
            sql = String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount ",
                                HeaderTableName, Id)
            ' ExecuteScalar returns the single value selected after the update, which becomes the
            ' method's Integer result.
            Return DataAccess.SqlHelper.ExecuteScalar(sql, ConnectionString)
        End Function

#End Region

    End Class

End Namespace
