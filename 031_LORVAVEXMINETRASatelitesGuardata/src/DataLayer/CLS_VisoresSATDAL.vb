Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports FieldNames = LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_VisoresSATInfo.FieldNames

Namespace DataLayer
    ''' <summary>
    ''' Data access of the Visores SAT book (VisoresSAT_ENC). Delete marks a document deleted (NUM_DOC
    ''' negated, as the book engine does), Destroy removes its row. The last-update date is the project
    ''' variable COMMON/COMMON/LAST_UPDATE_VISORES that PROC_VISORES_SAT_LAST_UPDATE reads.
    ''' </summary>
    Public Class CLS_VisoresSATDAL

        Public Const BookName As String = "VisoresSAT_ENC"
        Public Const VarProgram As String = "COMMON"
        Public Const VarSection As String = "COMMON"
        Public Const VarLastUpdate As String = "LAST_UPDATE_VISORES"

        Public Property ConnectionString As String = PROCNASA.[GLOBAL].CONFIG?.SystemConnectionString

        Private Function TableName() As String
            Return New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
        End Function

        Private Shared Function Parameters(values() As Object) As Hashtable
            Dim result As New Hashtable
            For i As Integer = 0 To values.Length - 1
                result.Add("@p" & i, values(i))
            Next
            Return result
        End Function

        Private Function Query(where As String, ParamArray values() As Object) As DataTable
            Dim sql As String = String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0{1} ORDER BY EJERCICIO, NUM_DOC", TableName(), where)
            Return SqlHelper.ExecuteDatatable(sql, Parameters(values), ConnectionString, 0)
        End Function

        Private Function Execute(sql As String, ParamArray values() As Object) As Integer
            Dim command As New SqlCommand(String.Format(sql, TableName()))
            For Each p As DictionaryEntry In Parameters(values)
                command.Parameters.AddWithValue(CStr(p.Key), p.Value)
            Next
            Return SqlHelper.ExecuteNonQuery(command, ConnectionString)
        End Function

        Private Function ToList(table As DataTable) As List(Of CLS_VisoresSATInfo)
            Dim result As New List(Of CLS_VisoresSATInfo)
            For Each row As DataRow In table.Rows
                result.Add(GetEntityObject(row))
            Next
            Return result
        End Function

        Public Function GetEntityObject(Row As DataRow) As CLS_VisoresSATInfo
            Return New CLS_VisoresSATInfo With {
                .Id = CInt(Row(FieldNames.Id)),
                .Ejercicio = CInt(If(IsDBNull(Row(FieldNames.Ejercicio)), 0, Row(FieldNames.Ejercicio))),
                .FacturaDireccion = Row(FieldNames.FacturaDireccion).ToString,
                .CFDITipo = Row(FieldNames.CFDITipo).ToString,
                .Regimen = Row(FieldNames.Regimen).ToString,
                .Periodo = Row(FieldNames.Periodo).ToString,
                .Canceladas = CInt(If(IsDBNull(Row(FieldNames.Canceladas)), 0, Row(FieldNames.Canceladas))),
                .Vigentes = CInt(If(IsDBNull(Row(FieldNames.Vigentes)), 0, Row(FieldNames.Vigentes))),
                .CFDITotal = CInt(If(IsDBNull(Row(FieldNames.CFDITotal)), 0, Row(FieldNames.CFDITotal))),
                .Subtotal = CDec(If(IsDBNull(Row(FieldNames.Subtotal)), 0, Row(FieldNames.Subtotal))),
                .Descuento = CDec(If(IsDBNull(Row(FieldNames.Descuento)), 0, Row(FieldNames.Descuento))),
                .SubtotalNeto = CDec(If(IsDBNull(Row(FieldNames.SubtotalNeto)), 0, Row(FieldNames.SubtotalNeto))),
                .Total = CDec(If(IsDBNull(Row(FieldNames.Total)), 0, Row(FieldNames.Total))),
                .IngresosCobradosSinImpuestos = CDec(If(IsDBNull(Row(FieldNames.IngresosCobradosSinImpuestos)), 0, Row(FieldNames.IngresosCobradosSinImpuestos))),
                .ImportePagadoSinImpuestos = CDec(If(IsDBNull(Row(FieldNames.ImportePagadoSinImpuestos)), 0, Row(FieldNames.ImportePagadoSinImpuestos))),
                .ImportePagado = CDec(If(IsDBNull(Row(FieldNames.ImportePagado)), 0, Row(FieldNames.ImportePagado))),
                .RetISR = CDec(If(IsDBNull(Row(FieldNames.RetISR)), 0, Row(FieldNames.RetISR))),
                .RetIVA = CDec(If(IsDBNull(Row(FieldNames.RetIVA)), 0, Row(FieldNames.RetIVA))),
                .RetIEPS = CDec(If(IsDBNull(Row(FieldNames.RetIEPS)), 0, Row(FieldNames.RetIEPS))),
                .RetTotal = CDec(If(IsDBNull(Row(FieldNames.RetTotal)), 0, Row(FieldNames.RetTotal))),
                .TrasIVABaseNoObjeto = CDec(If(IsDBNull(Row(FieldNames.TrasIVABaseNoObjeto)), 0, Row(FieldNames.TrasIVABaseNoObjeto))),
                .TrasIVABaseExento = CDec(If(IsDBNull(Row(FieldNames.TrasIVABaseExento)), 0, Row(FieldNames.TrasIVABaseExento))),
                .TrasIVABase0 = CDec(If(IsDBNull(Row(FieldNames.TrasIVABase0)), 0, Row(FieldNames.TrasIVABase0))),
                .TrasIVABase8 = CDec(If(IsDBNull(Row(FieldNames.TrasIVABase8)), 0, Row(FieldNames.TrasIVABase8))),
                .TrasIVABase16 = CDec(If(IsDBNull(Row(FieldNames.TrasIVABase16)), 0, Row(FieldNames.TrasIVABase16))),
                .TrasIVAImpuesto8 = CDec(If(IsDBNull(Row(FieldNames.TrasIVAImpuesto8)), 0, Row(FieldNames.TrasIVAImpuesto8))),
                .TrasIVAImpuesto16 = CDec(If(IsDBNull(Row(FieldNames.TrasIVAImpuesto16)), 0, Row(FieldNames.TrasIVAImpuesto16))),
                .TrasIVA = CDec(If(IsDBNull(Row(FieldNames.TrasIVA)), 0, Row(FieldNames.TrasIVA))),
                .TrasIEPSBase = CDec(If(IsDBNull(Row(FieldNames.TrasIEPSBase)), 0, Row(FieldNames.TrasIEPSBase))),
                .TrasIEPSImpuesto = CDec(If(IsDBNull(Row(FieldNames.TrasIEPSImpuesto)), 0, Row(FieldNames.TrasIEPSImpuesto))),
                .TrasTotal = CDec(If(IsDBNull(Row(FieldNames.TrasTotal)), 0, Row(FieldNames.TrasTotal)))            }
        End Function

        Public Function GetSimpleDatatable() As DataTable
            Return Query("")
        End Function

        Public Function GetEntityObjects() As List(Of CLS_VisoresSATInfo)
            Return ToList(Query(""))
        End Function

        ''' <summary>Filters by the year (when above 0) and by each key text that is given.</summary>
        Public Function FindBy(Info As CLS_VisoresSATInfo) As List(Of CLS_VisoresSATInfo)
            If Info Is Nothing Then Throw New Exception("Sin objeto para buscar")
            Dim where As New Text.StringBuilder
            Dim values As New List(Of Object)
            Dim filter = Sub(field As String, value As Object)
                             where.AppendFormat(" AND {0} = @p{1}", field, values.Count)
                             values.Add(value)
                         End Sub
            If Info.Ejercicio > 0 Then filter(FieldNames.Ejercicio, Info.Ejercicio)
            If Not String.IsNullOrEmpty(Info.FacturaDireccion) Then filter(FieldNames.FacturaDireccion, Info.FacturaDireccion)
            If Not String.IsNullOrEmpty(Info.CFDITipo) Then filter(FieldNames.CFDITipo, Info.CFDITipo)
            If Not String.IsNullOrEmpty(Info.Regimen) Then filter(FieldNames.Regimen, Info.Regimen)
            If Not String.IsNullOrEmpty(Info.Periodo) Then filter(FieldNames.Periodo, Info.Periodo)
            Return ToList(Query(where.ToString, values.ToArray()))
        End Function

        Private Function FieldValues(Info As CLS_VisoresSATInfo) As List(Of CLS_FieldValues)
            Return New List(Of CLS_FieldValues) From {
                New CLS_FieldValues(FieldNames.Ejercicio, CStr(Info.Ejercicio), ModEnums.FieldType.Numerico),
                New CLS_FieldValues(FieldNames.FacturaDireccion, Info.FacturaDireccion, ModEnums.FieldType.Cadena),
                New CLS_FieldValues(FieldNames.CFDITipo, Info.CFDITipo, ModEnums.FieldType.Cadena),
                New CLS_FieldValues(FieldNames.Regimen, Info.Regimen, ModEnums.FieldType.Cadena),
                New CLS_FieldValues(FieldNames.Periodo, Info.Periodo, ModEnums.FieldType.Cadena),
                New CLS_FieldValues(FieldNames.Canceladas, CStr(Info.Canceladas), ModEnums.FieldType.Numerico),
                New CLS_FieldValues(FieldNames.Vigentes, CStr(Info.Vigentes), ModEnums.FieldType.Numerico),
                New CLS_FieldValues(FieldNames.CFDITotal, CStr(Info.CFDITotal), ModEnums.FieldType.Numerico),
                New CLS_FieldValues(FieldNames.Subtotal, CStr(Info.Subtotal), ModEnums.FieldType.Numerico),
                New CLS_FieldValues(FieldNames.Descuento, CStr(Info.Descuento), ModEnums.FieldType.Numerico),
                New CLS_FieldValues(FieldNames.SubtotalNeto, CStr(Info.SubtotalNeto), ModEnums.FieldType.Numerico),
                New CLS_FieldValues(FieldNames.Total, CStr(Info.Total), ModEnums.FieldType.Numerico),
                New CLS_FieldValues(FieldNames.IngresosCobradosSinImpuestos, CStr(Info.IngresosCobradosSinImpuestos), ModEnums.FieldType.Numerico),
                New CLS_FieldValues(FieldNames.ImportePagadoSinImpuestos, CStr(Info.ImportePagadoSinImpuestos), ModEnums.FieldType.Numerico),
                New CLS_FieldValues(FieldNames.ImportePagado, CStr(Info.ImportePagado), ModEnums.FieldType.Numerico),
                New CLS_FieldValues(FieldNames.RetISR, CStr(Info.RetISR), ModEnums.FieldType.Numerico),
                New CLS_FieldValues(FieldNames.RetIVA, CStr(Info.RetIVA), ModEnums.FieldType.Numerico),
                New CLS_FieldValues(FieldNames.RetIEPS, CStr(Info.RetIEPS), ModEnums.FieldType.Numerico),
                New CLS_FieldValues(FieldNames.RetTotal, CStr(Info.RetTotal), ModEnums.FieldType.Numerico),
                New CLS_FieldValues(FieldNames.TrasIVABaseNoObjeto, CStr(Info.TrasIVABaseNoObjeto), ModEnums.FieldType.Numerico),
                New CLS_FieldValues(FieldNames.TrasIVABaseExento, CStr(Info.TrasIVABaseExento), ModEnums.FieldType.Numerico),
                New CLS_FieldValues(FieldNames.TrasIVABase0, CStr(Info.TrasIVABase0), ModEnums.FieldType.Numerico),
                New CLS_FieldValues(FieldNames.TrasIVABase8, CStr(Info.TrasIVABase8), ModEnums.FieldType.Numerico),
                New CLS_FieldValues(FieldNames.TrasIVABase16, CStr(Info.TrasIVABase16), ModEnums.FieldType.Numerico),
                New CLS_FieldValues(FieldNames.TrasIVAImpuesto8, CStr(Info.TrasIVAImpuesto8), ModEnums.FieldType.Numerico),
                New CLS_FieldValues(FieldNames.TrasIVAImpuesto16, CStr(Info.TrasIVAImpuesto16), ModEnums.FieldType.Numerico),
                New CLS_FieldValues(FieldNames.TrasIVA, CStr(Info.TrasIVA), ModEnums.FieldType.Numerico),
                New CLS_FieldValues(FieldNames.TrasIEPSBase, CStr(Info.TrasIEPSBase), ModEnums.FieldType.Numerico),
                New CLS_FieldValues(FieldNames.TrasIEPSImpuesto, CStr(Info.TrasIEPSImpuesto), ModEnums.FieldType.Numerico),
                New CLS_FieldValues(FieldNames.TrasTotal, CStr(Info.TrasTotal), ModEnums.FieldType.Numerico)            }
        End Function

        Public Function Insert(Info As CLS_VisoresSATInfo) As Integer
            Return Functions.InsertinBook(BookName, FieldValues(Info), Nothing, ConnectionString)
        End Function

        Public Function Update(Info As CLS_VisoresSATInfo) As Integer
            Return Functions.UpdateinBook(BookName, FieldValues(Info), Nothing, CLng(Info.Id), ConnectionString)
        End Function

        Public Function Delete(Id As Integer) As Integer
            Return Execute("UPDATE {0} SET NUM_DOC = NUM_DOC * (-1) WHERE NUM_DOC = @p0", Id)
        End Function

        Public Function DeleteByYear(Year As Integer) As Integer
            Return Execute("UPDATE {0} SET NUM_DOC = NUM_DOC * (-1) WHERE NUM_DOC > 0 AND EJERCICIO = @p0", Year)
        End Function

        Public Function DeleteAll() As Integer
            Return Execute("UPDATE {0} SET NUM_DOC = NUM_DOC * (-1) WHERE NUM_DOC > 0")
        End Function

        Public Function Destroy(Id As Integer) As Integer
            Return Execute("DELETE FROM {0} WHERE NUM_DOC = @p0", Id)
        End Function

        Public Function DestroyByYear(Year As Integer) As Integer
            Return Execute("DELETE FROM {0} WHERE EJERCICIO = @p0", Year)
        End Function

        Public Function DestroyAll() As Integer
            Return Execute("DELETE FROM {0}")
        End Function

        ''' <summary>The months of the years in the range for one direction and one CFDI type.</summary>
        Public Function GetSimpleDatatableVersusVisoresSAT(ejercicioInicial As Integer, ejercicioFinal As Integer, origenSAT As CLS_VisoresSATInfo.OrigenSATEnum, tipoCFDISAT As CLS_VisoresSATInfo.CFDITipoEnum) As DataTable
            Return Query(" AND EJERCICIO BETWEEN @p0 AND @p1 AND FACTURA_DIRECCION = @p2 AND CFDI_TIPO = @p3", ejercicioInicial, ejercicioFinal, origenSAT.ToString, tipoCFDISAT.ToString)
        End Function

        Public Function GetEntityObjectsVersusVisoresSAT(ejercicioInicial As Integer, ejercicioFinal As Integer, origenSAT As CLS_VisoresSATInfo.OrigenSATEnum, tipoCFDISAT As CLS_VisoresSATInfo.CFDITipoEnum) As List(Of CLS_VisoresSATInfo)
            Return ToList(GetSimpleDatatableVersusVisoresSAT(ejercicioInicial, ejercicioFinal, origenSAT, tipoCFDISAT))
        End Function

        ''' <summary>Every stored month of the years in the range, whatever its direction and type.</summary>
        Public Function GetSimpleDatatableMonitorOfVisoresSAT(ejercicioInicial As Integer, ejercicioFinal As Integer) As DataTable
            Return Query(" AND EJERCICIO BETWEEN @p0 AND @p1", ejercicioInicial, ejercicioFinal)
        End Function

        ''' <summary>The stored years between the two bounds, once each, in column EJERCICIO.</summary>
        Public Function GetEjercicios(MinEjercicio As Integer, MaxEjercicio As Integer) As DataTable
            Dim sql As String = String.Format("SELECT DISTINCT EJERCICIO FROM {0} WHERE NUM_DOC > 0 AND EJERCICIO BETWEEN @p0 AND @p1 ORDER BY EJERCICIO", TableName())
            Return SqlHelper.ExecuteDatatable(sql, Parameters({MinEjercicio, MaxEjercicio}), ConnectionString, 0)
        End Function

        Private Function LastUpdateVariable() As CLS_ProjectVariableInfo
            Return New CLS_ProjectVariableBAL With {.ConnectionString = ConnectionString}.GetProjectVariable(VarProgram, VarSection, VarLastUpdate)
        End Function

        ''' <summary>Creates the last-update variable when it does not exist yet; returns its Id.</summary>
        Public Function CreateVarEnvLastUpdate() As Integer
            Dim variable As CLS_ProjectVariableInfo = LastUpdateVariable()
            If variable IsNot Nothing AndAlso variable.Id > 0 Then Return variable.Id
            Return New CLS_ProjectVariableBAL With {.ConnectionString = ConnectionString}.Save(New CLS_ProjectVariableInfo With {
                .ProgramName = VarProgram, .SectionName = VarSection, .VariableName = VarLastUpdate,
                .VariableType = "FECHA", .ValueType = "FECHA", .FechaValue = Date.MinValue})
        End Function

        ''' <summary>
        ''' Creates the project variable COMMON/COMMON/VariableName that the viewers' default procedures read, with its
        ''' first value, when it does not exist yet; returns its Id.
        ''' </summary>
        Public Function CreateVarEnv(VariableName As String, ValueType As String, TextoValue As String, NumeroValue As Double) As Integer
            Dim bal As New CLS_ProjectVariableBAL With {.ConnectionString = ConnectionString}
            Dim variable As CLS_ProjectVariableInfo = bal.GetProjectVariable(VarProgram, VarSection, VariableName)
            If variable IsNot Nothing AndAlso variable.Id > 0 Then Return variable.Id
            Return bal.Save(New CLS_ProjectVariableInfo With {
                .ProgramName = VarProgram, .SectionName = VarSection, .VariableName = VariableName,
                .VariableType = ValueType, .ValueType = ValueType, .TextoValue = TextoValue, .NumeroValue = NumeroValue, .FechaValue = Date.MinValue})
        End Function

        Public Function GetVarEnvLastUpdate() As Date
            Dim variable As CLS_ProjectVariableInfo = LastUpdateVariable()
            Return If(variable Is Nothing, Date.MinValue, variable.FechaValue)
        End Function

        Public Function SetVarEnvLastUpdate(LastUpdate As Date) As Integer
            If LastUpdateVariable() Is Nothing Then CreateVarEnvLastUpdate()
            Dim variable As CLS_ProjectVariableInfo = LastUpdateVariable()
            variable.FechaValue = LastUpdate
            Return New CLS_ProjectVariableBAL With {.ConnectionString = ConnectionString}.Save(variable)
        End Function

    End Class
End Namespace
