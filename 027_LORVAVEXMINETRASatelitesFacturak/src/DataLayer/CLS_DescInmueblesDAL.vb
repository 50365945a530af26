' Builds property-description entity objects from data rows and resolves the header table that
' holds those descriptions for the book "DescInmNotarios". The table lookup goes through
' CLS_MAESTRA, and it is attempted only once global configuration exists and ConnectionString is
' set. Row conversion copies each non-null column into a CLS_DescInmuebles and keeps the result
' only when its ID is positive.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace DataLayer
    Public Class CLS_DescInmueblesDAL

        ''' <summary>
        ''' Book key passed to CLS_MAESTRA.GetHeaderTableName to find the descriptions table.
        ''' </summary>
        Public Const m_BookName As String = "DescInmNotarios"
        ''' <summary>
        ''' Must be non-empty before any table name is resolved; an empty value makes the lookup
        ''' return an empty string.
        ''' </summary>
        Public Property ConnectionString As String

        ''' <summary>
        ''' Delegates to GetHeaderTableName, so both return the same name under the same conditions.
        ''' </summary>
        Private Function GetTableName() As String
            Return GetHeaderTableName()
        End Function

        ''' <summary>
        ''' Función para obtener el nombre de tabla en donde se van a
        ''' capturar los datos de las descripciones de inmuebles
        ''' </summary>
        ''' <returns>Nombre de la tabla de descripciones de inmuebles</returns>
        Private Function GetHeaderTableName() As String
            ' Stays empty when either guard below fails, so callers get an empty string instead of
            ' an exception.
            Dim l_Result As String = String.Empty
            If [GLOBAL].CONFIG IsNot Nothing Then
                If Not String.IsNullOrEmpty(Me.ConnectionString) Then
                    ' A new CLS_MAESTRA is created on every call, so nothing is cached between
                    ' lookups.
                    l_Result = (New CLS_MAESTRA()).GetHeaderTableName(m_BookName)
                End If
            End If

            Return l_Result
        End Function

        ''' <summary>
        ''' Every CONST_ column must exist in Row's table, or the lookup throws and is rewrapped
        ''' below.
        ''' </summary>
        Public Function GetEntityObjects(Row As DataRow) As CLS_DescInmuebles
            Try
                Dim l_Result As CLS_DescInmuebles = Nothing
                Dim l_EntityObject As CLS_DescInmuebles = New CLS_DescInmuebles()
                With l_EntityObject
                    ' Columns holding DBNull are skipped, leaving that property at the value
                    ' CLS_DescInmuebles starts with.
                    If Not IsDBNull(Row(CLS_DescInmuebles.CONST_Calle)) Then
                        .Calle = CStr(Row(CLS_DescInmuebles.CONST_Calle))
                    End If
                    If Not IsDBNull(Row(CLS_DescInmuebles.CONST_CodigoPostal)) Then
                        .CodigoPostal = CStr(Row(CLS_DescInmuebles.CONST_CodigoPostal))
                    End If
                    If Not IsDBNull(Row(CLS_DescInmuebles.CONST_Colonia)) Then
                        .Colonia = CStr(Row(CLS_DescInmuebles.CONST_Colonia))
                    End If
                    If Not IsDBNull(Row(CLS_DescInmuebles.CONST_Estado)) Then
                        .Estado = CStr(Row(CLS_DescInmuebles.CONST_Estado))
                    End If
                    If Not IsDBNull(Row(CLS_DescInmuebles.CONST_ID)) Then
                        ' CInt converts the stored value, so a numeric string such as "7" also
                        ' gives ID 7.
                        .ID = CInt(Row(CLS_DescInmuebles.CONST_ID))
                    End If
                    If Not IsDBNull(Row(CLS_DescInmuebles.CONST_Localidad)) Then
                        .Localidad = CStr(Row(CLS_DescInmuebles.CONST_Localidad))
                    End If
                    If Not IsDBNull(Row(CLS_DescInmuebles.CONST_Municipio)) Then
                        .Municipio = CStr(Row(CLS_DescInmuebles.CONST_Municipio))
                    End If
                    If Not IsDBNull(Row(CLS_DescInmuebles.CONST_NoExterior)) Then
                        .NoExterior = CStr(Row(CLS_DescInmuebles.CONST_NoExterior))
                    End If
                    If Not IsDBNull(Row(CLS_DescInmuebles.CONST_NoInterior)) Then
                        .NoInterior = CStr(Row(CLS_DescInmuebles.CONST_NoInterior))
                    End If
                    If Not IsDBNull(Row(CLS_DescInmuebles.CONST_Pais)) Then
                        .Pais = CStr(Row(CLS_DescInmuebles.CONST_Pais))
                    End If
                    If Not IsDBNull(Row(CLS_DescInmuebles.CONST_Referencia)) Then
                        .Referencia = CStr(Row(CLS_DescInmuebles.CONST_Referencia))
                    End If
                    If Not IsDBNull(Row(CLS_DescInmuebles.CONST_TipoInmueble)) Then
                        .TipoInmueble = CStr(Row(CLS_DescInmuebles.CONST_TipoInmueble))
                    End If
                End With
                ' A row whose ID is 7 returns the filled object; a row whose ID is 0 or negative
                ' falls through to Nothing.
                If l_EntityObject.ID > 0 Then
                    l_Result = l_EntityObject
                    Return l_Result
                End If
            Catch ex As Exception
                ' Only the original message text is kept, embedded between the fixed Spanish
                ' prefix and suffix.
                Throw New Exception("Ocurrio un error al intentar obtener los datos" + ex.Message + " - Revise sus datos e Intente nuevamente.")
            End Try
            ' Reached whenever the ID check fails.
            Return Nothing
        End Function

        ''' <summary>
        ''' Inserta los datos de las descripciones de inmuebles
        ''' </summary>
        Public Function Insert(DescInmuebles As CLS_DescInmuebles) As Integer
            Return 0
        End Function
    End Class
End Namespace
