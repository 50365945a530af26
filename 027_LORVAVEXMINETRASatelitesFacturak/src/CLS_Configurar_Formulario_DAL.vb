' Stores and reads per-form UI component settings, each with a component, description, form, type
' and on/off status, in the "Config_Formulario" book. Insert and Update turn an info object into
' field/value pairs for Functions.InsertinBook and UpdateinBook. Reads look up the book's header
' table name through CLS_MAESTRA, run SQL through SqlHelper on ConnectionString, and map rows back
' with GetentityObject. InstallDefaultValues seeds the default components and inserts only rows
' that GetComponente does not already find, so running it again adds nothing. Every string placed
' inside a SQL literal goes through EscapeSqlValue first.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Public Class CLS_Configurar_Formulario_DAL
    ''' <summary>
    ''' Book name used for writes through Functions and for resolving the header table name that
    ''' every SQL read and the status update query.
    ''' </summary>
    Public Const m_BookNamePrefix As String = "Config_Formulario"

    ''' <summary>
    ''' Stays Nothing when GLOBAL.CONFIG is absent or has an empty connection string, so
    ''' ConnectionString must be set before any SqlHelper call; the book writes through Functions
    ''' never receive it.
    ''' </summary>
    Private m_ConnectionString As String


    Public Sub New()
        If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(
                [GLOBAL].CONFIG.SystemConnectionString) Then
            m_ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
        End If
    End Sub

    Public Property ConnectionString() As String
        Get
            Return m_ConnectionString
        End Get
        Set(ByVal value As String)
            m_ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Id is not sent, so the book assigns the key; the return value is whatever InsertinBook gives
    ''' back. Any failure is rethrown as a plain Exception that keeps only the message.
    ''' </summary>
    Public Function Insert(ConfigurarFacRecInfo As CLS_Configurar_Formulario_Info) As Integer
        Try
            Dim Data As New List(Of CLS_FieldValues)
            With ConfigurarFacRecInfo
                Data.Add(New CLS_FieldValues(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Componente, .Componente, ModEnums.FieldType.String))
                Data.Add(New CLS_FieldValues(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Descripcion, .Descripcion, ModEnums.FieldType.String))
                ' The Boolean is stored as 1 or 0 under the Booleano field type; GetentityObject
                ' converts the column back into Boolean and MetodoBusquedaActual filters on
                ' Estatus='1'.
                Data.Add(New CLS_FieldValues(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Estatus, If(.Estatus = True, 1, 0), ModEnums.FieldType.Booleano))
                Data.Add(New CLS_FieldValues(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Formulario, .Formulario, ModEnums.FieldType.String))
                Data.Add(New CLS_FieldValues(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Tipo, .Tipo, ModEnums.FieldType.String))
            End With

            Return Functions.InsertinBook(m_BookNamePrefix, Data, Nothing)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Sends the same five fields as Insert and selects the row to overwrite by
    ''' ConfigurarFacRecInfo.Id, which maps to the Num_Doc column.
    ''' </summary>
    Public Function Update(ConfigurarFacRecInfo As CLS_Configurar_Formulario_Info) As Integer
        Try
            Dim Data As New List(Of CLS_FieldValues)
            With ConfigurarFacRecInfo
                Data.Add(New CLS_FieldValues(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Componente, .Componente, ModEnums.FieldType.String))
                Data.Add(New CLS_FieldValues(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Descripcion, .Descripcion, ModEnums.FieldType.String))
                Data.Add(New CLS_FieldValues(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Estatus, If(.Estatus = True, 1, 0), ModEnums.FieldType.Booleano))
                Data.Add(New CLS_FieldValues(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Formulario, .Formulario, ModEnums.FieldType.String))
                Data.Add(New CLS_FieldValues(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Tipo, .Tipo, ModEnums.FieldType.String))
            End With

            Return Functions.UpdateinBook(m_BookNamePrefix, Data, Nothing, ConfigurarFacRecInfo.Id)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing for a Nothing row, and also when any column lookup or conversion throws,
    ''' because the exception is swallowed before result is assigned.
    ''' </summary>
    Public Function GetentityObject(Row As DataRow) As CLS_Configurar_Formulario_Info
        Dim result As CLS_Configurar_Formulario_Info = Nothing
        Try
            If Row IsNot Nothing Then
                Dim item As CLS_Configurar_Formulario_Info = New CLS_Configurar_Formulario_Info()
                With item
                    ' A DBNull column leaves the property at its default: 0 for Id, Nothing for
                    ' strings, False for Estatus.
                    If Not IsDBNull(Row(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Id)) Then
                        .Id = Row(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Id)
                    End If

                    If Not IsDBNull(Row(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Componente)) Then
                        .Componente = Row(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Componente)
                    End If

                    If Not IsDBNull(Row(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Descripcion)) Then
                        .Descripcion = Row(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Descripcion)
                    End If

                    If Not IsDBNull(Row(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Estatus)) Then
                        .Estatus = Row(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Estatus)
                    End If

                    If Not IsDBNull(Row(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Formulario)) Then
                        .Formulario = Row(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Formulario)
                    End If

                    If Not IsDBNull(Row(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Tipo)) Then
                        .Tipo = Row(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Tipo)
                    End If

                End With

                result = item
            End If
        Catch
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Loads every row, sorted by Formulario and then Num_doc; the extra lastupdate column is
    ''' ignored by the row mapper, and a row that fails mapping is added as a Nothing entry.
    ''' </summary>
    Public Function GetentityObject() As List(Of CLS_Configurar_Formulario_Info)
        Dim result As List(Of CLS_Configurar_Formulario_Info) = Nothing
        Try
            Dim strTableName As String = New CLS_MAESTRA().GetHeaderTableName(m_BookNamePrefix)
            Dim items As List(Of CLS_Configurar_Formulario_Info) = New List(Of CLS_Configurar_Formulario_Info)()
            Dim Dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT *,getdate() as lastupdate  from {0} order by Formulario,Num_doc", strTableName), ConnectionString)
            For Each Row As DataRow In Dt.Rows
                items.Add(GetentityObject(Row))
            Next

            result = items
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Returns how many rows match all four values exactly, leading spaces included, so 0 means the
    ''' component is not yet stored; InstallDefaultValues relies on this.
    ''' </summary>
    Public Function GetComponente(componente As [String], Descripcion As String, Formulario As String, Tipo As String) As Integer
        ' Assigning Nothing to an Integer gives 0, so the result starts at 0 before the query
        ' runs.
        Dim result As Integer = Nothing
        Try
            Result = 0
            Dim TableName As String = New CLS_MAESTRA().GetHeaderTableName(m_BookNamePrefix)
            Dim Dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE Componente='{1}' and Descripcion = '{2}' and Formulario = '{3}' and Tipo = '{4}'", TableName, EscapeSqlValue(componente), EscapeSqlValue(Descripcion), EscapeSqlValue(Formulario), EscapeSqlValue(Tipo)), ConnectionString)
            If (Dt IsNot Nothing) And (Dt.Rows.Count > 0) Then
                Result = Dt.Rows.Count
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Returns the rows for one form and type, sorted by Componente; InstallDefaultValues uses the
    ''' row count to decide whether a current search-method row exists.
    ''' </summary>
    Public Function GetComponente(ByVal Formulario As String, ByVal Tipo As String) As DataTable
        Try
            Dim TableName As String = New CLS_MAESTRA().GetHeaderTableName(m_BookNamePrefix)
            Return SqlHelper.ExecuteDatatable(String.Format("SELECT DISTINCT * from {0} where formulario='{1}' and tipo='{2}' order by Componente", TableName, EscapeSqlValue(Formulario), EscapeSqlValue(Tipo)), ConnectionString)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns String.Empty when no search-method row for this formulario has Estatus 1, and
    ''' throws when the book has no table.
    ''' </summary>
    Public Function MetodoBusquedaActual(Formulario As String) As String
        Dim result As String = Nothing
        Try
            Result = String.Empty
            Dim TableName As String = New CLS_MAESTRA().GetHeaderTableName(m_BookNamePrefix)
            If String.IsNullOrEmpty(TableName) Then
                Throw New Exception(String.Format("No existe la tabla principal para {0}", m_BookNamePrefix))
            Else
                Dim Dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * from {0} where formulario = '{1}' and Tipo = 'ActualMEtodoBusqueda' and Estatus='1'", TableName, EscapeSqlValue(Formulario)), ConnectionString)
                If (Dt IsNot Nothing) And (Dt.Rows.Count > 0) Then
                    ' When several active rows exist, the Componente of the first returned row is
                    ' used, and the query has no ORDER BY to fix which one that is.
                    Result = Dt.Rows(0)(CLS_Configurar_Formulario_Info.DataBaseFieldNames.Componente).ToString()
                End If

            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Returns an empty info object (Id 0, strings Nothing, Estatus False) rather than Nothing when
    ''' no active row exists. Unlike MetodoBusquedaActual, an empty table name is not checked here.
    ''' </summary>
    Public Function MetodoBusquedaActualInfo(Formulario As String) As CLS_Configurar_Formulario_Info
        Dim result As CLS_Configurar_Formulario_Info = Nothing
        Try
            Dim TableName As String = New CLS_MAESTRA().GetHeaderTableName(m_BookNamePrefix)
            Result = New CLS_Configurar_Formulario_Info
            Dim Dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * from {0} where formulario = '{1}' and Tipo = 'ActualMEtodoBusqueda' and Estatus='1'", TableName, EscapeSqlValue(Formulario)), ConnectionString)
            If (Dt IsNot Nothing) And (Dt.Rows.Count > 0) Then
                Result = GetentityObject(Dt.Rows(0))
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

        Return result
    End Function

    Public Function InstallDefaultValues() As Boolean
        Dim result As Boolean = Nothing
        Try
            Dim ConfigurarFacRecInfo As New CLS_Configurar_Formulario_Info
            ' TiposBusqueda.SearchMothXYear is 0. It is later assigned to the string Componente,
            ' so the seeded current-method row stores "0" with Formulario and Tipo as given below.
            Dim Formulario As Integer = CLS_Configurar_Formulario_Info.TiposBusqueda.SearchMothXYear
            Dim CodigoActual As String = "SearchMothXYear"
            Dim DescripcionActual As String = "Buscar por Año/Mes"
            ' Parallel to ComponenteDescripcion: entry i of each array forms one row, so both must
            ' keep the same length and order (20 entries each).
            Dim Componente As String() = {"chkBTDisponibles",
"rdbTipoDocumento",
"btnBusqueda",
"txtNumeroFactura",
"btNuevoDocumento",
"chkBtnDocFechaSistema",
"btnEstadoCuenta",
"btnBtnVisualizarDoc",
"btnDevoluciones",
"btnRelacionarDoc",
"btnImportarDoc",
"rdbMostrar",
"rdbBusquedaxFecha",
"btnNotaCredito",
"btnVistaAutomatica",
"btnCancelarNC",
"btnVisualizarSolCancDoc",
"btnEstadoAvanzado",
"btnBuscarPorFecha",
"btnCancelarDoc"}
            Dim ComponenteDescripcion As String() = {" Boton Toggle para búsquedas BT Disponibles",
" DropDownList para seleccionar el tipo de búsqueda (Nota de Crédito / Factura)",
" Botón de búsqueda",
" TextBox para el número de factura",
" Botón para crear nueva factura",
" CheckBox para seleccionar fecha del sistema codigoDocumentos",
" Botón para visualizar EstadoCuenta",
" Botón para visualizar Documento",
" Botón para acceder a las devoluciones",
" Botón para relacionar documentos",
" Botón para importar documentos",
" DropDownList para seleccionar el modo mostrar (Avanzado / Rapido)",
" DropDownList para seleccionar el modo de busqueda por fecha (Documento / Cliente)",
" Botón para acceder a la funcionalidad de Nota de Credito",
" CheckBox para activar la vista automática de documentos",
" Botón para visualizar la consulta de Solicita Cancelar Documento",
" Botón para visualizar la consulta de Solicita Cancelar Documento",
" Botón para acceder a la Consulta avanzada de facturas",
" Botón para buscar por fecha",
" Botón para cancelar documentos"}
            For i As Int32 = 0 To Componente.Length - 1
                ' The existence check includes the description text, so changing a description
                ' here makes a later run insert a second row for the same component.
                If GetComponente(Componente(i), ComponenteDescripcion(i), CodigoActual, "SearchMothXYear") = 0 Then
                    ConfigurarFacRecInfo = New CLS_Configurar_Formulario_Info
                    ConfigurarFacRecInfo.Componente = Componente(i).ToString()
                    ConfigurarFacRecInfo.Descripcion = ComponenteDescripcion(i).ToString()
                    ConfigurarFacRecInfo.Formulario = CodigoActual
                    ConfigurarFacRecInfo.Tipo = "SearchMothXYear"
                    ConfigurarFacRecInfo.Estatus = True
                    Insert(ConfigurarFacRecInfo)
                End If
            Next

            ' Second group of components, paired by index with FormulariosDescripcion and seeded
            ' with Estatus False, so they start switched off.
            Dim Formularios As String() = {"btnBusXDoc",
"rdbFiltroOrden",
"rdbFacturaNV",
"btnNotaCredito",
"rdbNCreditoConNV"}
            Dim FormulariosDescripcion As String() = {"Boton 1 para Búsqueda x Documento",
"Columna a filtrar",
"Asc/Desc",
"Boton para acceder a la funcionalidad de Nota de Credito",
"Nota de crédito con NV"}
            For i As Int32 = 0 To Formularios.Length - 1
                If GetComponente(Formularios(i), FormulariosDescripcion(i), CodigoActual, "SearchMothXYear") = 0 Then
                    ConfigurarFacRecInfo = New CLS_Configurar_Formulario_Info
                    ConfigurarFacRecInfo.Componente = Formularios(i).ToString()
                    ConfigurarFacRecInfo.Descripcion = FormulariosDescripcion(i).ToString()
                    ConfigurarFacRecInfo.Formulario = CodigoActual
                    ConfigurarFacRecInfo.Tipo = "SearchMothXYear"
                    ConfigurarFacRecInfo.Estatus = False
                    Insert(ConfigurarFacRecInfo)
                End If
            Next

            ' The check uses only form and type, so any existing current-method row blocks this
            ' insert, whatever Componente it holds; at most one such row is seeded per run.
            If GetComponente(CodigoActual, "ActualMEtodoBusqueda").Rows.Count = 0 Then
                ConfigurarFacRecInfo = New CLS_Configurar_Formulario_Info
                ConfigurarFacRecInfo.Componente = Formulario
                ConfigurarFacRecInfo.Descripcion = DescripcionActual
                ConfigurarFacRecInfo.Formulario = CodigoActual
                ConfigurarFacRecInfo.Tipo = "ActualMEtodoBusqueda"
                ConfigurarFacRecInfo.Estatus = True
                Insert(ConfigurarFacRecInfo)
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Sets Estatus on every row matching componente and formulario, whatever their Tipo, and
    ''' returns ExecuteNonQuery's affected-row count. Estatus is written into the SQL unquoted as a
    ''' number.
    ''' </summary>
    Public Function Update(Id As Integer, Componente As String, Estatus As Integer, Formulario As String) As Integer
        Dim result As Integer = Nothing
        Try
            Dim TableName As String = New CLS_MAESTRA().GetHeaderTableName(m_BookNamePrefix)
            Result = SqlHelper.ExecuteNonQuery(String.Format("UPDATE {0} set Estatus = {1} where componente = '{2}' and formulario = '{3}'", TableName, Estatus, EscapeSqlValue(Componente), EscapeSqlValue(Formulario)), ConnectionString)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a '...' SQL literal; for example d'a
    ''' becomes d''a. Nothing is passed through, and String.Format then renders it as an empty
    ''' string.
    ''' </summary>
    Private Shared Function EscapeSqlValue(value As String) As String
        If value Is Nothing Then
            Return Nothing
        End If
        Return value.Replace("'", "''")
    End Function

#Region "Search Methods & Parameters"

#End Region
End Class
