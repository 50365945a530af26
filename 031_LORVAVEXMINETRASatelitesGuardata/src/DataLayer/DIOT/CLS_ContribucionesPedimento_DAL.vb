' Reads and writes customs-declaration contribution records kept in a catalog book. The
' constructor picks the physical table name: when a global system connection string is configured,
' it asks CLS_MAESTRA for the table behind BookName. The reads query that table through SqlHelper
' and turn rows into CLS_ContribucionesPedimento_Info through the DataRow overload, which the Id
' overload reuses. Insert and Update build the same field list and hand it to the shared book
' functions, which receive BookName and not the table name. Active records have a positive
' NUM_DOC, Delete negates it, and every read filters on NUM_DOC > 0.
Imports System.Collections.Generic
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.DIOT
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace DataLayer.DIOT
    ''' <summary>
    ''' Clase de acceso a datos para las Contribuciones de Pedimento.
    ''' </summary>
    Public Class CLS_ContribucionesPedimento_DAL

#Region "Local Variables"
        ''' <summary>
        ''' Key of the catalog book: passed to InsertinBook and UpdateinBook, and used to look up
        ''' the physical header table.
        ''' </summary>
        Public Const BookName As String = "gAduana_ContribucionesPedimento" ' Nombre del libro catalogo
        ''' <summary>
        ''' Physical table used in every SELECT and UPDATE built here. It starts equal to BookName
        ''' and is replaced only when the constructor finds a usable global configuration.
        ''' </summary>
        Public HeaderTableName As String ' Nombre de la tabla encabezado
        Private m_ConnectionString As String ' Cadena de conexión
#End Region

#Region "Constructors"
        ''' <summary>
        ''' HeaderTableName is assigned before the configuration check so it always has a value.
        ''' When CONFIG is Nothing or its connection string is empty, ConnectionString stays
        ''' Nothing, and queries work only if a caller sets the property first.
        ''' </summary>
        Public Sub New()
            HeaderTableName = BookName
            ' AndAlso short-circuits, so SystemConnectionString is never read while CONFIG is
            ' Nothing.
            If ([GLOBAL].CONFIG IsNot Nothing) AndAlso (Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString)) Then
                Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
                ' The table lookup runs only after ConnectionString is set, and only inside the
                ' configured branch.
                Dim maestraLogic As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                HeaderTableName = maestraLogic.GetHeaderTableName(BookName)
            End If
        End Sub
#End Region

#Region "Properties"
        ''' <summary>
        ''' La cadena de conexión a la base de datos de sistema
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return m_ConnectionString
            End Get
            Set(ByVal value As String)
                m_ConnectionString = value
            End Set
        End Property
#End Region

