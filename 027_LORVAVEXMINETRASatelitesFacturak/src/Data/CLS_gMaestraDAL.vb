Imports System.Text.RegularExpressions
Imports LORVAVEX.EVRERA

Namespace Data

    Partial Public Class CLS_gMaestraDAL

        ''' <summary>
        ''' BookName returns its own literal rather than this constant, so renaming the book means
        ''' changing both.
        ''' </summary>
        Public Const m_BookName As String = "gMaestra"

#Region " Constants and Variables "
        Private m_HeaderTableName As String = String.Empty
        Private m_FieldName As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo.FieldNames = New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo.FieldNames
        Private m_ConnectionString As String

#End Region

        Public m_ColumnasImpuestos As List(Of String)

        ''' <summary>
        ''' If the system connection string is blank, ConnectionString stays Nothing and must be set
        ''' before any lookup is made.
        ''' </summary>
        Public Sub New()
            ''Poner la configuracion default del sistema
            If Not String.IsNullOrWhiteSpace(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                Me.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString

            End If

        End Sub

        ''' <summary>
        ''' The header table is resolved from this name on every call, so an override makes every
        ''' lookup in this class read a different book's table.
        ''' </summary>
        Public Overridable ReadOnly Property BookName() As String
            Get
                Return "gMaestra"
            End Get
        End Property

        ''' la cadena de conexion que se usará para conectar a la BD que corresponda
        ''' a la cual actuaremos... recuerdo esto sirve para los libros default y los
        ''' user books, en donde cada uno de estos pueden ser almacenados en una BD
        ''' diferente
        Public Property ConnectionString() As String
            Get
                Return m_ConnectionString
            End Get
            Set(ByVal Value As String)
                m_ConnectionString = Value

            End Set
        End Property

        Public Overridable ReadOnly Property FieldName() As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo.FieldNames
            Get
                Return m_FieldName
            End Get
        End Property

        Public Property ColumnasImpuestos As List(Of String)
            Get
                Return m_ColumnasImpuestos
            End Get
            Set(ByVal Value As List(Of String))
                m_ColumnasImpuestos = Value
            End Set
        End Property

        Public Property BooksList As List(Of GuardataBooks)

        Public Property IdMaestra As Integer
        Public Property IdComprobante As Integer
        Public Property IdImpuestoTras As Integer
        Public Property IdImpuestoRet As Integer
        Public Property IdPago As Integer
        Public Property IdPagoDocto As Integer
        Public Property IdPagoImpuesto As Integer
        Public Property IdPagoTras As Integer
        Public Property IdPagoRet As Integer

        Public Property IdRecibo As Integer
        Public Property IdBitacora As Integer
        Public Property IdComercioExterior As Integer
        Public Property IdComercioExteriorMercancia As Integer
        Public Property IdMercanciaDescripcionEspecifica As Integer

        ''' <summary>
        ''' Returns Nothing when the book has no header table, and String.Empty when no row matches
        ''' or the column is DBNull, because DBNull.ToString gives an empty string.
        ''' </summary>
        Public Function GetXML(ByVal gMaestraID As Integer) As String

            Try
                ''Para obtener el nombre del maestra que ocuparás ,se debe
                ''de hacer con el CLS_MAESTRA de eBOOKDATA

                Dim eBOOK As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                ' The same connection is used to resolve the table name and to run the query, so
                ' the book's metadata and its data must live in the same database.
                eBOOK.ConnectionString = Me.m_ConnectionString
                ''para obtener el nombre del maestra
                m_HeaderTableName = eBOOK.GetHeaderTableName(BookName)

                If Not String.IsNullOrEmpty(m_HeaderTableName) Then ''si es que encontro el nomarmaestra

                    Dim o_resultado As Object = DataAccess.SqlHelper.ExecuteScalar( _
                                                      String.Format( _
                                                      "SELECT {2} FROM {0} WHERE gMaestraID = {1}", _
                                                       m_HeaderTableName, gMaestraID, _
                                                      Me.FieldName.XML), _
                                                              Me.ConnectionString)
                    Dim s_xml As String
                    If o_resultado Is Nothing Then
                        s_xml = String.Empty
                    Else
                        s_xml = o_resultado.ToString
                    End If
                    Return s_xml

                End If

                Return Nothing

            Catch ex As Exception

                ' Only the message is carried over: the original exception type, inner exception
                ' and stack trace are lost, so callers can only catch Exception.
                Throw New Exception(ex.Message)

            End Try


        End Function

        ''' <summary>
        ''' The caller must pass a non-null string, because Length is read before the null guard
        ''' below.
        ''' </summary>
        Public Function GetGenericXML(ByVal gMaestraUUID As String) As String

            Try
                ''Para obtener el nombre del maestra que ocuparás ,se debe
                ''de hacer con el CLS_MAESTRA de eBOOKDATA

                Dim eBOOK As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                eBOOK.ConnectionString = Me.m_ConnectionString
                ''para obtener el nombre del maestra
                m_HeaderTableName = eBOOK.GetHeaderTableName(BookName)

                If Not String.IsNullOrEmpty(m_HeaderTableName) Then ''si es que encontro el nomarmaestra

                    ' A canonical hyphenated UUID is 36 characters long. Whitespace is stripped
                    ' only from longer input, so a value of 36 characters or fewer is matched
                    ' exactly as given.
                    If gMaestraUUID.Length > 36 Then

                        gMaestraUUID = Regex.Replace(gMaestraUUID, "\s+", "")

                    End If

                    Dim o_resultado As Object = DataAccess.SqlHelper.ExecuteScalar( _
                                                      String.Format( _
                                                      "SELECT {2} FROM {0} WHERE uuid = '{1}' AND {2} LIKE '%{3}%'", _
                                                       m_HeaderTableName, If(gMaestraUUID, String.Empty).Replace("'", "''"), _
                                                      Me.FieldName.XML, Me.FieldName.uuid), _
                                                              Me.ConnectionString)

                    Return If(o_resultado Is Nothing, String.Empty, o_resultado.ToString)


                End If

                Return Nothing

            Catch ex As Exception

                Throw New Exception(ex.Message)

            End Try

        End Function

        ''' <summary>
        ''' This overload matches on the UUID column alone and returns the same Nothing or
        ''' String.Empty results as GetXML by ID.
        ''' </summary>
        Public Function GetXML(ByVal UUID As String) As String

            Try
                ''Para obtener el nombre del maestra que ocuparás ,se debe
                ''de hacer con el CLS_MAESTRA de eBOOKDATA

                Dim eBOOK As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                eBOOK.ConnectionString = Me.m_ConnectionString
                ''para obtener el nombre del maestra
                m_HeaderTableName = eBOOK.GetHeaderTableName(BookName)

                If Not String.IsNullOrEmpty(m_HeaderTableName) Then ''si es que encontro el nomarmaestra

                    Dim o_resultado As Object = DataAccess.SqlHelper.ExecuteScalar( _
                                                      String.Format( _
                                                      "SELECT {0} FROM {1} WHERE {2} = '{3}'", _
                                                      Me.FieldName.XML, m_HeaderTableName, _
                                                      Me.FieldName.uuid, If(UUID, String.Empty).Replace("'", "''")), Me.ConnectionString)
                    Dim s_xml As String
                    If o_resultado Is Nothing Then
                        s_xml = String.Empty
                    Else
                        s_xml = o_resultado.ToString
                    End If
                    Return s_xml


                End If

                Return Nothing

            Catch ex As Exception

                Throw New Exception(ex.Message)

            End Try

        End Function

        ''' <summary>
        ''' Unlike GetXML, this overload does not map a missing row to String.Empty. ExecuteScalar's
        ''' Nothing is returned as Nothing, so callers cannot tell "no header table" apart from "no
        ''' row".
        ''' </summary>
        Public Function GetAcuseCancelado(ByVal gMaestraID As Integer) As String

            Try
                ''Para obtener el nombre del maestra que ocuparás ,se debe
                ''de hacer con el CLS_MAESTRA de eBOOKDATA

                Dim eBook As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                eBook.ConnectionString = Me.m_ConnectionString
                ''para obtener el nombre del maestra
                m_HeaderTableName = eBook.GetHeaderTableName(BookName)

                If Not String.IsNullOrEmpty(m_HeaderTableName) Then ''si es que encontro el nomarmaestra

                    Dim o_resultado As Object = DataAccess.SqlHelper.ExecuteScalar( _
                                                      String.Format( _
                                                      "SELECT {2} FROM {0} WHERE gMaestraID = {1}", _
                                                       m_HeaderTableName, gMaestraID, _
                                                      Me.FieldName.AcuseCancelado), _
                                                              Me.ConnectionString)
                    Return If(o_resultado Is Nothing, Nothing, o_resultado.ToString)


                End If

                Return Nothing

            Catch ex As Exception

                Throw New Exception(ex.Message)

            End Try


        End Function

        ''' <summary>
        ''' This overload returns Nothing both when no header table is found and when no row matches
        ''' the UUID.
        ''' </summary>
        Public Function GetAcuseCancelado(ByVal UUID As String) As String

            Try
                ''Para obtener el nombre del maestra que ocuparás ,se debe
                ''de hacer con el CLS_MAESTRA de eBOOKDATA

                Dim eBook As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                eBook.ConnectionString = Me.m_ConnectionString
                ''para obtener el nombre del maestra
                m_HeaderTableName = eBook.GetHeaderTableName(BookName)

                If Not String.IsNullOrEmpty(m_HeaderTableName) Then ''si es que encontro el nomarmaestra

                    Dim o_resultado As Object = DataAccess.SqlHelper.ExecuteScalar( _
                                                      String.Format( _
                                                      "SELECT {0} FROM {1} WHERE {2} = '{3}'", _
                                                      Me.FieldName.AcuseCancelado, m_HeaderTableName, _
                                                      Me.FieldName.uuid, If(UUID, String.Empty).Replace("'", "''")), Me.ConnectionString)
                    Return If(o_resultado Is Nothing, Nothing, o_resultado.ToString)


                End If

                Return Nothing

            Catch ex As Exception

                Throw New Exception(ex.Message)

            End Try

        End Function

        ''' <summary>
        ''' The column comes from the fieldName argument instead of Me.FieldName, so callers can
        ''' read the XML column of another field layout. A missing row yields Nothing rather than
        ''' String.Empty.
        ''' </summary>
        Public Function GetXML(ByVal gMaestraID As Integer, ByVal fieldName As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo.FieldNames) As String

            Try
                ''Para obtener el nombre del maestra que ocuparás ,se debe
                ''de hacer con el CLS_MAESTRA de eBOOKDATA

                Dim eBook As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                eBook.ConnectionString = Me.m_ConnectionString
                ''para obtener el nombre del maestra
                m_HeaderTableName = eBook.GetHeaderTableName(BookName)

                If Not String.IsNullOrEmpty(m_HeaderTableName) Then ''si es que encontro el nomarmaestra

                    Dim o_resultado As Object = DataAccess.SqlHelper.ExecuteScalar( _
                                                      String.Format( _
                                                      "SELECT {2} FROM {0} WHERE gMaestraID = {1}", _
                                                       m_HeaderTableName, gMaestraID, _
                                                      fieldName.XML), _
                                                              Me.ConnectionString)
                    Return If(o_resultado Is Nothing, Nothing, o_resultado.ToString)


                End If

                Return Nothing

            Catch ex As Exception

                Throw New Exception(ex.Message)

            End Try

        End Function
    End Class


End Namespace
