' Stores and reads vehicle-sale complement records through the eBOOK book layer, with every call
' keyed by the book name that BookName exposes. Insert and Update flatten a CLS_VentaVehiculosInfo
' into a list of column-name, string-value and field-type entries and hand that list to the book
' functions; Update also passes the record Id. The two lookups use CLS_MAESTRA to find the book's
' header table, build a SELECT by string formatting, and map only the first returned row back into
' an info object through GetComplementofromDataRow. The write and read paths use the same constant
' names as column names, so a record written here can be read back field for field.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace DataLayer.Complementos
    ''' <summary>
    ''' Clase de Acceso a Datos para la Generación de Información para el Complemento
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CLS_VentaVehiculosDAO

        Inherits CLS_BaseDataObject
        ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
        Private Const NAME_ATTRIBUTE_ADUANA As String = "NAME_ATTRIBUTE_ADUANA"
        Private Const NAME_ATTRIBUTE_ADUANAFECHA As String = "NAME_ATTRIBUTE_ADUANAFECHA"
        Private Const NAME_ATTRIBUTE_ADUANANUMERO As String = "NAME_ATTRIBUTE_ADUANANUMERO"
        Private Const NAME_ATTRIBUTE_CLAVEVEHICULAR As String = "NAME_ATTRIBUTE_CLAVEVEHICULAR"
        Private Const NAME_ATTRIBUTE_NIV As String = "NAME_ATTRIBUTE_NIV"
        Private Const NAME_FIELD_ID As String = "NAME_FIELD_ID"
        Private Const NAME_NODE_OPERACION_BOOK_ID As String = "NAME_NODE_OPERACION_BOOK_ID"
        Private Const NAME_NODE_OPERACION_GENERIC_ID As String = "NAME_NODE_OPERACION_GENERIC_ID"
        Private Const NAME_NODE_OPERACION_ID As String = "NAME_NODE_OPERACION_ID"
        Private Const NAME_NODE_VERSION As String = "NAME_NODE_VERSION"

#Region "Propiedades"

        ''' <summary>
        ''' Shared, so every method uses one book identifier. InsertinBook, UpdateinBook and
        ''' GetHeaderTableName all receive it as their key, so changing it moves all reads and
        ''' writes to another book.
        ''' </summary>
        Public Shared ReadOnly Property BookName As String
            Get
                Return "ComplementoVentaVehiculos"
            End Get
        End Property

#End Region

#Region "Funciones"

        Private Function GetTableName() As String
            ' Returns exactly what GetHeaderTableName yields, including the empty string it
            ' returns when it skips the lookup.
            Return GetHeaderTableName()
        End Function

        ''' <summary>
        ''' Devuelve el Nombre de la Tabla
        ''' </summary>
        ''' <returns>Cadena de Caracteres con el Nombre de la Tabla</returns>
        ''' <remarks></remarks>
        Private Function GetHeaderTableName() As String
            ' Starts empty, so the method returns an empty string rather than Nothing when either
            ' guard below fails.
            Dim HeaderTableName As String = String.Empty
            ' The lookup runs only when the global configuration exists and this object has a
            ' non-empty connection string; otherwise no CLS_MAESTRA is created.
            If LORVAVEX.EVRERA.[GLOBAL].CONFIG IsNot Nothing Then
                If Not String.IsNullOrEmpty(Me.ConnectionString) Then
                    Dim cls As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                    ' CLS_MAESTRA resolves the book name to its header table name, and that name
                    ' is returned unchanged.
                    HeaderTableName = cls.GetHeaderTableName(BookName)
                End If
            End If
            Return HeaderTableName
        End Function

