Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports LORVAVEX.EVRERA.DataAccess


Namespace Data
    Partial Public Class CLS_gMaestraDAL

        Private mst_MasterTable As String
        Private mst_ConnectionString As String
        Private mst_Year As Integer

#Region "Public Methods"

        Public Function GetEntityObjectsbyMesAño(ByVal Mes As String, ByVal Anio As Integer, IncludeXML As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, Optional Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As List(Of CLS_gMaestraInfo)
            Try
                'Buscamos el nombre de la Tabla Maestra
                Dim minetraData As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                minetraData.ConnectionString = mst_ConnectionString
                mst_MasterTable = minetraData.GetHeaderTableName(BookName)
                Dim REMarcaTable As String = minetraData.GetHeaderTableName("Paso Intermedio REM actual")
                Dim REMNominaTable As String = minetraData.GetHeaderTableName("Paso Intermedio Nominas 3.3")
                Dim sSQL As New StringBuilder
                Dim Tabla As DataTable

                If Not String.IsNullOrEmpty(mst_MasterTable) Then
                    Dim Iniciales As String = Replace(gUsuario.Iniciales, "'", "''")

                    'Si es recibos
                    If Origen = "'Recibos de Nómina'" Then
                        'preguntamos si tiene algo en el Origen
                        'para determinar si se tiene que incluir esta condicion
                        Dim OrigenCondition As String = String.Empty
                        Dim OrigenConditionNomina As String = String.Empty

                        If CInt(SqlHelper.ExecuteScalar(String.Format("Select count(IdGrupoIdentificador) from isr_iden_indicadores_param with(nolock) Where Iniciales='{0}' And ID=30", Iniciales), CONFIG.SystemConnectionString)) > 0 Then
                            OrigenCondition += String.Format(" And H.{0}<>'{1}' ", FieldName.Serie, Iniciales)
                        End If
                        If String.Compare(FieldName.Folio, "GenerarPromedioFacturasBarras", True) <> 0 Then
                            If CInt(SqlHelper.ExecuteScalar(String.Format("Select count(IdGrupoIdentificador) from isr_iden_indicadores_param with(nolock) Where Iniciales='{0}' And ID=60", Iniciales), CONFIG.SystemConnectionString)) > 0 Then
                                OrigenConditionNomina += String.Format(" And H.{0}<>'{1}' ", FieldName.Sucursal, Iniciales)
                            End If
                        End If
                        Dim WhereSerieSucursal As String = String.Format("{0} {1}", OrigenConditionNomina, OrigenCondition)

                        sSQL.AppendLine(String.Format("Select {0}, {1}, year({2}) as Año, {3}, {4}", FieldName.ID, FieldName.AgrupacionId, FieldName.Año, FieldName.Cancelado, FieldName.CanceladoContabilizado))
                        sSQL.AppendLine(String.Format("{0},{1},{2},{3},", FieldName.ClaveNomina, FieldName.FechaFacturacion, FieldName.FechaGeneracionPoliza, FieldName.FechaPago))
                        sSQL.AppendLine(String.Format("{0},{1},{2},{3},{4},", FieldName.FechaTimbrado, FieldName.Folio, FieldName.IdPDF, FieldName.Informacion, FieldName.IsValid))
                        sSQL.AppendLine(String.Format("{0},{1},{2},{3},{4},", FieldName.Iva, FieldName.Mes, FieldName.Moneda, FieldName.Origen, FieldName.PeriodicidadPago))
                        sSQL.AppendLine(String.Format("{0},{1},{2},{3},{4},", FieldName.PolizaGenerada, FieldName.RazonSocialEmisor, FieldName.RazonSocialReceptor, FieldName.RFCEmisor, FieldName.RFCReceptor))
                        sSQL.AppendLine(String.Format("{0},{1},{2},{3},{4},", FieldName.Serie, FieldName.Subtotal, FieldName.TipoComprobante, FieldName.TipoDeCambio, FieldName.TipoNomina))
                        sSQL.AppendLine(String.Format("{0},{1}", FieldName.Total, FieldName.uuid))
                        sSQL.AppendLine(String.Format(",{0}", FieldName.AcuseCancelado))
                        sSQL.AppendLine(String.Format(",{0}", FieldName.Descuento))
                        sSQL.AppendLine(String.Format(",{0},{1}", FieldName.ISHPorcentaje, FieldName.ISHImporte))
                        sSQL.AppendLine(String.Format(",{0}", FieldName.VersionCFDI))

                        'Versión 3.3
                        sSQL.AppendLine(String.Format(",{0}", FieldName.FormaDePago))
                        sSQL.AppendLine(String.Format(",{0}", FieldName.MetodoDePago))
                        sSQL.AppendLine(String.Format(",{0}", FieldName.MontoPago))
                        sSQL.AppendLine(String.Format(",{0}", FieldName.MontoPago))

                        Dim sSqlJoins As String = "Left JOIN " & REMarcaTable & " REM ON H.UUID=REM.FOLIO left join " & REMNominaTable & " NOM on H.serie+CONVERT(VARCHAR(100),H.folio)=NOM.serie+CONVERT(VARCHAR(100),NOM.folio)"

                        If IncludeXML = True Then
                            sSQL.AppendLine(String.Format(",{0}", FieldName.XML))
                        End If

                        sSQL.AppendLine(String.Format("From {0} H 
                                  {8}
                                  where (({3} = '{1}') And ({4} = '{2}') And (H.{5} In ({6})))
                                  {7}", mst_MasterTable, Replace(Mes, "'", "''"), Anio, FieldName.Mes, FieldName.Año, FieldName.Origen, Origen, WhereSerieSucursal, sSqlJoins))
                    Else
                        'preguntamos si tiene algo en el Origen
                        'para determinar si se tiene que incluir esta condicion
                        Dim OrigenCondition As String = String.Empty
                        Dim OrigenConditionNomina As String = String.Empty

                        If CInt(SqlHelper.ExecuteScalar(String.Format("Select count(IdGrupoIdentificador) from isr_iden_indicadores_param with(nolock) Where Iniciales='{0}' And ID=30", Iniciales), CONFIG.SystemConnectionString)) > 0 Then
                            OrigenCondition += String.Format(" And H.{0}<>'{1}' ", FieldName.Serie, Iniciales)
                        End If
                        If String.Compare(FieldName.Folio, "GenerarPromedioFacturasBarras", True) <> 0 Then
                            If CInt(SqlHelper.ExecuteScalar(String.Format("Select count(IdGrupoIdentificador) from isr_iden_indicadores_param with(nolock) Where Iniciales='{0}' And ID=60", Iniciales), CONFIG.SystemConnectionString)) > 0 Then
                                OrigenConditionNomina += String.Format(" And H.{0}<>'{1}' ", FieldName.Sucursal, Iniciales)
                            End If
                        End If
                        Dim WhereSerieSucursal As String = String.Format("{0} {1}", OrigenConditionNomina, OrigenCondition)

                        sSQL.AppendLine(String.Format("Select {0}, {1}, year({2}) as Año, {3}, {4}", FieldName.ID, FieldName.AgrupacionId, FieldName.Año, FieldName.Cancelado, FieldName.CanceladoContabilizado))
                        sSQL.AppendLine(String.Format("{0},{1},{2},{3},", FieldName.ClaveNomina, FieldName.FechaFacturacion, FieldName.FechaGeneracionPoliza, FieldName.FechaPago))
                        sSQL.AppendLine(String.Format("{0},{1},{2},{3},{4},", FieldName.FechaTimbrado, FieldName.Folio, FieldName.IdPDF, FieldName.Informacion, FieldName.IsValid))
                        sSQL.AppendLine(String.Format("{0},{1},{2},{3},{4},", FieldName.Iva, FieldName.Mes, FieldName.Moneda, FieldName.Origen, FieldName.PeriodicidadPago))
                        sSQL.AppendLine(String.Format("{0},{1},{2},{3},{4},", FieldName.PolizaGenerada, FieldName.RazonSocialEmisor, FieldName.RazonSocialReceptor, FieldName.RFCEmisor, FieldName.RFCReceptor))
                        sSQL.AppendLine(String.Format("{0},{1},{2},{3},{4},", FieldName.Serie, FieldName.Subtotal, FieldName.TipoComprobante, FieldName.TipoDeCambio, FieldName.TipoNomina))
                        sSQL.AppendLine(String.Format("{0},{1}", FieldName.Total, FieldName.uuid))
                        sSQL.AppendLine(String.Format(",{0}", FieldName.AcuseCancelado))
                        sSQL.AppendLine(String.Format(",{0}", FieldName.Descuento))
                        sSQL.AppendLine(String.Format(",{0},{1}", FieldName.ISHPorcentaje, FieldName.ISHImporte))
                        sSQL.AppendLine(String.Format(",{0}", FieldName.VersionCFDI))

                        'Versión 3.3
                        sSQL.AppendLine(String.Format(",{0}", FieldName.FormaDePago))
                        sSQL.AppendLine(String.Format(",{0}", FieldName.MetodoDePago))
                        sSQL.AppendLine(String.Format(",{0}", FieldName.MontoPago))

                        If IncludeXML = True Then
                            sSQL.AppendLine(String.Format(",{0}", FieldName.XML))
                        End If

                        sSQL.AppendLine(String.Format("From {0} H 
                                  where (({3} = '{1}') And ({4} = '{2}') And (H.{5} In ({6})))
                                  {7}", mst_MasterTable, Replace(Mes, "'", "''"), Anio, FieldName.Mes, FieldName.Año, FieldName.Origen, Origen, WhereSerieSucursal))
                    End If

                    Tabla = SqlHelper.ExecuteDatatable(sSQL.ToString(), ConnectionString, 900)
                    If Tabla IsNot Nothing AndAlso Tabla.Rows.Count > 0 Then
                        Dim entityList As New List(Of CLS_gMaestraInfo)
                        For Each row As DataRow In Tabla.Rows
                            entityList.Add(GetEntityObjects(row, FieldName))
                        Next
                        Return entityList
                    End If
                End If

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function

        Public Function GetCancelledEntityObjectsbyMesAño(ByVal Mes As String, ByVal Anio As Integer, IncludeXML As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, Optional Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As List(Of CLS_gMaestraInfo)
            Try
                'Buscamos el nombre de la Tabla Maestra
                Dim minetraData As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                minetraData.ConnectionString = mst_ConnectionString
                mst_MasterTable = minetraData.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(mst_MasterTable) Then

                    'preguntamos si tiene algo en el Origen
                    'para determinar si se tiene que incluir esta condicion
                    Dim OrigenCondition As String = String.Empty
                    Dim OrigenConditionNomina As String = String.Empty
                    Dim Iniciales As String = Replace(gUsuario.Iniciales, "'", "''")

                    If CInt(SqlHelper.ExecuteScalar(String.Format("Select count(IdGrupoIdentificador) from isr_iden_indicadores_param with(nolock) Where Iniciales='{0}' And ID=30", Iniciales), CONFIG.SystemConnectionString)) > 0 Then
                        OrigenCondition += String.Format(" And H.{0}<>'{1}' ", FieldName.Serie, Iniciales)

                    End If
                    If String.Compare(FieldName.Folio, "GenerarPromedioFacturasBarras", True) <> 0 Then
                        If CInt(SqlHelper.ExecuteScalar(String.Format("Select count(IdGrupoIdentificador) from isr_iden_indicadores_param with(nolock) Where Iniciales='{0}' And ID=60", Iniciales), CONFIG.SystemConnectionString)) > 0 Then
                            OrigenConditionNomina += String.Format(" And H.{0}<>'{1}' ", FieldName.Sucursal, Iniciales)

                        End If
                    End If
                    Dim WhereSerieSucursal As String = String.Format("{0} {1}", OrigenConditionNomina, OrigenCondition)

                    'Facturas Canceladas
                    Dim sSQL As New StringBuilder
                    sSQL.AppendLine(String.Format("Select {0}, {1}, year({2}) as Año, {3}, {4}", FieldName.ID, FieldName.AgrupacionId, FieldName.Año, FieldName.Cancelado, FieldName.CanceladoContabilizado))
                    sSQL.AppendLine(String.Format("{0},{1},{2},{3},", FieldName.ClaveNomina, FieldName.FechaFacturacion, FieldName.FechaGeneracionPoliza, FieldName.FechaPago))
                    sSQL.AppendLine(String.Format("{0},{1},{2},{3},{4},", FieldName.FechaTimbrado, FieldName.Folio, FieldName.IdPDF, FieldName.Informacion, FieldName.IsValid))
                    sSQL.AppendLine(String.Format("{0},{1},{2},{3},{4},", FieldName.Iva, FieldName.Mes, FieldName.Moneda, FieldName.Origen, FieldName.PeriodicidadPago))
                    sSQL.AppendLine(String.Format("{0},{1},{2},{3},{4},", FieldName.PolizaGenerada, FieldName.RazonSocialEmisor, FieldName.RazonSocialReceptor, FieldName.RFCEmisor, FieldName.RFCReceptor))
                    sSQL.AppendLine(String.Format("{0},{1},{2},{3},{4},", FieldName.Serie, FieldName.Subtotal, FieldName.TipoComprobante, FieldName.TipoDeCambio, FieldName.TipoNomina))
                    sSQL.AppendLine(String.Format("{0},{1}", FieldName.Total, FieldName.uuid))
                    sSQL.AppendLine(String.Format(",{0}", FieldName.AcuseCancelado))
                    sSQL.AppendLine(String.Format(",{0}", FieldName.Descuento))
                    sSQL.AppendLine(String.Format(",{0},{1}", FieldName.ISHPorcentaje, FieldName.ISHImporte))
                    sSQL.AppendLine(String.Format(",{0}", FieldName.VersionCFDI))
                    sSQL.AppendLine(String.Format(",{0}", FieldName.FormaDePago))
                    sSQL.AppendLine(String.Format(",{0}", FieldName.MetodoDePago))
                    sSQL.AppendLine(String.Format(",{0}", FieldName.MontoPago))

                    sSQL.AppendLine(String.Format(",{0}", FieldName.FechaCambioEstatus))
                    sSQL.AppendLine(String.Format(",{0}", FieldName.FechaCancelacion))
                    If IncludeXML = True Then
                        sSQL.AppendLine(String.Format(",{0}", FieldName.XML))
                    End If

                    If FieldName.Folio = "GenerarPromedioFacturasBarras" Then
                        WhereSerieSucursal += " And Motivo in ('01','02','03','04')"
                    End If

                    sSQL.AppendLine(String.Format("From {0} H
                                      Inner Join MovCancelCFDI a On H.UUID=a.Folio collate modern_spanish_CI_AI
                                      INNER JOIN Cancelaciones b On a.Folio=b.Folio collate modern_spanish_CI_AI
                                      WHERE ((MONTH({3}) = '{1}') And (YEAR({3}) = '{2}') And (H.{5} In ({6}))) {7}", mst_MasterTable, Replace(Mes, "'", "''"), Anio, FieldName.FechaCancelacion, FieldName.FechaCambioEstatus, FieldName.Origen, Origen, WhereSerieSucursal, FieldName.Cancelado))

                    Dim cancelTabla As DataTable
                    cancelTabla = SqlHelper.ExecuteDatatable(sSQL.ToString(), ConnectionString)
                    If cancelTabla IsNot Nothing Then
                        If cancelTabla.Rows.Count > 0 Then
                            Dim cancelList As New List(Of CLS_gMaestraInfo)
                            For Each row As DataRow In cancelTabla.Rows
                                cancelList.Add(GetEntityObjects(row, FieldName))
                            Next
                            Return cancelList
                        End If
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function
#Region "IMPUESTOS"
        Public Function GetImpuestosbyMesAño(ByVal Mes As String, ByVal Anio As Integer, Optional Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As DataTable
            Try
                'Buscamos el nombre de la Tabla Maestra
                Dim minetraData As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                minetraData.ConnectionString = mst_ConnectionString
                mst_MasterTable = minetraData.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(mst_MasterTable) Then
                    Dim sSqlImp As String
                    sSqlImp = sSqlImp.Replace("@MesEjer", Mes)
                    sSqlImp = sSqlImp.Replace("@AnoEjer", Anio)
                    sSqlImp = sSqlImp.Replace("@Origen", Origen)

                    Dim TablaImpuestos As DataTable
                    TablaImpuestos = SqlHelper.ExecuteDatatable(sSqlImp.ToString(), ConnectionString)
                    If TablaImpuestos IsNot Nothing Then
                        If TablaImpuestos.Rows.Count > 0 Then
                            Return TablaImpuestos
                        End If
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function

        Public Function GetImpuestosbyMesAño3_3(ByVal Mes As String, ByVal Anio As Integer, Optional Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As DataTable
            Try
                'Buscamos el nombre de la Tabla Maestra
                Dim minetraData As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                minetraData.ConnectionString = mst_ConnectionString
                mst_MasterTable = minetraData.GetHeaderTableName(BookName)
                Dim sSqlImp As String
                Dim REMarcaTable As String = minetraData.GetHeaderTableName("@INFO")
                Dim REMNominaTable As String = minetraData.GetHeaderTableName("@NOMI")
                If Not String.IsNullOrEmpty(mst_MasterTable) Then

                    sSqlImp = sSqlImp.Replace("@MesEjer", Mes)
                    sSqlImp = sSqlImp.Replace("@AnoEjer", Anio)
                    sSqlImp = sSqlImp.Replace("@Origen", Origen)
                    sSqlImp = sSqlImp.Replace("@DBEFCORE", mst_MasterTable)
                    sSqlImp = sSqlImp.Replace("@INFO", REMarcaTable)
                    sSqlImp = sSqlImp.Replace("@NOMI", REMNominaTable)

                    Dim TablaImpuestos As DataTable
                    TablaImpuestos = SqlHelper.ExecuteDatatable(sSqlImp.ToString(), ConnectionString)
                    If TablaImpuestos IsNot Nothing AndAlso TablaImpuestos.Rows.Count > 0 Then
                        Return TablaImpuestos
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function
#End Region

        Public Function GetFacturasAndImpuestosbyMesAño(ByVal Mes As String, ByVal Anio As Integer, Optional Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As DataTable
            Try
                'Buscamos el nombre de la Tabla Maestra
                Dim minetraData As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                minetraData.ConnectionString = mst_ConnectionString
                mst_MasterTable = minetraData.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(mst_MasterTable) Then
                    Dim sSqlImp As String
                    sSqlImp = sSqlImp.Replace("@MesEjer", Mes)
                    sSqlImp = sSqlImp.Replace("@AnoEjer", Anio)
                    sSqlImp = sSqlImp.Replace("@Origen", Origen)
                    Dim TablaImpuestos As DataTable
                    TablaImpuestos = SqlHelper.ExecuteDatatable(sSqlImp.ToString(), ConnectionString, 900)
                    If TablaImpuestos IsNot Nothing Then
                        If TablaImpuestos.Rows.Count > 0 Then
                            Return TablaImpuestos
                        End If
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function

        Public Function GetFacturasAndImpuestosbyMesAño3_3(ByVal Mes As String, ByVal Anio As Integer, Optional Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As DataTable
            Try
                'Buscamos el nombre de la Tabla Maestra
                Dim minetraData As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                minetraData.ConnectionString = mst_ConnectionString
                mst_MasterTable = minetraData.GetHeaderTableName(BookName)
                Dim REMarcaTable As String = minetraData.GetHeaderTableName("@INFO")
                Dim REMNominaTable As String = minetraData.GetHeaderTableName("@NOMI")
                If Not String.IsNullOrEmpty(mst_MasterTable) Then
                    Dim sSqlImp As String
                    sSqlImp = sSqlImp.Replace("@MesEjer", Mes)
                    sSqlImp = sSqlImp.Replace("@AnoEjer", Anio)
                    sSqlImp = sSqlImp.Replace("@Origen", Origen)
                    sSqlImp = sSqlImp.Replace("@DBEFCORE", mst_MasterTable)
                    sSqlImp = sSqlImp.Replace("@INFO", REMarcaTable)
                    sSqlImp = sSqlImp.Replace("@NOMI", REMNominaTable)
                    Dim TablaImpuestos As DataTable
                    TablaImpuestos = SqlHelper.ExecuteDatatable(sSqlImp.ToString(), ConnectionString)
                    If TablaImpuestos IsNot Nothing AndAlso TablaImpuestos.Rows.Count > 0 Then
                        Return TablaImpuestos
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function

        Public Function GetImpuestosbyMesAñoSum(ByVal Mes As String, ByVal Anio As Integer, Optional Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As DataTable
            Try
                'Buscamos el nombre de la Tabla Maestra
                Dim minetraData As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                minetraData.ConnectionString = mst_ConnectionString
                mst_MasterTable = minetraData.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(mst_MasterTable) Then
                    Dim sSqlImp As String
                    sSqlImp = sSqlImp.Replace("@MesEjer", Mes)
                    sSqlImp = sSqlImp.Replace("@AnoEjer", Anio)
                    sSqlImp = sSqlImp.Replace("@Origen", Origen)

                    Dim TablaImpuestos As DataTable
                    TablaImpuestos = SqlHelper.ExecuteDatatable(sSqlImp.ToString(), ConnectionString)
                    If TablaImpuestos IsNot Nothing Then
                        If TablaImpuestos.Rows.Count > 0 Then
                            Return TablaImpuestos
                        End If
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function

#End Region

    End Class
End Namespace
