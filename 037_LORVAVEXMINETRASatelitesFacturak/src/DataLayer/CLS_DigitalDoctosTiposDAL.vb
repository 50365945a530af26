' Reads the catalogue of document types stored in the table behind the "Digital_DoctosTipos" book.
' Each query first asks a CLS_MAESTRA, which shares this instance's ConnectionString, for the
' physical table name and then runs a formatted SELECT through SqlHelper. The lookup by id and the
' filtered FindBy both turn rows into CLS_DigitalDoctosTiposInfo through the shared DataRow
' overload. GetDocumentTiposTable returns the raw DataTable instead. FindBy and
' GetDocumentTiposTable leave out rows whose num_doc is zero or below.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.Text
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA

Namespace DataLayer
Public Class CLS_DigitalDoctosTiposDAL
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Book key that CLS_MAESTRA.GetHeaderTableName resolves to the physical table name.
    ''' </summary>
    Public Const BookName As String = "Digital_DoctosTipos"

    Public Sub New()
        MyBase.New()
    End Sub

#Region "Search Functions"
    ''' <summary>
    ''' Obtiene el objeto del erp relacionado
    ''' </summary>
    ''' <returns></returns>
    Public Function GetEntityObject(Id As Integer) As CLS_DigitalDoctosTiposInfo
        Dim digitalDoctosTiposInfo As CLS_DigitalDoctosTiposInfo = Nothing
        Try
            ' The CLS_MAESTRA gets the same ConnectionString, so the table-name lookup and the
            ' query hit the same database.
            Dim maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            'Obtengo la tabla de encabezado
            Dim headerTable As String = maestra.GetHeaderTableName(CLS_DigitalDoctosTiposDAL.BookName)
            If Not String.IsNullOrEmpty(headerTable) Then
                'Creo el query para el encabezado
                Dim query As String = String.Format("Select * From {0} Where num_doc = {1}", headerTable, Id)
                'Obtengo el detalle
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(query, ConnectionString)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    'Regreso el objeto
                    digitalDoctosTiposInfo = CLS_DigitalDoctosTiposDAL.GetEntityObject(dt.Rows(0))
                End If
            Else
                Throw New Exception(String.Format("No encontré la tabla de encabezado del book {0}", CLS_DigitalDoctosTiposDAL.BookName))
            End If
        Catch ex As Exception
            Dim errorMsg As String = String.Format("CLS_DigitalDoctosTiposDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(errorMsg)
            Throw New Exception(errorMsg)
        End Try
        Return digitalDoctosTiposInfo
    End Function
#End Region

#Region "Shared Functions"
    ''' <summary>
    ''' Obtiene el objeto del erp relacionado
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetEntityObject(Row As DataRow) As CLS_DigitalDoctosTiposInfo
        Try
            If Row IsNot Nothing Then
                Dim obj As New CLS_DigitalDoctosTiposInfo
                With obj
                    'num_doc
                    If Not IsDBNull(Row("num_doc")) Then .Id = CInt(Row("num_doc"))
                    .ClavePadre = Row("ClavePadre").ToString().Trim()
                    .ClaveDocto = Row("ClaveDocto").ToString().Trim()
                    .Descripcion = Row("Descripcion").ToString().Trim()
                    .CveEquivalencia_ERP = Row("ClaveEquivalenc").ToString().Trim()
                End With
                Return obj
            Else
                ' This exception and any missing-column error are wrapped here, and callers such
                ' as FindBy wrap them again with their own prefix.
                Throw New Exception("No recibí el parámetro correctamente.")
            End If
        Catch ex As Exception
            Dim errorMsg As String = String.Format("CLS_DigitalDoctosTiposDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(errorMsg)
            Throw New Exception(errorMsg)
        End Try
    End Function

    ''' <summary>
    ''' Busca los Documentos que cumplen con los parámetros de búsqueda
    ''' </summary>
    ''' <param name="DigitalDoctosTiposInfo">Objeto con los filtros de búsqueda</param>
    ''' <returns></returns>
    Public Function FindBy(DigitalDoctosTiposInfo As CLS_DigitalDoctosTiposInfo) As List(Of CLS_DigitalDoctosTiposInfo)
        Dim digitalDoctosTiposList As List(Of CLS_DigitalDoctosTiposInfo) = Nothing
        Try
            ' A Nothing argument throws, and the Catch below wraps that message once more.
            If DigitalDoctosTiposInfo IsNot Nothing Then
                Dim maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                'Obtengo la tabla de encabezado
                Dim headerTable As String = maestra.GetHeaderTableName(CLS_DigitalDoctosTiposDAL.BookName)
                ' If the table name cannot be resolved, FindBy throws nothing and returns Nothing.
                ' The other lookups throw in this case.
                If Not String.IsNullOrEmpty(headerTable) Then
                    'Objeto para comparar
                    Dim compareObj As New CLS_DigitalDoctosTiposInfo
                    'Variable para el filtro del query
                    Dim wFilter As New StringBuilder
                    With DigitalDoctosTiposInfo
                        'num_doc
                        If .Id <> compareObj.Id Then
                            ' " and " is added only after an existing clause, so the first
                            ' condition has no leading connector.
                            If Not String.IsNullOrEmpty(wFilter.ToString.Trim) Then wFilter.Append(" and ")
                            wFilter.Append(String.Format("{0} = {1}", "num_doc", .Id))
                        End If
                        'ClavePadre
                        If .ClavePadre.Trim.ToUpper <> compareObj.ClavePadre.Trim.ToUpper Then
                            If Not String.IsNullOrEmpty(wFilter.ToString.Trim) Then wFilter.Append(" and ")
                            wFilter.Append(String.Format("{0} = '{1}'", "ClavePadre", Funciones.sqlEscape(.ClavePadre)))
                        End If
                        'ClaveDocto
                        If .ClaveDocto.Trim.ToUpper <> compareObj.ClaveDocto.Trim.ToUpper Then
                            If Not String.IsNullOrEmpty(wFilter.ToString.Trim) Then wFilter.Append(" and ")
                            wFilter.Append(String.Format("{0} = '{1}'", "ClaveDocto", Funciones.sqlEscape(.ClaveDocto)))
                        End If
                        'Descripcion
                        If .Descripcion.Trim.ToUpper <> compareObj.Descripcion.Trim.ToUpper Then
                            If Not String.IsNullOrEmpty(wFilter.ToString.Trim) Then wFilter.Append(" and ")
                            wFilter.Append(String.Format("{0} = '{1}'", "Descripcion", Funciones.sqlEscape(.Descripcion)))
                        End If

                        'CveEquivalencia_ERP
                        If .CveEquivalencia_ERP.Trim.ToUpper <> compareObj.CveEquivalencia_ERP.Trim.ToUpper Then
                            If Not String.IsNullOrEmpty(wFilter.ToString.Trim) Then wFilter.Append(" and ")
                            wFilter.Append(String.Format("{0} = '{1}'", "ClaveEquivalenc", Funciones.sqlEscape(.CveEquivalencia_ERP)))
                        End If
                    End With
                    'Creo el query para el encabezado
                    If Not String.IsNullOrEmpty(wFilter.ToString) Then wFilter.Append(" and ")
                    wFilter.Append("num_doc > 0")
                    Dim query As String = String.Format("Select * From {0} Where {1} Order by {2};", headerTable, wFilter.ToString, "NUM_DOC")
                    'Obtengo los datos
                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(query, ConnectionString)
                    ' When no rows are found, the method returns Nothing, not an empty list.
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        'Creo la lista de salida
                        Dim list As New List(Of CLS_DigitalDoctosTiposInfo)
                        ' Rows are mapped in query order, ascending NUM_DOC.
                        For Each row As DataRow In dt.Rows
                            list.Add(CLS_DigitalDoctosTiposDAL.GetEntityObject(row))
                        Next
                        digitalDoctosTiposList = list
                    End If
                End If
            Else
                Throw New Exception("CLS_DigitalDocumentsDAL.FindBy: No recibí una referencia del objeto")
            End If
        Catch ex As Exception
            Dim errorMsg As String = String.Format("CLS_DigitalDocumentsDAL.FindBy: {0}", ex.Message)
            Console.WriteLine(errorMsg)
            Throw New Exception(errorMsg)
        End Try
        Return digitalDoctosTiposList
    End Function

    ''' <summary>
    ''' Obtiene la tabla de tipos de documentos
    ''' </summary>
    ''' <returns></returns>
    Public Function GetDocumentTiposTable() As DataTable
        ' The result is the table exactly as SqlHelper returns it, with no mapping into entity
        ' objects.
        Try
            'Instancio la maestra
            Dim maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            'Obtengo la tabla de encabezado
            Dim headerTable As String = maestra.GetHeaderTableName(CLS_DigitalDoctosTiposDAL.BookName)
            If Not String.IsNullOrEmpty(headerTable) Then
                'Creo el query para el encabezado
                Dim query As String = String.Format("select * from {0} where num_doc > 0;", headerTable)
                'Obtengo el detalle
                Return SqlHelper.ExecuteDatatable(query, ConnectionString)
            Else
                Throw New Exception(String.Format("No encontré la tabla de encabezado del book {0}", CLS_DigitalDoctosTiposDAL.BookName))
            End If
        Catch ex As Exception
            ' Unlike the other methods, this Catch does not write to the console before
            ' rethrowing.
            Dim errorMsg As String = String.Format("CLS_DigitalDoctosTiposDAL.GetDocumentTiposTable: {0}", ex.Message)
            Throw New Exception(errorMsg)
        End Try
    End Function
#End Region

End Class
End Namespace