#Region "CRUD Methods"

        ''' <summary>
        ''' Funcion que obtiene un Datatable con todas las contribuciones de pedimento vigentes.
        ''' </summary>
        Public Function GetEntityObject() As DataTable
            Try
                ' Soft-deleted rows carry a negative NUM_DOC, so this filter returns only active
                ' contributions.
                Dim sbQuery = (String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0", HeaderTableName))
                Dim tblAreaRetorno As DataTable = SqlHelper.ExecuteDatatable(sbQuery.ToString(), ConnectionString)

                ' An empty result comes back as Nothing, not as an empty DataTable, so callers
                ' must test for Nothing before reading Rows.
                If tblAreaRetorno IsNot Nothing AndAlso tblAreaRetorno.Rows.Count > 0 Then Return tblAreaRetorno
                Return Nothing
            Catch ex As Exception
                ' The wrapper keeps only the original message text, prefixed with the class and
                ' method name; the new Exception does not carry the original type or stack trace.
                Dim message As String = String.Format("CLS_ContribucionesPedimento_DAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function

        ''' <summary>
        ''' Funcion que obtiene un objeto CLS_ContribucionesPedimento_Info a partir del dataRow
        '''  que representa los valores guardados en la base de datos.
        ''' </summary>
        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_ContribucionesPedimento_Info
            Try
                ' A missing row is reported by throwing, and the catch below rewraps that
                ' exception with the method prefix.
                If Row Is Nothing Then
                    Throw New Exception("No recibí los datos para llenar el objeto entidad.")
                End If

                Dim NegocioInfo = New CLS_ContribucionesPedimento_Info

                If Row IsNot Nothing Then
                    With NegocioInfo
                        ' Only NUM_DOC is checked for column existence, so a row without that
                        ' column still maps and leaves Id at its default. The other columns are
                        ' read without that check, so a missing column throws and is rewrapped by
                        ' the catch.
                        If Row.Table.Columns.Contains("NUM_DOC") AndAlso Not IsDBNull(Row("NUM_DOC")) Then
                            .Id = CInt(Row("NUM_DOC"))
                        End If

                        ' Each DBNull column is skipped, leaving the matching property at the
                        ' value the Info constructor gave it.
                        If (Not IsDBNull(Row("Clave"))) Then
                            .Clave = CStr(Row("Clave"))
                        End If

                        If (Not IsDBNull(Row("Patente"))) Then
                            .Patente = CStr(Row("Patente"))
                        End If

                        If (Not IsDBNull(Row("Pedimento"))) Then
                            .Pedimento = CStr(Row("Pedimento"))
                        End If

                        If (Not IsDBNull(Row("SeccionAduanera"))) Then
                            .SeccionAduanera = CStr(Row("SeccionAduanera"))
                        End If

                        ' Numeric columns go through CDbl, so an integer or decimal column value
                        ' converts as long as it is not DBNull.
                        If (Not IsDBNull(Row("ClaveContribucion"))) Then
                            .ClaveContribucion = CDbl(Row("ClaveContribucion"))
                        End If

                        If (Not IsDBNull(Row("FormaPago"))) Then
                            .FormaPago = CDbl(Row("FormaPago"))
                        End If

                        If (Not IsDBNull(Row("ImportePago"))) Then
                            .ImportePago = CDbl(Row("ImportePago"))
                        End If

                        If (Not IsDBNull(Row("TipoPedimento"))) Then
                            .TipoPedimento = CDbl(Row("TipoPedimento"))
                        End If

                        ' FechaPagoReal is assigned only when the column is not DBNull; otherwise
                        ' the property keeps the value the Info constructor gave it.
                        If (Not IsDBNull(Row("FechaPagoReal"))) Then
                            .FechaPagoReal = CDate(Row("FechaPagoReal"))
                        End If

                    End With
                End If
                Return NegocioInfo
            Catch ex As Exception
                Dim message As String = String.Format("CLS_ContribucionesPedimento_DAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function

        ''' <summary>
        ''' Funcion que obtiene un objeto entidad de la contribución de pedimento.
        ''' </summary>
        ''' <param name="Id"> El identificador de la contribución de pedimento.</param>
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_ContribucionesPedimento_Info
            Try
                ' The NUM_DOC > 0 clause makes a deleted record unreachable by its id. For
                ' example, record 42 becomes -42 after Delete, and asking for either 42 or -42
                ' returns no rows.
                Dim sbQuery = (String.Format("SELECT * FROM {0} WHERE NUM_DOC = {1} AND NUM_DOC > 0", HeaderTableName, Id))
                Dim tblAreaRetorno As DataTable = SqlHelper.ExecuteDatatable(sbQuery.ToString(), ConnectionString)
                ' When no row matches, this returns a new, unfilled Info object rather than
                ' Nothing, unlike the DataTable overload.
                Dim areaObjectInfo As New CLS_ContribucionesPedimento_Info()
                If tblAreaRetorno IsNot Nothing AndAlso tblAreaRetorno.Rows.Count > 0 Then
                    ' Only the first returned row is mapped.
                    areaObjectInfo = GetEntityObject(tblAreaRetorno.Rows(0))
                End If
                Return areaObjectInfo
            Catch ex As Exception
                Dim message As String = String.Format("CLS_ContribucionesPedimento_DAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function


        ''' <summary>
        ''' Funcion que inserta un registro en el libro de Contribuciones de Pedimento.
        ''' </summary>
        ''' <param name="ContribucionesPedimentoInfo">El objeto entidad CLS_ContribucionesPedimento_Info de la contribución de pedimento.</param>
        Public Function Insert(ByVal ContribucionesPedimentoInfo As CLS_ContribucionesPedimento_Info) As Integer
            Try
                ' A Nothing argument throws, and the catch turns it into
                ' "CLS_ContribucionesPedimento_DAL.Insert: No recibí el parámetro correcto."
                If Not ContribucionesPedimentoInfo Is Nothing Then
                    With ContribucionesPedimentoInfo
                        ' Each entry pairs a column name, its value and a type tag for the book
                        ' layer. Id is not part of the list, and the nine fields match Update's
                        ' list in name, order and type.
                        Dim Row As New List(Of CLS_FieldValues)
                        With ContribucionesPedimentoInfo
                            Row.Add(New CLS_FieldValues("Clave", .Clave, ModEnums.FieldType.StringType))
                            Row.Add(New CLS_FieldValues("Patente", .Patente, ModEnums.FieldType.StringType))
                            Row.Add(New CLS_FieldValues("Pedimento", .Pedimento, ModEnums.FieldType.StringType))
                            Row.Add(New CLS_FieldValues("SeccionAduanera", .SeccionAduanera, ModEnums.FieldType.StringType))
                            Row.Add(New CLS_FieldValues("ClaveContribucion", .ClaveContribucion, ModEnums.FieldType.NumericType))
                            Row.Add(New CLS_FieldValues("FormaPago", .FormaPago, ModEnums.FieldType.NumericType))
                            Row.Add(New CLS_FieldValues("ImportePago", .ImportePago, ModEnums.FieldType.NumericType))
                            Row.Add(New CLS_FieldValues("TipoPedimento", .TipoPedimento, ModEnums.FieldType.NumericType))
                            Row.Add(New CLS_FieldValues("FechaPagoReal", .FechaPagoReal, ModEnums.FieldType.DateType))
                        End With

                        'Llamamos a la función de inserción de datos en el libro
                        Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, Row,
                                         Nothing,
                                         ConnectionString)
                    End With
                Else
                    Throw New Exception("No recibí el parámetro correcto.")
                End If
            Catch ex As Exception
                Dim message As String = String.Format("CLS_ContribucionesPedimento_DAL.Insert: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function

        ''' <summary>
        ''' Funcion que actualiza un registro en el libro de Contribuciones de Pedimento.
        ''' </summary>
        ''' <param name="ContribucionesPedimentoInfo">El objeto entidad CLS_ContribucionesPedimento_Info de la contribución de pedimento.</param>
        Public Function Update(ByVal ContribucionesPedimentoInfo As CLS_ContribucionesPedimento_Info) As Integer
            Try

                If Not ContribucionesPedimentoInfo Is Nothing Then
                    With ContribucionesPedimentoInfo
                        ' This list mirrors Insert's list; a column added to one should be added
                        ' to the other with the same type tag.
                        Dim Row As New List(Of CLS_FieldValues)
                        With ContribucionesPedimentoInfo
                            Row.Add(New CLS_FieldValues("Clave", .Clave, ModEnums.FieldType.StringType))
                            Row.Add(New CLS_FieldValues("Patente", .Patente, ModEnums.FieldType.StringType))
                            Row.Add(New CLS_FieldValues("Pedimento", .Pedimento, ModEnums.FieldType.StringType))
                            Row.Add(New CLS_FieldValues("SeccionAduanera", .SeccionAduanera, ModEnums.FieldType.StringType))
                            Row.Add(New CLS_FieldValues("ClaveContribucion", .ClaveContribucion, ModEnums.FieldType.NumericType))
                            Row.Add(New CLS_FieldValues("FormaPago", .FormaPago, ModEnums.FieldType.NumericType))
                            Row.Add(New CLS_FieldValues("ImportePago", .ImportePago, ModEnums.FieldType.NumericType))
                            Row.Add(New CLS_FieldValues("TipoPedimento", .TipoPedimento, ModEnums.FieldType.NumericType))
                            Row.Add(New CLS_FieldValues("FechaPagoReal", .FechaPagoReal, ModEnums.FieldType.DateType))
                        End With

                        'Llamamos a la función general de actualización de datos en el libro
                        Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, Row, Nothing, ContribucionesPedimentoInfo.Id, ConnectionString)
                    End With
                Else
                    Throw New Exception("No recibí el parámetro correcto.")
                End If
            Catch ex As Exception
                Dim message As String = String.Format("CLS_ContribucionesPedimento_DAL.Update: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function

        ''' <summary>
        ''' Funcion que elimina (marca con número negativo) un registro del libro de Contribuciones de Pedimento.
        ''' </summary>
        ''' <param name="Id">El identificador de la contribución de pedimento.</param>
        Public Function Delete(ByVal Id As Integer) As Integer
            ' Soft delete: multiplying by -1 turns an active NUM_DOC of 42 into -42, which drops
            ' it from both readers. The appended SELECT @@RowCount reports the rows updated by the
            ' preceding statement, 0 when no row had that NUM_DOC.
            Dim sbQuery = (String.Format(
      "UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount ",
      HeaderTableName, Id))
            ' No Try block surrounds this call, so database errors reach the caller unwrapped,
            ' without the class-and-method prefix the other methods add.
            Return SqlHelper.ExecuteScalar(sbQuery.ToString(), ConnectionString)
        End Function

#End Region

    End Class
End Namespace