#End Region

        ''' <summary>
        ''' Guarda el Complemento
        ''' </summary>
        ''' <param name="ComplementoInfo">Información de la Complemento</param>
        ''' <returns>Entero</returns>
        ''' <remarks></remarks>
        Public Function Insert(ComplementoInfo As EntityObjects.Complementos.CLS_VentaVehiculosInfo) As Integer
            Try
                ' The entries follow the same order as in Update, so both writes send the same
                ' nine columns. The record Id is not among them, which leaves it to the book layer
                ' on insert.
                Dim CampoValores As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                With ComplementoInfo
                    CampoValores.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(NAME_NODE_VERSION, .Version, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    CampoValores.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(NAME_ATTRIBUTE_CLAVEVEHICULAR, .ClaveVehicular, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    CampoValores.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(NAME_ATTRIBUTE_NIV, .NIV, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    CampoValores.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(NAME_ATTRIBUTE_ADUANANUMERO, .AduanaNumero, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    ' Non-text values are turned into strings with CStr and tagged with their
                    ' FieldType, so the book layer gets text plus a type marker. CStr formats the
                    ' date using the current culture.
                    CampoValores.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(NAME_ATTRIBUTE_ADUANAFECHA, CStr(.AduanaFecha), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date))
                    CampoValores.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(NAME_ATTRIBUTE_ADUANA, .Aduana, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    CampoValores.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(NAME_NODE_OPERACION_ID, CStr(.OperacionId), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                    CampoValores.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(NAME_NODE_OPERACION_BOOK_ID, CStr(.OperacionBookId), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                    CampoValores.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(NAME_NODE_OPERACION_GENERIC_ID, CStr(.OperacionGenericId), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                End With
                ' The third argument is passed as Nothing, and the Integer that InsertinBook
                ' returns is passed back to the caller unchanged.
                Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, CampoValores, Nothing)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Actualiza el Complemento
        ''' </summary>
        ''' <param name="ComplementoInfo">Información de la Complemento</param>
        ''' <returns>Entero</returns>
        ''' <remarks></remarks>
        Public Function Update(ComplementoInfo As EntityObjects.Complementos.CLS_VentaVehiculosInfo) As Integer
            Try
                Dim CampoValores As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                With ComplementoInfo
                    CampoValores.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(NAME_NODE_VERSION, .Version, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    CampoValores.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(NAME_ATTRIBUTE_CLAVEVEHICULAR, .ClaveVehicular, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    CampoValores.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(NAME_ATTRIBUTE_NIV, .NIV, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    CampoValores.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(NAME_ATTRIBUTE_ADUANANUMERO, .AduanaNumero, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    CampoValores.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(NAME_ATTRIBUTE_ADUANAFECHA, CStr(.AduanaFecha), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date))
                    CampoValores.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(NAME_ATTRIBUTE_ADUANA, .Aduana, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    CampoValores.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(NAME_NODE_OPERACION_ID, CStr(.OperacionId), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                    CampoValores.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(NAME_NODE_OPERACION_BOOK_ID, CStr(.OperacionBookId), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                    CampoValores.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(NAME_NODE_OPERACION_GENERIC_ID, CStr(.OperacionGenericId), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                End With
                ' Uses the same field list as Insert, while ComplementoInfo.Id picks the record to
                ' change. An info object read through GetComplementofromDataRow already carries
                ' the Id needed here.
                Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, CampoValores, Nothing, ComplementoInfo.Id)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Busca Un Registro por su Identificador
        ''' </summary>
        ''' <param name="GenericOperationId">Identificador de la Operacion</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetComplementoByGenericId(GenericOperationId As Integer) As EntityObjects.Complementos.CLS_VentaVehiculosInfo
            Dim HeaderTableName As String
            Dim Query As String
            Dim qResult As New DataTable
            ' Starts as Nothing, so any path that finds no row returns Nothing.
            Dim Result As EntityObjects.Complementos.CLS_VentaVehiculosInfo = Nothing
            Try
                ' Unlike the instance in GetHeaderTableName, this one is given the current
                ' connection string before it resolves the table for BookName.
                Dim bh = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                HeaderTableName = bh.GetHeaderTableName(BookName)
                ' The integer is formatted straight into the SQL text, so for GenericOperationId
                ' 42 the filter reads WHERE IdOperacionGenerica = 42. The column is named
                ' literally here instead of through NAME_NODE_OPERACION_GENERIC_ID.
                Query = String.Format("SELECT * FROM {0} WHERE IdOperacionGenerica = {1}", HeaderTableName, GenericOperationId)
                qResult = Me.ExecuteDatatable(Query, Nothing, Nothing)

                ' These checks guard the row access: a Nothing table or zero rows leave Result as
                ' Nothing, and when several rows match only the first one is mapped.
                If qResult IsNot Nothing Then
                    If qResult.Rows.Count > 0 Then
                        Result = GetComplementofromDataRow(qResult.Rows(0))
                    End If
                End If
                Return Result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Busca Un Registro por su Identificador
        ''' </summary>
        ''' <param name="OperationBookId">Identificador de la Operacion</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetComplementoByOperationId(OperationBookId As Integer, OperationId As Integer) As EntityObjects.Complementos.CLS_VentaVehiculosInfo
            Dim HeaderTableName As String
            Dim Query As String
            Dim qResult As New DataTable
            ' Starts as Nothing, so both an empty table name and an empty result return Nothing.
            Dim Result As EntityObjects.Complementos.CLS_VentaVehiculosInfo = Nothing
            Try
                Dim bh = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                HeaderTableName = bh.GetHeaderTableName(BookName)
                ' An empty table name skips the query entirely.
                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    ' Both keys must match. With OperationBookId 3 and OperationId 15, the filter
                    ' compares the book-id column to 3 and the operation-id column to 15, using
                    ' the same constants that Insert writes to.
                    Query = String.Format("SELECT * FROM {0} WHERE {1} = {2} AND {3} = {4}", HeaderTableName, NAME_NODE_OPERACION_BOOK_ID, OperationBookId, NAME_NODE_OPERACION_ID, OperationId)
                    qResult = Me.ExecuteDatatable(Query, Nothing, Nothing)
                    If qResult IsNot Nothing Then
                        If qResult.Rows.Count > 0 Then
                            ' As in the other lookup, only the first matching row becomes the
                            ' result.
                            Result = GetComplementofromDataRow(qResult.Rows(0))
                        End If
                    End If
                End If
                Return Result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Maps one row into a new info object, reading the same column names that Insert and
        ''' Update write plus NAME_FIELD_ID for the Id. A Nothing row yields Nothing.
        ''' </summary>
        Private Function GetComplementofromDataRow(Row As DataRow) As EntityObjects.Complementos.CLS_VentaVehiculosInfo
            Dim Result As EntityObjects.Complementos.CLS_VentaVehiculosInfo = Nothing
            If Row IsNot Nothing Then
                Result = New EntityObjects.Complementos.CLS_VentaVehiculosInfo
                With Result
                    ' Id, AduanaFecha and the three operation ids are cast with CType, which
                    ' throws InvalidCastException when the column holds DBNull. The text columns
                    ' use ToString instead, which turns DBNull into an empty string.
                    .Id = CType(Row(NAME_FIELD_ID), Integer)
                    .Version = Row(NAME_NODE_VERSION).ToString
                    .ClaveVehicular = Row(NAME_ATTRIBUTE_CLAVEVEHICULAR).ToString
                    .NIV = Row(NAME_ATTRIBUTE_NIV).ToString
                    .AduanaNumero = Row(NAME_ATTRIBUTE_ADUANANUMERO).ToString
                    ' The date is read back as a Date, matching the CStr conversion and Date field
                    ' type used when writing.
                    .AduanaFecha = CType(Row(NAME_ATTRIBUTE_ADUANAFECHA), Date)
                    .Aduana = Row(NAME_ATTRIBUTE_ADUANA).ToString
                    ' The three operation ids read here are the same columns that
                    ' GetComplementoByOperationId filters on, so a row found by that lookup
                    ' returns its own keys unchanged.
                    .OperacionId = CType(Row(NAME_NODE_OPERACION_ID), Integer)
                    .OperacionBookId = CType(Row(NAME_NODE_OPERACION_BOOK_ID), Integer)
                    .OperacionGenericId = CType(Row(NAME_NODE_OPERACION_GENERIC_ID), Integer)
                End With
            End If
            Return Result
        End Function

    End Class
End Namespace
