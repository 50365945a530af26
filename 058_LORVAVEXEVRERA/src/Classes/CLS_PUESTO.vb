' Reads and writes PUESTO rows in two SQL Server databases, one reached through
' CONFIG.CONN_STRING_PASS and one through CONFIG_CORP.DbMinetraConnectionString, and sends a row
' to a late-bound web service object. The shared lookups choose a database from the
' LoadFromDbMinetra flag and return CLS_PUESTO objects filled from the first matching row. The
' instance methods build SQL text from the object's state. Insert and Update then hand the row's
' identity to m_PERMISOS. Most methods catch their own errors and show a message box;
' SaveInDbMinetra, GetAllPuestos and GetEntityObject rethrow a wrapped exception instead.
Imports System.Data.SqlClient
Imports System.Text

Namespace Classes
    ''' <summary>
    ''' Besides its three properties, the object carries the m_NIVEL, m_DIAINI, m_DIAFIN, m_HORAINI,
    ''' m_HORAFIN, m_DIAS and per-day fields used below. None of these are declared in this class,
    ''' and they are filled by the loaders here.
    ''' </summary>
    Public Class CLS_PUESTO
        Inherits CLS_ELEMENTO

        ''' <summary>
        ''' The permissions helper is created up front because Insert and Update call it after their
        ''' SQL succeeds.
        ''' </summary>
        Public Sub New()
            m_PERMISOS = New CLS_PERMISOS()
        End Sub

#Region "Propiedades Clase"
        ''' <summary>
        ''' Holds CVEELEMENTO, the identity of the row. Update and Delete rely on it being loaded
        ''' first.
        ''' </summary>
        Public Property ID As Integer
        ''' <summary>
        ''' Holds CLAVEPUESTO. Update and GetPuestoByClave_ use it as the lookup key, so Update
        ''' never changes it.
        ''' </summary>
        Public Property Clave As String
        Public Property Descripcion As String
#End Region

#Region "Métodos de insertar/actualizar/borrar"
        ''' <summary>
        ''' Doubles each single quote so a value can sit inside a '...' SQL literal, and turns
        ''' Nothing into an empty literal. For example, O'Neil becomes O''Neil.
        ''' </summary>
        Private Shared Function SqlText(value As String) As String
            Return If(value, String.Empty).Replace("'", "''")
        End Function

        ''' <summary>
        ''' The batch inserts the row, then selects SCOPE_IDENTITY, so the scalar is the new
        ''' CVEELEMENTO. On any error a message is shown and 0 is returned.
        ''' </summary>
        Overridable Function Insert() As Integer
            Try
                Dim res As New Integer
                ' Format with "HH:mm:ss" keeps only the time of day, so a time of 8:30 PM is
                ' stored as '20:30:00' whatever date the value carries.
                res = CInt(DataAccess.SqlHelper.ExecuteScalar("INSERT INTO PUESTO " _
                                                  & "(CLAVEPUESTO,NOMBREPUESTO,NIVEL,DIAINI,DIAFIN,DIAS,HORAINI,HORAFIN) " _
                                                  & "VALUES ('" & SqlText(Clave) & "','" & SqlText(Descripcion) & "'," & m_NIVEL.ToString & "," & m_DIAINI.ToString & "," & m_DIAFIN.ToString & ",'" & SqlText(m_DIAS) & "','" & Format(m_HORAINI, "HH:mm:ss") & "','" & Format(m_HORAFIN, "HH:mm:ss") & "'); SELECT CAST(SCOPE_IDENTITY() AS INT)", CONFIG.CONN_STRING_PASS))

                ' Permissions are set only after the insert has produced the new identity, since
                ' they are keyed on it.
                m_PERMISOS.SetPermisosPuesto_(res)

                Return res
            Catch ex As Exception
                MessageBox.Show("No se pudo efectuar la tarea debido al siguiente error: " & vbNewLine & ex.Message)
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Writes to the other database and adds the NLIC license column. It sets no permissions,
        ''' and it rethrows a wrapped exception instead of showing a message, so callers must catch.
        ''' </summary>
        Public Overridable Function SaveInDbMinetra(License As String) As Integer
            Try
                Dim res As Integer = CInt(DataAccess.SqlHelper.ExecuteScalar("INSERT INTO PUESTO " _
                                                  & "(CLAVEPUESTO,NOMBREPUESTO,NIVEL,DIAINI,DIAFIN,DIAS,HORAINI,HORAFIN,NLIC) " _
                                                  & "VALUES ('" & SqlText(Clave) & "','" & SqlText(Descripcion) & "'," & m_NIVEL.ToString & "," & m_DIAINI.ToString & "," & m_DIAFIN.ToString & ",'" & SqlText(m_DIAS) & "','" & Format(m_HORAINI, "HH:mm:ss") & "','" & Format(m_HORAFIN, "HH:mm:ss") & "','" & SqlText(License) & "')", CONFIG_CORP.DbMinetraConnectionString))

                Return res
            Catch ex As Exception
                Throw New Exception(String.Format("Ha ocurrido un error al tratar de guardar el Puesto debido al siguiente error: " & vbNewLine & "{0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Copies this object onto the service's Puesto object and passes it to InsertaPuesto,
        ''' returning what that call returns. A Nothing Puesto yields 0. After a caught error the
        ''' function ends without Return, so it yields the Integer default, 0.
        ''' </summary>
        Overridable Function ImportToDbConsfotWS(Puesto As Object, MinetraWS As Object, License As String) As Integer
            Try
                ' Puesto and MinetraWS are Object, so their members are resolved at run time. A
                ' missing member fails only when the call runs, and the Catch below shows it.
                If Puesto IsNot Nothing Then
                    Puesto.CLAVEPUESTO = Clave
                    Puesto.NOMBREPUESTO = Descripcion
                    Puesto.NIVEL = m_NIVEL
                    Puesto.DIAINI = m_DIAINI
                    Puesto.DIAFIN = m_DIAFIN
                    Puesto.HORAINI = HoraInicial
                    Puesto.HORAFIN = HoraFinal
                    Puesto.DIAS = m_DIAS
                    ' Each of the seven DIAS positions, Monday first, is a day flag, and any
                    ' non-blank character means on. For "LM  V  ", Monday, Tuesday and Friday are
                    ' True, while the others are False. Mid past the end of a short string gives
                    ' "", which reads as off.
                    Puesto.LUNES = IIf(Trim(Mid(m_DIAS, 1, 1)) = String.Empty, False, True)
                    Puesto.MARTES = IIf(Trim(Mid(m_DIAS, 2, 1)) = String.Empty, False, True)
                    Puesto.MIERCOLES = IIf(Trim(Mid(m_DIAS, 3, 1)) = String.Empty, False, True)
                    Puesto.JUEVES = IIf(Trim(Mid(m_DIAS, 4, 1)) = String.Empty, False, True)
                    Puesto.VIERNES = IIf(Trim(Mid(m_DIAS, 5, 1)) = String.Empty, False, True)
                    Puesto.SABADO = IIf(Trim(Mid(m_DIAS, 6, 1)) = String.Empty, False, True)
                    Puesto.DOMINGO = IIf(Trim(Mid(m_DIAS, 7, 1)) = String.Empty, False, True)
                    Return MinetraWS.InsertaPuesto(Puesto, License)
                End If
                Return 0
            Catch ex As Exception
                MessageBox.Show("No se pudo efectuar la tarea debido al siguiente error: " & vbNewLine & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Updates the row whose CLAVEPUESTO equals Clave and returns the helper's result. The
        ''' value is 0 after an error.
        ''' </summary>
        Overridable Function Update() As Integer
            Try
                Dim res As New Integer
                res = DataAccess.SqlHelper.ExecuteNonQuery("UPDATE PUESTO SET " _
                & "NOMBREPUESTO='" & SqlText(Descripcion) & "'" _
                & ",NIVEL=" & m_NIVEL.ToString _
                & ",DIAINI=" & m_DIAINI.ToString _
                & ",DIAFIN=" & m_DIAFIN.ToString _
                & ",DIAS='" & SqlText(m_DIAS) & "'" _
                & ",HORAINI='" & Format(m_HORAINI, "HH:mm:ss") & "'" _
                & ",HORAFIN='" & Format(m_HORAFIN, "HH:mm:ss") & "'" _
                & "WHERE CLAVEPUESTO='" & SqlText(Clave) & "'" _
                , CONFIG.CONN_STRING_PASS)

                ' Permissions use ID, not a value read back from the database, so ID must match
                ' the row that was just updated.
                m_PERMISOS.SetPermisosPuesto_(ID)

                Return res
            Catch ex As Exception
                MessageBox.Show("No se pudo efectuar la tarea debido al siguiente error: " & vbNewLine & ex.Message)
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Refuses to delete when the MINT movements table references this position. Otherwise it
        ''' deletes the PUESTO row and the MINT product row in one batch. The refusal is raised
        ''' inside the Try, so it is shown as a message and the function returns 0.
        ''' </summary>
        Overridable Function Delete() As Integer
            Dim StrSql As New StringBuilder
            Try
                StrSql.AppendLine("SELECT DISTINCT [FECHAMOV],[cidnombreconcepto],[cNumeroEmpleado],[cCodigoCliente] ")
                StrSql.AppendLine("FROM [MINT].[dbo].[admMovimientos] mov")
                StrSql.AppendLine("INNER JOIN [MINT].[dbo].[admConceptos] conc ON mov.CIDCONCEPTODOCUMENTO=conc.[cIdConcepto] ")
                ' The position's ID is matched against the product code, so a movement whose
                ' CCODIGOPRODUCTO is '12' blocks the deletion of position 12.
                StrSql.AppendLine(String.Format("WHERE mov.CCODIGOPRODUCTO='{0}'", ID))
                Dim dt As DataTable = DataAccess.SqlHelper.ExecuteDatatable(StrSql.ToString(), CONFIG.CONN_STRING_PASS)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Throw New Exception("No se puede eliminar este puesto porque ya se ha usado en movimientos del sistema.")
                Else
                    StrSql = New StringBuilder
                    ' Both DELETE statements use the same {0} value. The PUESTO row is matched by
                    ' CVEELEMENTO and the product row by CCODIGOPRODUCTO.
                    StrSql.AppendLine(String.Format("DELETE FROM PUESTO WHERE CVEELEMENTO='{0}'" & vbNewLine & "DELETE FROM [MINT].[dbo].[admProductos]  WHERE CCODIGOPRODUCTO='{0}'", ID))
                    Return CInt(DataAccess.SqlHelper.ExecuteScalar(StrSql.ToString(), CONFIG.CONN_STRING_PASS))
                End If
            Catch ex As Exception
                MessageBox.Show("No se pudo efectuar la tarea debido al siguiente error: " & vbNewLine & ex.Message)
            End Try
        End Function
#End Region

#Region "Métodos Generales (Shared)"
        ''' <summary>
        ''' LoadFromDbMinetra picks the source. On error a message is shown and Nothing is
        ''' returned.
        ''' </summary>
        Public Shared Function GetAllPuestos_() As DataTable
            Dim dt As DataTable = Nothing
            Try
                ' The two sources return different shapes. The Pass query gives CODIGO and
                ' DESCRIPCION sorted by name, while the other gives every PUESTO column unsorted,
                ' so callers must not depend on column names.
                If LoadFromDbMinetra Then
                    dt = GetAllPuestosDbMinetra()
                Else
                    dt = GetAllPuestosDbPass()
                End If
            Catch ex As Exception
                MessageBox.Show("No se pudo efectuar la tarea debido al siguiente error: " & vbNewLine & ex.Message)
            End Try

            Return dt
        End Function

        Public Shared Function GetAllPuestosDbPass() As DataTable
            Return DataAccess.SqlHelper.ExecuteDatatable("SELECT CVEELEMENTO as CODIGO, NOMBREPUESTO as DESCRIPCION
                                                                FROM dbo.PUESTO
                                                                ORDER BY NOMBREPUESTO", CONFIG.CONN_STRING_PASS)
        End Function

        Public Shared Function GetAllPuestosDbMinetra() As DataTable
            Return DataAccess.SqlHelper.ExecuteDatatable("SELECT * FROM PUESTO", CONFIG_CORP.DbMinetraConnectionString)
        End Function

        Public Shared Function GetAllPuestos(ConnectionString As String) As DataTable
            Dim dt As DataTable = Nothing
            Try
                dt = DataAccess.SqlHelper.ExecuteDatatable("SELECT CVEELEMENTO as CODIGO, NOMBREPUESTO as DESCRIPCION
                                                                FROM dbo.PUESTO
                                                                ORDER BY NOMBREPUESTO", ConnectionString)
            Catch ex As Exception
                ' Format called with one string argument returns that string unchanged, so the
                ' message is just the prefix plus the inner message.
                Throw New Exception(Format("Error al cargar los puestos " & ex.Message))
            End Try

            Return dt
        End Function

        ''' <summary>
        ''' Returns Nothing when no row matches or when the loader caught an error.
        ''' </summary>
        Public Shared Function GetPuestoById_(nID As Integer) As CLS_PUESTO
            If Not LoadFromDbMinetra Then
                Return GetPuestoByIdDbPass(nID)
            Else
                Return GetPuestoByIdDbMinetra(nID)
            End If
        End Function

        Public Shared Function GetPuestoByIdDbPass(Id As Integer) As CLS_PUESTO
            ' The integer is quoted, so 12 becomes CVEELEMENTO = '12' and SQL Server converts the
            ' literal when it compares it.
            Return GetPuestoByIdDbPass_Base(String.Format("SELECT * FROM dbo.PUESTO Where CVEELEMENTO = '{0}'", Id))
        End Function

        Public Shared Function GetPuestoByIdDbMinetra(Id As Integer) As CLS_PUESTO
            Return GetPuestoByIdDbMinetra_Base(String.Format("SELECT * FROM dbo.PUESTO Where CVEELEMENTO = '{0}'", Id))
        End Function

        Public Shared Function GetPuestoByClave_(cCLAVE As String) As CLS_PUESTO
            If Not LoadFromDbMinetra Then
                Return GetPuestoByClaveDbPass(cCLAVE)
            Else
                Return GetPuestoByClaveDbMinetra(cCLAVE)
            End If
        End Function

        Public Shared Function GetPuestoByClaveDbPass(Clave As String) As CLS_PUESTO
            Return GetPuestoByIdDbPass_Base(String.Format("SELECT * FROM dbo.PUESTO Where CLAVEPUESTO = '{0}'", SqlText(Clave)))
        End Function

        Public Shared Function GetPuestoByClaveDbMinetra(Clave As String) As CLS_PUESTO
            Return GetPuestoByIdDbMinetra_Base(String.Format("SELECT * FROM dbo.PUESTO Where CLAVEPUESTO = '{0}'", SqlText(Clave)))
        End Function

        ''' <summary>
        ''' Maps only the first row of the result. An empty result gives Nothing, and so does any
        ''' error, after a message is shown. GetPuestoByIdDbMinetra_Base repeats this mapping with
        ''' the other connection, so any change must be made in both.
        ''' </summary>
        Private Shared Function GetPuestoByIdDbPass_Base(ByVal cSql As String) As CLS_PUESTO
            Dim oPuesto As CLS_PUESTO = Nothing
            Dim dt As DataTable
            Dim clsPuesto As CLS_PUESTO
            Dim Row As DataRow

            Try
                dt = DataAccess.SqlHelper.ExecuteDatatable(cSql, CONFIG.CONN_STRING_PASS)

                clsPuesto = New CLS_PUESTO
                If Not dt Is Nothing Then

                    If dt.Rows.Count > 0 Then
                        Row = dt.Rows(0)

                        With clsPuesto
                            ' ID, Clave and Descripcion have no DBNull default. A null in those
                            ' columns makes the cast throw, which ends in the Catch and returns
                            ' Nothing.
                            .ID = CInt(Row("CVEELEMENTO"))
                            .Clave = CStr(Row("CLAVEPUESTO"))
                            .Descripcion = CStr(Row("NOMBREPUESTO"))
                            ' Null columns fall back to these values: NIVEL 99, DIAINI 1, DIAFIN
                            ' 31, and midnight for both times. DIAS falls back to "OOOOOOO", which
                            ' has seven non-blank characters and so turns all seven days on.
                            .m_NIVEL = CInt(IIf(IsDBNull(Row("NIVEL")), 99, Row("NIVEL")))
                            .m_DIAINI = CInt(IIf(IsDBNull(Row("DIAINI")), 1, Row("DIAINI")))
                            .m_DIAFIN = CInt(IIf(IsDBNull(Row("DIAFIN")), 31, Row("DIAFIN")))
                            .m_HORAINI = CDate(IIf(IsDBNull(Row("HORAINI")), "00:00:00", Row("HORAINI")))
                            .m_HORAFIN = CDate(IIf(IsDBNull(Row("HORAFIN")), "00:00:00", Row("HORAFIN")))
                            .m_DIAS = CStr(IIf(IsDBNull(Row("DIAS")), "OOOOOOO", Row("DIAS")))
                            ' The day flags are rebuilt from DIAS with the same position rule that
                            ' ImportToDbConsfotWS uses, so the two always agree.
                            .m_LUNES = CBool(IIf(Trim(Mid(.m_DIAS, 1, 1)) = String.Empty, False, True))
                            .m_MARTES = CBool(IIf(Trim(Mid(.m_DIAS, 2, 1)) = String.Empty, False, True))
                            .m_MIERCOLES = CBool(IIf(Trim(Mid(.m_DIAS, 3, 1)) = String.Empty, False, True))
                            .m_JUEVES = CBool(IIf(Trim(Mid(.m_DIAS, 4, 1)) = String.Empty, False, True))
                            .m_VIERNES = CBool(IIf(Trim(Mid(.m_DIAS, 5, 1)) = String.Empty, False, True))
                            .m_SABADO = CBool(IIf(Trim(Mid(.m_DIAS, 6, 1)) = String.Empty, False, True))
                            .m_DOMINGO = CBool(IIf(Trim(Mid(.m_DIAS, 7, 1)) = String.Empty, False, True))
                        End With

                        oPuesto = clsPuesto
                    Else
                        oPuesto = Nothing
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show("No se pudo efectuar la tarea debido al siguiente error: " & vbNewLine & ex.Message)
            End Try

            Return oPuesto
        End Function

        Private Shared Function GetPuestoByIdDbMinetra_Base(ByVal cSql As String) As CLS_PUESTO
            Dim oPuesto As CLS_PUESTO = Nothing
            Dim dt As DataTable
            Dim clsPuesto As CLS_PUESTO
            Dim Row As DataRow

            Try
                ' This is the same mapping as the Pass loader; only the connection string differs.
                dt = DataAccess.SqlHelper.ExecuteDatatable(cSql, CONFIG_CORP.DbMinetraConnectionString)

                clsPuesto = New CLS_PUESTO
                If Not dt Is Nothing Then

                    If dt.Rows.Count > 0 Then
                        Row = dt.Rows(0)

                        With clsPuesto
                            .ID = CInt(Row("CVEELEMENTO"))
                            .Clave = CStr(Row("CLAVEPUESTO"))
                            .Descripcion = CStr(Row("NOMBREPUESTO"))
                            .m_NIVEL = CInt(IIf(IsDBNull(Row("NIVEL")), 99, Row("NIVEL")))
                            .m_DIAINI = CInt(IIf(IsDBNull(Row("DIAINI")), 1, Row("DIAINI")))
                            .m_DIAFIN = CInt(IIf(IsDBNull(Row("DIAFIN")), 31, Row("DIAFIN")))
                            .m_HORAINI = CDate(IIf(IsDBNull(Row("HORAINI")), "00:00:00", Row("HORAINI")))
                            .m_HORAFIN = CDate(IIf(IsDBNull(Row("HORAFIN")), "00:00:00", Row("HORAFIN")))
                            .m_DIAS = CStr(IIf(IsDBNull(Row("DIAS")), "OOOOOOO", Row("DIAS")))
                            .m_LUNES = CBool(IIf(Trim(Mid(.m_DIAS, 1, 1)) = String.Empty, False, True))
                            .m_MARTES = CBool(IIf(Trim(Mid(.m_DIAS, 2, 1)) = String.Empty, False, True))
                            .m_MIERCOLES = CBool(IIf(Trim(Mid(.m_DIAS, 3, 1)) = String.Empty, False, True))
                            .m_JUEVES = CBool(IIf(Trim(Mid(.m_DIAS, 4, 1)) = String.Empty, False, True))
                            .m_VIERNES = CBool(IIf(Trim(Mid(.m_DIAS, 5, 1)) = String.Empty, False, True))
                            .m_SABADO = CBool(IIf(Trim(Mid(.m_DIAS, 6, 1)) = String.Empty, False, True))
                            .m_DOMINGO = CBool(IIf(Trim(Mid(.m_DIAS, 7, 1)) = String.Empty, False, True))
                        End With

                        oPuesto = clsPuesto
                    Else
                        oPuesto = Nothing
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show("No se pudo efectuar la tarea debido al siguiente error: " & vbNewLine & ex.Message)
            End Try

            Return oPuesto
        End Function

        ''' <summary>
        ''' Maps a row the caller already has. A Nothing row gives Nothing. Unlike the _Base
        ''' loaders, a failure is rethrown wrapped rather than shown.
        ''' </summary>
        Public Shared Function GetEntityObject(row As DataRow) As CLS_PUESTO
            Try
                Dim oPuesto As New CLS_PUESTO()
                If row IsNot Nothing Then
                    With oPuesto
                        .ID = CInt(row("CVEELEMENTO"))
                        .Clave = CStr(row("CLAVEPUESTO"))
                        .Descripcion = CStr(row("NOMBREPUESTO"))
                        .m_NIVEL = CInt(IIf(IsDBNull(row("NIVEL")), 99, row("NIVEL")))
                        .m_DIAINI = CInt(IIf(IsDBNull(row("DIAINI")), 1, row("DIAINI")))
                        .m_DIAFIN = CInt(IIf(IsDBNull(row("DIAFIN")), 31, row("DIAFIN")))
                        ' The year is rewritten only when both time columns contain "1899". For
                        ' example, "30/12/1899 08:00:00" becomes "30/12/1900 08:00:00" before
                        ' CDate. Insert and Update later keep only HH:mm:ss, so the stored time is
                        ' not changed.
                        If row("HORAINI").ToString.Contains("1899") And row("HORAFIN").ToString.Contains("1899") Then
                            Dim t1 As String = row("HORAINI").ToString.Replace("1899", "1900")
                            Dim t2 As String = row("HORAFIN").ToString.Replace("1899", "1900")
                            ' The IsDBNull test cannot be true here, because a null column's
                            ' ToString is empty and cannot contain "1899". Nulls therefore reach
                            ' the Else branch.
                            .m_HORAINI = CDate(IIf(IsDBNull(row("HORAINI")), "00:00:00", t1))
                            .m_HORAFIN = CDate(IIf(IsDBNull(row("HORAFIN")), "00:00:00", t2))
                        Else
                            .m_HORAINI = CDate(IIf(IsDBNull(row("HORAINI")), "00:00:00", row("HORAINI")))
                            .m_HORAFIN = CDate(IIf(IsDBNull(row("HORAFIN")), "00:00:00", row("HORAFIN")))
                        End If
                        ' DIAS and the day flags follow the same defaults and position rule as
                        ' GetPuestoByIdDbPass_Base.
                        .m_DIAS = CStr(IIf(IsDBNull(row("DIAS")), "OOOOOOO", row("DIAS")))
                        .m_LUNES = CBool(IIf(Trim(Mid(.m_DIAS, 1, 1)) = String.Empty, False, True))
                        .m_MARTES = CBool(IIf(Trim(Mid(.m_DIAS, 2, 1)) = String.Empty, False, True))
                        .m_MIERCOLES = CBool(IIf(Trim(Mid(.m_DIAS, 3, 1)) = String.Empty, False, True))
                        .m_JUEVES = CBool(IIf(Trim(Mid(.m_DIAS, 4, 1)) = String.Empty, False, True))
                        .m_VIERNES = CBool(IIf(Trim(Mid(.m_DIAS, 5, 1)) = String.Empty, False, True))
                        .m_SABADO = CBool(IIf(Trim(Mid(.m_DIAS, 6, 1)) = String.Empty, False, True))
                        .m_DOMINGO = CBool(IIf(Trim(Mid(.m_DIAS, 7, 1)) = String.Empty, False, True))
                    End With

                    Return oPuesto
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("No se cargar el objeto debido al siguiente error: {0}", ex.Message))
            End Try
        End Function
#End Region

    End Class
End Namespace
