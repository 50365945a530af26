' Scans the configured input directory and reads each XML file there into a DataSet, and
' separately looks up table data through names mapped by CLS_MAESTRA. The import routines catch
' errors per file: each failure goes to the CoreException move and mail helpers and to
' SetNewMensaje, and the loop carries on. A missing configuration or input directory raises an
' exception, which the outer catch logs to the console and rethrows with only its message text.
' The lookup functions read the mapped table name over ConnectionString but run their queries on
' CONFIG.SystemConnectionString. GetProductRow searches a table with a Clave column, such as the
' one GetProductTable returns.
Imports System.IO
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL


Namespace DataLayer.Interfaces
Partial Public Class CLS_XMLDalmeLinDelCarmenDAO
  Inherits CLS_GenericSQLInterfaseDAO

#Region "Class Variables and Constants"

  Public Const BookName As String = "XMLDalmeLinDelCarmenCfg" 'nombre de la hoja que contiene el libro de esta interfase

#End Region

  ''' <summary>
  ''' Because each file has its own Try, one unreadable file does not stop the others. Only
  ''' configuration errors and directory-listing errors reach the outer catch.
  ''' </summary>
  Public Sub ImportDocuments()
    Try
      If Not (gSystemConfig Is Nothing) Then
        If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
          Dim DirectoryToMove As String = String.Empty

          ' GetFiles returns files of every extension, so the extension test below does the
          ' filtering. A missing directory makes it throw into the outer catch.
          Dim Files As String() = Directory.GetFiles(gSystemConfig.InputDirectory)
          If Not Files Is Nothing Then
            If Files.Length > 0 Then
              For Each File As String In Files

                Dim fi As New FileInfo(File)

                Try
                  ' The comparison ignores case, so ".XML" and ".Xml" both pass. A name like
                  ' "a.xml.bak" has the extension ".bak" and is skipped.
                  If String.Compare(fi.Extension, ".xml", True) = 0 Then

                    Dim mDataSet As New System.Data.DataSet
                    ' ReadXml infers the schema from the file itself. Malformed XML throws here,
                    ' and the per-file catch handles it.
                    mDataSet.ReadXml(File)

                    If Not (mDataSet Is Nothing) Then
                      Dim ResultTablesCount As Integer = mDataSet.Tables.Count

                    End If

                  End If

                Catch ex As Exception
                  ' For a bad file "a.xml" the text reads "Error al Importar el Archivo = a.xml -
                  ' " followed by the exception message. The mail gets only the part before the
                  ' dash.
                  Dim mensajeError As String = "Error al Importar el Archivo = " & fi.Name() & " - " & ex.Message
                  ex = New CoreException(ex.Message, mensajeError)
                  CoreException.CoreException_MoverArchivosImportacion_AError(fi.Name, DirectoryToMove)
                  CoreException.CoreException_EnviarCorreoError("Error al Importar el Archivo = " & fi.Name(), String.Empty)
                  SetNewMensaje(mensajeError)
                End Try

              Next
            End If
          End If
        Else
          Throw New Exception("Producto sin Directorio de Entrada / InputDirectory")
        End If
      Else
        Throw New Exception("Producto no Configurado / gSystemConfig")
      End If
    Catch ex As Exception
      Dim msgError As String = String.Format("Error al Importar Documentos -> [{0}] ", ex.Message)
      Console.WriteLine(msgError)
      Throw New Exception(msgError)
    End Try
  End Sub

  ''' <summary>
  ''' Runs the same steps as ImportDocuments and writes identical messages, so the console log does
  ''' not show which of the two ran.
  ''' </summary>
  Public Sub ImportXML()
    Try
      If Not (gSystemConfig Is Nothing) Then
        If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
          Dim DirectoryToMove As String = String.Empty

          Dim Files As String() = Directory.GetFiles(gSystemConfig.InputDirectory)
          If Not Files Is Nothing Then
            If Files.Length > 0 Then
              For Each File As String In Files

                Dim fi As New FileInfo(File)

                Try
                  If String.Compare(fi.Extension, ".xml", True) = 0 Then

                    Dim mDataSet As New System.Data.DataSet
                    mDataSet.ReadXml(File)

                    If Not (mDataSet Is Nothing) Then
                      Dim ResultTablesCount As Integer = mDataSet.Tables.Count

                    End If

                  End If

                Catch ex As Exception
                  Dim mensajeError As String = "Error al Importar el Archivo = " & fi.Name() & " - " & ex.Message
                  ex = New CoreException(ex.Message, mensajeError)
                  CoreException.CoreException_MoverArchivosImportacion_AError(fi.Name, DirectoryToMove)
                  CoreException.CoreException_EnviarCorreoError("Error al Importar el Archivo = " & fi.Name(), String.Empty)
                  SetNewMensaje(mensajeError)
                End Try

              Next
            End If
          End If
        Else
          Throw New Exception("Producto sin Directorio de Entrada / InputDirectory")
        End If
      Else
        Throw New Exception("Producto no Configurado / gSystemConfig")
      End If
    Catch ex As Exception
      Dim msgError As String = String.Format("Error al Importar Documentos -> [{0}] ", ex.Message)
      Console.WriteLine(msgError)
      Throw New Exception(msgError)
    End Try
  End Sub

  ''' <summary>
  ''' Throws when XMLDALMELIN has no mapped table. The mapping is read with ConnectionString, but
  ''' the statement runs on CONFIG.SystemConnectionString.
  ''' </summary>
  Public Function GetDocumentId() As Integer
    Try
      Dim maestraBO As New CLS_MAESTRA
      maestraBO.ConnectionString = ConnectionString
      Dim filterTable As String = maestraBO.GetHeaderTableName("XMLDALMELIN")

      If String.IsNullOrEmpty(filterTable) Then
        Throw New Exception(String.Format("Tabla no mapeada-> {0}", "XMLDALMELIN"))
      Else
        Dim elQuery As New StringBuilder
        ' The highest CODE in the mapped table, or 0 when the table is empty.
        elQuery.AppendLine(String.Format("SELECT ISNULL(MAX(CODE), 0) FROM {0} ", filterTable))

        ' ExecuteScalar returns an Object, which is converted to Integer on return. A table whose
        ' highest CODE is 41 gives 41.
        Return SqlHelper.ExecuteScalar(elQuery.ToString, CONFIG.SystemConnectionString)
      End If

    Catch ex As Exception
      Dim msgError As String = String.Format("Error al Obtener Id XML-> [{0}] ", ex.Message)
      Console.WriteLine(msgError)
      Throw New Exception(msgError)
    End Try

  End Function

  ''' <summary>
  ''' Every row carries Existencia as the constant 1, not a stock quantity. The columns are clave,
  ''' DESCRIPCION, Existencia, Activo and UNIDAD_VENTA.
  ''' </summary>
  Public Function GetProductTable() As DataTable
    Try
      Dim maestraBO As New CLS_MAESTRA
      maestraBO.ConnectionString = ConnectionString
      Dim filterTable As String = maestraBO.GetHeaderTableName("ART")

      ' The mapped name is placed straight into the FROM clause. A failing query surfaces only
      ' through the catch, as "Error al Obtener Tabla de Productos".
      Dim table As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT	  AB.clave, 	AB.DESCRIPCION, 	1 as Existencia , 	AB.Activo, 	AB.UNIDAD_VENTA	 FROM {0} AB 	", filterTable), CONFIG.SystemConnectionString)

      Return table

    Catch ex As Exception
      Dim msgError As String = String.Format("Error al Obtener Tabla de Productos-> [{0}] ", ex.Message)
      Console.WriteLine(msgError)
      Throw New Exception(msgError)
    End Try

  End Function

  ''' <summary>
  ''' Returns Nothing when the table is Nothing, when the code is empty, or when no row matches. If
  ''' several rows match, the first row Select returns is used.
  ''' </summary>
  Public Function GetProductRow(ByVal ProductTable As DataTable, ByVal DesiredCode As String) As DataRow
    Try
      Dim elRenglon As DataRow = Nothing

      If Not (ProductTable Is Nothing) Then
        If Not String.IsNullOrEmpty(DesiredCode) Then
          ' Single quotes are doubled so the filter literal stays closed: O'R becomes 'O''R'. Any
          ' error in evaluating the filter expression is reported by the catch below.
          Dim takenRows As DataRow() = ProductTable.Select(String.Format("UPPER(TRIM(Clave)) = '{0}'", DesiredCode.Replace("'", "''")), String.Empty, DataViewRowState.CurrentRows)
          If Not takenRows Is Nothing Then
            If takenRows.Length > 0 Then
              elRenglon = takenRows(0)
            End If
          End If
        End If
      End If

      Return elRenglon

    Catch ex As Exception
      Dim msgError As String = String.Format("Error al Obtener renglon del Producto-> [{0}] ", ex.Message)
      Console.WriteLine(msgError)
      Throw New Exception(msgError)
    End Try

  End Function

End Class
End Namespace
