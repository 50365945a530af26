' Builds a payroll receipt entity from an XML file by loading it into a DataSet, where each
' element becomes a table named after the element and its attributes become columns. Employee data
' comes from the first row of the "Receptor" table. Deductions, overtime, disabilities and
' perceptions are then filled from their container and item tables when those exist. A value is
' copied only when its column exists, and each section's entity or list is created only when its
' tables hold rows. Any failure, including the method's own validation errors, leaves through one
' catch that rethrows it with the stack trace appended to the message.
Imports System.Data.SqlClient
Imports System.IO.Directory
Imports System.IO.Path
Imports System.Xml.XPath


Imports SpreadsheetGear

Imports CFDLib.Utilities
Imports CFDLib.Entities
Imports CFDLib.Params
Imports CFDLib.Reports
Imports CFDLib.ManagerFiles



Namespace Business
    Partial Public Class CLS_ReciboBAL

        ''' <summary>
        ''' Returns a populated entity only when the file yields a "Receptor" table with at least
        ''' one row. Every other outcome ends in an exception, so callers never receive Nothing from
        ''' this method.
        ''' </summary>
        Public Function CreateNominaObject3_3(ByVal FileName As [String]) As NominaEntity
            Try
                Dim nominaEntity As New NominaEntity

                ' A null or empty path is rejected before any file access. The exception is still
                ' caught below, so the caller sees this message followed by "<> " and the stack
                ' trace.
                If String.IsNullOrEmpty(FileName) Then
                    Throw New Exception("No se indicó el archivo del cual se extraerá el objeto de nómina.")
                End If
                ' DR is shared by the three loops below that walk deduction, overtime and
                ' disability rows, and by the perception loop as well. It is reassigned by each
                ' For Each, so no value carries over between sections.
                Dim DS As New DataSet
                Dim DR As DataRow

                ' ReadXml infers the schema from the file, so every attribute column holds text.
                ' Elements with the same local name land in the same table whatever their parent.
                ' A missing file or malformed XML throws here and is rewrapped by the catch.
                DS.ReadXml(FileName)

                If DS Is Nothing = False Then

                    '**************************************************************************************************** RECEPTOR
                    If DS.Tables.Contains("Receptor") = True Then
                        ' Only the first Receptor row is read. If the element repeats, later
                        ' occurrences are ignored by all the Rows(0) lookups in this block.
                        If DS.Tables("Receptor").Rows.Count > 0 Then

                            '**************************************************************************************************** RECIBO NÓMINA
                            If DS.Tables("Receptor").Columns.Contains("Antigüedad") = True Then
                                ' The column can exist while this row lacks the attribute, because
                                ' another Receptor element may have supplied it. In that case the
                                ' cell is DBNull and CInt throws, aborting the whole read. The
                                ' same applies to every CStr, CDec and CDate conversion below.
                                nominaEntity.Antiguedad = CInt(DS.Tables("Receptor").Rows(0).Item("Antigüedad"))
                            End If
                            If DS.Tables("Receptor").Columns.Contains("Banco") = True Then
                                nominaEntity.Banco = CStr(DS.Tables("Receptor").Rows(0).Item("Banco"))
                            End If
                            If DS.Tables("Receptor").Columns.Contains("Clabe") = True Then
                                nominaEntity.Clabe = CStr(DS.Tables("Receptor").Rows(0).Item("Clabe"))
                            End If
                            If DS.Tables("Receptor").Columns.Contains("CURP") = True Then
                                nominaEntity.Curp = CStr(DS.Tables("Receptor").Rows(0).Item("CURP"))
                            End If
                            If DS.Tables("Receptor").Columns.Contains("Departamento") = True Then
                                nominaEntity.Departamento = CStr(DS.Tables("Receptor").Rows(0).Item("Departamento"))
                            End If
                            If DS.Tables("Receptor").Columns.Contains("FechaFinalPago") = True Then
                                ' CDate parses the attribute text. A value such as "2023-01-15"
                                ' becomes that date at midnight, and text that cannot be parsed
                                ' throws an InvalidCastException.
                                nominaEntity.FechaFinalPago = CDate(DS.Tables("Receptor").Rows(0).Item("FechaFinalPago"))
                            End If
                            If DS.Tables("Receptor").Columns.Contains("FechaInicialPago") = True Then
                                nominaEntity.FechaInicialPago = CDate(DS.Tables("Receptor").Rows(0).Item("FechaInicialPago"))
                            End If
                            If DS.Tables("Receptor").Columns.Contains("FechaInicioRelLaboral") = True Then
                                nominaEntity.FechaInicioRelLaboral = CDate(DS.Tables("Receptor").Rows(0).Item("FechaInicioRelLaboral"))
                            End If
                            If DS.Tables("Receptor").Columns.Contains("FechaPago") = True Then
                                nominaEntity.FechaPago = CDate(DS.Tables("Receptor").Rows(0).Item("FechaPago"))
                            End If
                            If DS.Tables("Receptor").Columns.Contains("NumDiasPagados") = True Then
                                ' CDec turns text such as "15.000" into a Decimal. This lets days
                                ' paid keep fractional values.
                                nominaEntity.NumDiasPagados = CDec(DS.Tables("Receptor").Rows(0).Item("NumDiasPagados"))
                            End If
                            If DS.Tables("Receptor").Columns.Contains("NumEmpleado") = True Then
                                nominaEntity.NumEmpleado = CStr(DS.Tables("Receptor").Rows(0).Item("NumEmpleado"))
                            End If
                            If DS.Tables("Receptor").Columns.Contains("NumSeguridadSocial") = True Then
                                nominaEntity.NumSeguridadSocial = CStr(DS.Tables("Receptor").Rows(0).Item("NumSeguridadSocial"))
                            End If
                            If DS.Tables("Receptor").Columns.Contains("PeriodicidadPago") = True Then
                                nominaEntity.PeriodicidadPago = CStr(DS.Tables("Receptor").Rows(0).Item("PeriodicidadPago"))
                            End If
                            If DS.Tables("Receptor").Columns.Contains("Puesto") = True Then
                                nominaEntity.Puesto = CStr(DS.Tables("Receptor").Rows(0).Item("Puesto"))
                            End If
                            If DS.Tables("Receptor").Columns.Contains("RegistroPatronal") = True Then
                                nominaEntity.RegistroPatronal = CStr(DS.Tables("Receptor").Rows(0).Item("RegistroPatronal"))
                            End If
                            If DS.Tables("Receptor").Columns.Contains("RiesgoPuesto") = True Then
                                nominaEntity.RiesgoPuesto = CStr(DS.Tables("Receptor").Rows(0).Item("RiesgoPuesto"))
                            End If
                            If DS.Tables("Receptor").Columns.Contains("SalarioBaseCotApor") = True Then
                                ' The source column is "SalarioBaseCotApor" but the value goes to
                                ' the entity property spelled SalarioBaseCotApoor. Any rename must
                                ' keep both spellings in step with their own side.
                                nominaEntity.SalarioBaseCotApoor = CDec(DS.Tables("Receptor").Rows(0).Item("SalarioBaseCotApor"))
                            End If
                            If DS.Tables("Receptor").Columns.Contains("SalarioDiarioIntegrado") = True Then
                                nominaEntity.SalarioDiarioIntegrado = CDec(DS.Tables("Receptor").Rows(0).Item("SalarioDiarioIntegrado"))
                            End If
                            If DS.Tables("Receptor").Columns.Contains("TipoContrato") = True Then
                                nominaEntity.TipoContrato = CStr(DS.Tables("Receptor").Rows(0).Item("TipoContrato"))
                            End If
                            If DS.Tables("Receptor").Columns.Contains("TipoJornada") = True Then
                                nominaEntity.TipoJornada = CStr(DS.Tables("Receptor").Rows(0).Item("TipoJornada"))
                            End If
                            If DS.Tables("Receptor").Columns.Contains("TipoRegimen") = True Then
                                ' TipoRegimen is converted to Integer, so a code like "02" is
                                ' stored as 2 and its leading zero is lost.
                                nominaEntity.TipoRegimen = CInt(DS.Tables("Receptor").Rows(0).Item("TipoRegimen"))
                            End If



                            '**************************************************************************************************** DEDUCCIONES
                            If DS.Tables.Contains("Deducciones") = True Then
                                ' The DeduccionesEntity is created only when the container element
                                ' produced at least one row. Otherwise the property keeps whatever
                                ' default the entity gives it.
                                If DS.Tables("Deducciones").Rows.Count > 0 Then
                                    nominaEntity.DeduccionesEntity = New DeduccionesEntity()
                                    ' Totals come from the first Deducciones row only, mirroring
                                    ' how Receptor is read.
                                    If DS.Tables("Deducciones").Columns.Contains("TotalExento") = True Then
                                        nominaEntity.DeduccionesEntity.TotalExento = CDec(DS.Tables("Deducciones").Rows(0).Item("TotalExento"))
                                    End If
                                    If DS.Tables("Deducciones").Columns.Contains("TotalGravado") = True Then
                                        nominaEntity.DeduccionesEntity.TotalGravado = CDec(DS.Tables("Deducciones").Rows(0).Item("TotalGravado"))
                                    End If
                                    ' A Deducciones container with no Deduccion items is treated
                                    ' as invalid. The file is rejected rather than returning an
                                    ' entity with an empty deduction list.
                                    If DS.Tables.Contains("Deduccion") = True AndAlso DS.Tables("Deduccion").Rows.Count > 0 Then
                                        nominaEntity.DeduccionesEntity.DeduccionEntity = New List(Of DeduccionEntity)
                                        Dim DE As DeduccionEntity

                                        ' Every row of the Deduccion table becomes one entity, in
                                        ' document order, without checking its parent relation.
                                        ' Two Deduccion elements therefore yield a list of two.
                                        For Each DR In DS.Tables("Deduccion").Rows
                                            DE = New DeduccionEntity
                                            If DS.Tables("Deduccion").Columns.Contains("Clave") = True Then
                                                DE.Clave = CStr(DR.Item("Clave"))
                                            End If
                                            If DS.Tables("Deduccion").Columns.Contains("Concepto") = True Then
                                                DE.Concepto = CStr(DR.Item("Concepto"))
                                            End If
                                            If DS.Tables("Deduccion").Columns.Contains("ImporteExento") = True Then
                                                DE.ImporteExento = CDec(DR.Item("ImporteExento"))
                                            End If
                                            If DS.Tables("Deduccion").Columns.Contains("ImporteGravado") = True Then
                                                DE.ImporteGravado = CDec(DR.Item("ImporteGravado"))
                                            End If
                                            If DS.Tables("Deduccion").Columns.Contains("TipoDeduccion") = True Then
                                                DE.TipoDeduccion = CStr(DR.Item("TipoDeduccion"))
                                            End If
                                            ' Each entity is added even when none of its optional
                                            ' columns existed, so the list count always equals the
                                            ' row count.
                                            nominaEntity.DeduccionesEntity.DeduccionEntity.Add(DE)
                                        Next
                                    Else
                                        ' For example, a file with a Deducciones element but no
                                        ' Deduccion children ends with the message "El recibo de
                                        ' nómina no hace referencia a deducciones.<> " followed by
                                        ' the stack trace.
                                        Throw New Exception("El recibo de nómina no hace referencia a deducciones.")
                                    End If
                                End If
                            End If

                            '**************************************************************************************************** HORAS EXTRA
                            If DS.Tables.Contains("HorasExtras") = True AndAlso DS.Tables.Contains("HorasExtra") = True Then
                                ' Overtime needs both the HorasExtras container and the HorasExtra
                                ' item tables, but only the item rows are read. Nothing is taken
                                ' from the container's attributes.
                                If DS.Tables("HorasExtra").Rows.Count > 0 Then
                                    nominaEntity.HorasExtraEntity = New List(Of HoraExtraEntity)
                                    Dim HE As HoraExtraEntity
                                    ' Unlike deductions, an empty item table here is skipped
                                    ' silently and HorasExtraEntity keeps its default value.
                                    For Each DR In DS.Tables("HorasExtra").Rows
                                        HE = New HoraExtraEntity
                                        If DS.Tables("HorasExtra").Columns.Contains("Dias") = True Then
                                            HE.Dias = CInt(DR.Item("Dias"))
                                        End If
                                        ' The attribute shares its name with its element, so the
                                        ' inferred table has a column also called HorasExtra. CInt
                                        ' rejects fractional text such as "1.5" only if it cannot
                                        ' round it, because CInt rounds numeric strings to the
                                        ' nearest even integer.
                                        If DS.Tables("HorasExtra").Columns.Contains("HorasExtra") = True Then
                                            HE.HorasExtra = CInt(DR.Item("HorasExtra"))
                                        End If
                                        If DS.Tables("HorasExtra").Columns.Contains("ImportePagado") = True Then
                                            HE.ImportePagado = CDec(DR.Item("ImportePagado"))
                                        End If
                                        If DS.Tables("HorasExtra").Columns.Contains("TipoHoras") = True Then
                                            HE.TipoHoras = CStr(DR.Item("TipoHoras"))
                                        End If
                                        nominaEntity.HorasExtraEntity.Add(HE)
                                    Next
                                End If
                            End If

                            '**************************************************************************************************** INCAPACIDAD
                            If DS.Tables.Contains("Incapacidades") = True AndAlso DS.Tables.Contains("Incapacidad") = True Then
                                ' Same gating as overtime: the Incapacidades container must exist,
                                ' and the items are read from the Incapacidad table.
                                If DS.Tables("Incapacidad").Rows.Count > 0 Then
                                    nominaEntity.IncapacidadEntity = New List(Of IncapacidadEntity)
                                    Dim IE As IncapacidadEntity
                                    For Each DR In DS.Tables("Incapacidad").Rows
                                        IE = New IncapacidadEntity
                                        If DS.Tables("Incapacidad").Columns.Contains("ImporteMonetario") = True Then
                                            ' The ImporteMonetario attribute is stored in the
                                            ' entity's Descuento property. Code reading the entity
                                            ' must look there for the disability amount.
                                            IE.Descuento = CDec(DR.Item("ImporteMonetario"))
                                        End If
                                        If DS.Tables("Incapacidad").Columns.Contains("DiasIncapacidad") = True Then
                                            ' Disability days are kept as Decimal here, while
                                            ' overtime days above are converted to Integer.
                                            IE.DiasIncapacidad = CDec(DR.Item("DiasIncapacidad"))
                                        End If
                                        If DS.Tables("Incapacidad").Columns.Contains("TipoIncapacidad") = True Then
                                            IE.TipoIncapacidad = CInt(DR.Item("TipoIncapacidad"))
                                        End If
                                        nominaEntity.IncapacidadEntity.Add(IE)
                                    Next
                                End If
                            End If

                            '**************************************************************************************************** PERCEPCIONES
                            If DS.Tables.Contains("Percepciones") = True AndAlso DS.Tables.Contains("Percepcion") = True Then
                                ' The PercepcionesEntity is built only when at least one
                                ' Percepcion item exists. A Percepciones container with no items
                                ' leaves the property untouched and raises no error, unlike
                                ' deductions.
                                If DS.Tables("Percepcion").Rows.Count > 0 Then
                                    nominaEntity.PercepcionesEntity = New PercepcionesEntity
                                    ' Totals are read from the first Percepciones row, in the same
                                    ' way as the deduction totals.
                                    If DS.Tables("Percepciones").Columns.Contains("TotalExento") = True Then
                                        nominaEntity.PercepcionesEntity.TotalExento = CDec(DS.Tables("Percepciones").Rows(0).Item("TotalExento"))
                                    End If
                                    If DS.Tables("Percepciones").Columns.Contains("TotalGravado") = True Then
                                        nominaEntity.PercepcionesEntity.TotalGravado = CDec(DS.Tables("Percepciones").Rows(0).Item("TotalGravado"))
                                    End If
                                    Dim PE As PercepcionEntity

                                    ' Each Percepcion row becomes one PercepcionEntity in document
                                    ' order, and its fields are copied only when their columns
                                    ' exist.
                                    For Each DR In DS.Tables("Percepcion").Rows
                                        PE = New PercepcionEntity
                                        If DS.Tables("Percepcion").Columns.Contains("Clave") = True Then
                                            PE.Clave = CStr(DR.Item("Clave"))
                                        End If
                                        If DS.Tables("Percepcion").Columns.Contains("Concepto") = True Then
                                            PE.Concepto = CStr(DR.Item("Concepto"))
                                        End If
                                        If DS.Tables("Percepcion").Columns.Contains("ImporteExento") = True Then
                                            PE.ImporteExento = CDec(DR.Item("ImporteExento"))
                                        End If
                                        If DS.Tables("Percepcion").Columns.Contains("ImporteGravado") = True Then
                                            PE.ImporteGravado = CDec(DR.Item("ImporteGravado"))
                                        End If
                                        If DS.Tables("Percepcion").Columns.Contains("TipoPercepcion") = True Then
                                            PE.TipoPercepcion = CStr(DR.Item("TipoPercepcion"))
                                        End If
                                        ' Items are appended to the list held in the
                                        ' PersepcionEntity property, which this method never
                                        ' assigns. That list must already exist on a new
                                        ' PercepcionesEntity, or this Add call throws.
                                        nominaEntity.PercepcionesEntity.PersepcionEntity.Add(PE)
                                    Next
                                End If
                            End If

                            ' This is the only successful exit, and it is reached only through the
                            ' Receptor branch. Sections whose tables were absent are simply left
                            ' unset on the returned entity.
                            Return nominaEntity
                        End If
                    End If
                End If
                ' Reached when the file has no "Receptor" table or the table is empty. The DS
                ' check above always passes, because DS was created with New.
                Throw New Exception("Ocurrió un error al intentar leer el archivo de nómina.")


            Catch ex As Exception
                ' Every exception is rethrown as a plain Exception whose message is the original
                ' message, then "<> ", then the original stack trace. Callers cannot tell
                ' exception types apart and must inspect the message text instead.
                Throw New Exception(ex.Message & "<> " & ex.StackTrace)
            End Try
        End Function

    End Class
End Namespace
