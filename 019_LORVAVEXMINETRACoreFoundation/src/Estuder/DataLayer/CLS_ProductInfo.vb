' Reads, inserts and updates the product-info row of the Estuder database, turning table rows into
' ENT.CLS_ProductInfo entities. The constructor takes the connection string from the global
' configuration when one is set; otherwise a caller must assign ConnectionString before any call.
' GetEntityObject selects the whole table and maps only its first row through Datarow2Object,
' while Insert and Update build SQL text from an entity. Each method writes failures to the
' console and rethrows a new Exception with only the message, so callers lose the original
' exception type.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports ENT = LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports System.Text
Namespace Estuder.DataLayer
    Public Class CLS_ProductInfo
#Region "Constructores"
        Public Sub New()
            ' When CONFIG is missing or its string is empty, ConnectionString stays Nothing until
            ' a caller sets it.
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.EstuderConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.EstuderConnectionString
            End If
        End Sub
#End Region
#Region "Propiedades"
        '**************************************************
        '* Cadena de conexion sql validada y configurada
        '**************************************************        
        Public Property ConnectionString As String
#End Region
#Region "Metodos Publicos"
        ''' <summary>
        ''' Obtener objeto CLS_ProductInfo
        ''' </summary>
        Public Function GetEntityObject(
                    ) As ENT.CLS_ProductInfo

            Dim dt As DataTable
            Dim obj As ENT.CLS_ProductInfo = Nothing
            Try
                ' This selects every column of every row with no ordering, so the database decides
                ' which row comes first.
                dt = SqlHelper.ExecuteDatatable($"SELECT * FROM {ENT.CLS_ProductInfo.TABLE_NAME}", ConnectionString)

                ' An empty or missing result gives an entity with an empty EstuderVersion instead
                ' of Nothing, so a successful call never returns Nothing.
                If (Not dt Is Nothing AndAlso dt.Rows.Count > 0) Then
                    obj = Datarow2Object(dt.Rows(0))
                Else
                    obj = New ENT.CLS_ProductInfo With {.EstuderVersion = String.Empty}
                End If

            Catch ex As Exception
                ' This also catches errors from Datarow2Object, which already carry the same
                ' prefix, so the message can repeat it.
                Dim msg As String = $"No se puede obtener el Objeto Producto Info. Error: {ex.Message}"
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
            Return obj
        End Function
#End Region
#Region "Metodos Privados"

        Private Function Datarow2Object(ByVal Row As DataRow) As ENT.CLS_ProductInfo
            Dim objDecision As ENT.CLS_ProductInfo

            Try
                '*****************************************************
                '* Mapeo de los campos de la tabla a los atributos
                '* del objeto
                '*****************************************************
                objDecision = New ENT.CLS_ProductInfo
                ' A Nothing row gives an entity with no fields set.
                If Not Row Is Nothing Then

                    With objDecision
                        ' Id is copied only when the column is not DBNull.
                        If Not IsDBNull(Row(ENT.CLS_ProductInfo.FN.ID)) Then .Id = Row(ENT.CLS_ProductInfo.FN.ID)

                        ' No DBNull check is needed here because DBNull converts to an empty
                        ' string, so a null version becomes "" after Trim.
                        .EstuderVersion = Row(ENT.CLS_ProductInfo.FN.EstuderVersion).ToString.Trim
                    End With

                End If
                Return objDecision
            Catch ex As Exception
                Dim msg As String = $"No se puede obtener el Objeto Producto Info. Error: {ex.Message}"
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function

        Public Function Insert(ProductInfo As ENT.CLS_ProductInfo) As Integer

            Dim consulta As StringBuilder

            Try
                If Not ProductInfo Is Nothing Then
                    With ProductInfo
                        consulta = New StringBuilder
                        consulta.Append($"INSERT INTO {ENT.CLS_ProductInfo.TABLE_NAME} ({ENT.CLS_ProductInfo.FN.EstuderVersion}) ")
                        ' A Nothing version is stored as empty text, and every single quote is
                        ' doubled, so 1.2'b becomes '1.2''b' inside the literal.
                        consulta.Append($" VALUES ('{ If(.EstuderVersion, String.Empty).Replace("'", "''") }');")
                        consulta.Append("")
                        Return SqlHelper.ExecuteScalar(consulta.ToString, ConnectionString)
                    End With
                Else
                    ' This is caught just below and rethrown with the insert error prefix.
                    Throw New Exception("El objeto debe ser instanciado")
                End If
            Catch ex As Exception
                Dim msg = $"No es posible insertar nuevo producto de informacion. Error {ex.Message}"
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function

        Public Function Update(ProductInfo As ENT.CLS_ProductInfo) As Integer

            Dim consulta As StringBuilder

            Try
                If Not ProductInfo Is Nothing Then
                    With ProductInfo
                        consulta = New StringBuilder
                        ' Quoting of the version is left to Funciones.sqlEscape, while Insert
                        ' quotes the value inline.
                        consulta.Append($"UPDATE {ENT.CLS_ProductInfo.TABLE_NAME} SET {ENT.CLS_ProductInfo.FN.EstuderVersion} = {Funciones.sqlEscape(.EstuderVersion)}")
                        ' Id goes into the text as is, so only the row whose ID matches the entity
                        ' is changed.
                        consulta.Append($"WHERE {ENT.CLS_ProductInfo.FN.ID} = {.Id};")
                        Return SqlHelper.ExecuteScalar(consulta.ToString, ConnectionString)
                    End With
                Else
                    ' This is caught just below and rethrown with the update error prefix.
                    Throw New Exception("El objeto debe ser instanciado")
                End If
            Catch ex As Exception
                Dim msg = $"No es posible actualizar los producto de informacion. Error {ex.Message}"
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function

#End Region
    End Class
End Namespace
