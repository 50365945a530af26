' Builds the fiscal-legends complement for an operation, fills an addenda template from receipt
' and database data, splices it into the receipt XML, and saves operations as insert-or-update.
' GetComplementoLeyendasFiscales reads stored legends through a DAO and copies them into the
' CFDLib entity. ApplyAddenda replaces placeholders in a fixed order: receipt entity properties,
' then one SERIE row found by receiver RFC, then the operation header row, and last a detail block
' repeated once per detail row. The filled text is written back into the addenda object, which is
' where ApplyAddendaV14 reads the text it inserts into cfd.CFDXML. SaveOperacion depends on
' OperacionExists setting OperacionInfo.Id before it chooses between update and insert.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Cfd33
Imports LORVAVEX.MINETRA.Framework
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Partial Public Class CLS_OperacionBAL


#Region "Variables"
#End Region

#Region "Propiedades"

#End Region


#Region "Funciones"
    ''' <summary>
    ''' Returns Nothing when OperationId is not positive, when the DAO finds nothing, or when there
    ''' are no legends. Otherwise it returns one CFDLib legend per stored legend, in stored order.
    ''' Any failure is rethrown as a plain Exception that keeps only the original message, behind a
    ''' Spanish prefix.
    ''' </summary>
    Public Function GetComplementoLeyendasFiscales(OperationBookId As Integer, OperationId As Integer) As CFDLib.Entities.Complementos.CLS_LeyendasFiscales


        Try
            If OperationId > 0 Then
                Dim _leyendasFiscales As EntityObjects.Complementos.CLS_LeyendasFiscalesInfo
                _leyendasFiscales = New CLS_LeyendasFiscalesDAO With {.ConnectionString = ConnectionString}.GetComplementsByOperacionId(OperationBookId, OperationId)

                If _leyendasFiscales IsNot Nothing Then
                    If _leyendasFiscales.Leyendas IsNot Nothing AndAlso _leyendasFiscales.Leyendas.Count > 0 Then

                        Dim _leyenCFD As New CFDLib.Entities.Complementos.CLS_LeyendasFiscales()
                        With _leyenCFD
                            .Version = _leyendasFiscales.Version
                            .Leyendas = New List(Of CFDLib.Entities.Complementos.CLS_Leyenda)
                        End With

                        For Each _Leyenda As EntityObjects.Complementos.CLS_LeyendaInfo In _leyendasFiscales.Leyendas
                            Dim _ley As CFDLib.Entities.Complementos.CLS_Leyenda
                            _ley = New CFDLib.Entities.Complementos.CLS_Leyenda()

                            ' Each of the three fields is copied trimmed, and only when it is not
                            ' blank after trimming. A whitespace-only value is therefore never
                            ' assigned to the target.
                            If _Leyenda.DisposicionFiscal IsNot Nothing _
                                AndAlso Not String.IsNullOrEmpty(_Leyenda.DisposicionFiscal.Trim()) Then
                                _ley.disposicionFiscal = _Leyenda.DisposicionFiscal.Trim()
                            End If

                            If _Leyenda.Norma IsNot Nothing _
                                AndAlso Not String.IsNullOrEmpty(_Leyenda.Norma.Trim()) Then
                                _ley.norma = _Leyenda.Norma.Trim()
                            End If

                            If _Leyenda.TextoLeyenda IsNot Nothing _
                                AndAlso Not String.IsNullOrEmpty(_Leyenda.TextoLeyenda.Trim()) Then
                                _ley.textoLeyenda = _Leyenda.TextoLeyenda.Trim()
                            End If


                            ' A legend is added even when all three of its fields were blank.
                            _leyenCFD.Leyendas.Add(_ley)
                        Next

                        Return _leyenCFD
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Error al obtener el complemenro de leyendas fiscales. " & ex.Message)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Set addenda into CFD XML
    ''' </summary>
    ''' <param name="cfd">Objeto que representa el comprobante</param>
    ''' <param name="a_operation">Datos de operación a procesar</param>
    ''' <param name="a_addenda">Objeto relativo a la addenda</param>
    ''' <returns>Xml de addenda</returns>
    Private Function ApplyAddenda(ByVal cfd As CFDLib.Entities.CfdEntity, ByVal a_operation As CLS_OperacionInfo, ByVal a_addenda As CLS_AddendaInfo) As String
        Dim text As String
        Dim find As String     ' The string to be searched for.
        Dim repl As String     ' The replacement string.

        Dim oBD As New CLS_BaseDataObject
        Dim PrT As Reflection.PropertyInfo

        Try

            'Context for replace the objects
            Dim xTraigo As String = a_addenda.Addenda
            text = xTraigo


            ' GetType returns the runtime type, so properties declared on a subclass of CfdEntity
            ' also become placeholders.
            For Each PrT In cfd.GetType.GetProperties

                If PrT.CanRead Then
                    ' Placeholders are "{entidad." plus the lowercased property name and a closing
                    ' brace, matched case-sensitively.
                    find = String.Format("{0}{1}{2}", "{entidad.", PrT.Name.ToLower, "}")
                    ' A readable property whose value is Nothing is replaced by an empty string.
                    repl = Convert.ToString(PrT.GetValue(cfd, Nothing))

                    text = text.Replace(find, repl)


                End If

            Next

            'Context for replace the datatable information
            'Header table name  
            Dim oDAO As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            ' The same DAO resolves the fixed "SERIE" header table and the per-book header and
            ' detail tables.
            Dim sDBTable As String = oDAO.GetHeaderTableName("SERIE")
            ' The series row is matched on column clave equal to the receiver RFC. A Nothing RFC
            ' becomes an empty string, and single quotes are doubled so that an apostrophe stays
            ' inside the SQL literal.
            Dim sQuery As String = String.Format("select * from {0} where {1} = '{2}'", sDBTable, "clave", If(a_operation.Receptor.Rfc, String.Empty).Replace("'", "''"))
            Dim dtSerie As DataTable = oBD.ExecuteDatatable(sQuery, Nothing, Nothing)

            sDBTable = oDAO.GetHeaderTableName(a_operation.BookId)
            sQuery = String.Format("select * from {0} where {1} = '{2}'", sDBTable, "id", a_operation.Id)
            Dim dtHeader As DataTable = oBD.ExecuteDatatable(sQuery, Nothing, Nothing)

            sDBTable = oDAO.GetDetailTableName(a_operation.BookId)
            sQuery = String.Format("select * from {0} where {1} = '{2}'", sDBTable, "id", a_operation.Id)
            Dim dtDetail As DataTable = oBD.ExecuteDatatable(sQuery, Nothing, Nothing)


            Dim oCol As DataColumn
            ' The count is added to the header before the header replacement runs, so
            ' {HEADER.nro_de_renglones} becomes the detail count. For example, three detail rows
            ' give 3.
            oCol = New DataColumn("nro_de_renglones", GetType(Integer))
            oCol.DefaultValue = dtDetail.Rows.Count
            dtHeader.Columns.Add(oCol)

            For Each drR As DataRow In dtHeader.Rows
                drR(oCol.ColumnName) = dtDetail.Rows.Count
            Next

            ' Detail rows are numbered from 1, so {DETALLE.renglon} becomes 1, 2 and 3 for three
            ' rows.
            oCol = New DataColumn("renglon", GetType(Integer))
            oCol.DefaultValue = 1
            dtDetail.Columns.Add(oCol)

            For lbl As Integer = 0 To dtDetail.Rows.Count - 1
                dtDetail.Rows(lbl)(oCol.ColumnName) = lbl + 1
            Next

            ' Only the first SERIE row is used. Column names are lowercased, so a placeholder must
            ' be written in lowercase after the "{SERIE." prefix.
            If Not dtSerie Is Nothing AndAlso dtSerie.Rows.Count > 0 Then
                dtSerie.TableName = "SERIE"
                For Each dcol As DataColumn In dtSerie.Columns
                    find = String.Format("{0}{1}{2}", "{SERIE.", dcol.ColumnName.ToLower, "}")
                    repl = dtSerie.Rows(0)(dcol.ColumnName).ToString()
                    text = text.Replace(find, repl)
                Next
            End If


            ' As with SERIE, only the first header row fills the {HEADER.…} placeholders.
            If Not dtHeader Is Nothing AndAlso dtHeader.Rows.Count > 0 Then
                dtHeader.TableName = "HEADER"
                For Each dcol As DataColumn In dtHeader.Columns
                    find = String.Format("{0}{1}{2}", "{HEADER.", dcol.ColumnName.ToLower, "}")
                    repl = dtHeader.Rows(0)(dcol.ColumnName).ToString()
                    text = text.Replace(find, repl)
                Next
            End If


            Dim inicio_template As Integer
            Dim final_template As Integer

            Dim ini_complemento As Integer
            Dim fin_complemento As Integer

            Dim find_template As String = "<!-- >INI_DETALLE< -->"
            Dim find_template_fin As String = "<!-- >FIN_DETALLE< -->"


            ' InStr is 1-based and returns 0 when not found. Subtracting 1 gives the zero-based
            ' index that Substring and Remove expect. Only the first occurrence of each marker
            ' counts, and without both markers in order the detail block is skipped.
            inicio_template = InStr(text, find_template) - 1
            ' Worked example: for text "AB" + INI marker + "X" + FIN marker + "C", both markers
            ' are 22 characters long. This gives inicio_template 2, ini_complemento 24,
            ' fin_complemento 25 and final_template 47.
            final_template = InStr(text, find_template_fin) - 1 + find_template_fin.Length

            ini_complemento = InStr(text, find_template) - 1 + find_template.Length
            fin_complemento = InStr(text, find_template_fin) - 1

            ' A missing INI marker makes inicio_template -1. A missing FIN marker makes
            ' fin_complemento -1, which is below ini_complemento. Either case leaves the text
            ' unchanged.
            If inicio_template >= 0 AndAlso fin_complemento >= ini_complemento Then
            Dim stemplate As String = text.Substring(ini_complemento, fin_complemento - ini_complemento)
            Dim template_linea As String = stemplate

            Dim template_addenda As String = String.Empty

            ' With no detail rows, template_addenda stays empty and the whole marked block is
            ' simply removed.
            For Each dr As DataRow In dtDetail.Rows

                ' The line is reset to the untouched template each time, so one row's values never
                ' leak into the next row's copy.
                template_linea = stemplate

                For Each dcol As DataColumn In dtDetail.Columns

                    find = String.Format("{0}{1}{2}", "{DETALLE.", dcol.ColumnName.ToLower, "}")

                    repl = dr(dcol.ColumnName).ToString

                    template_linea = template_linea.Replace(find, repl)
                Next

                template_addenda = template_addenda & template_linea

            Next

            ' The removal spans from the start of INI to the end of FIN, so both markers are
            ' dropped along with the template. In the example, "AB" and "C" end up around the
            ' expanded rows.
            text = text.Remove(inicio_template, final_template - inicio_template).Insert(inicio_template, template_addenda)
            End If


            ' The stored addenda is trimmed, but the returned text is not.
            a_addenda.Addenda = text.Trim
            Return text

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' a_addenda.Addenda must not be Nothing, because it is trimmed before the check. A blank
    ''' addenda leaves CFDXML untouched.
    ''' </summary>
    Private Function ApplyAddendaV14(ByVal cfd As CFDLib.Entities.CfdEntity, ByVal a_addenda As CLS_AddendaInfo) As Integer
        Try
            Dim sb As Text.StringBuilder
            Dim insertionPoint As String = "</cfdi:Comprobante>"

            If Not a_addenda.Addenda.Trim = String.Empty Then
                sb = New Text.StringBuilder()
                sb.Append(cfd.CFDXML.Trim)

                ' Every closing Comprobante tag is removed and the addenda is appended. The tag is
                ' then put back after each "</cfdi:Addenda>", so the addenda must contain that
                ' closing tag for the document to be closed again.
                sb.Replace(insertionPoint, String.Empty)
                sb.Append(a_addenda.Addenda)
                sb.Replace("</cfdi:Addenda>", "</cfdi:Addenda>" & insertionPoint)

                cfd.CFDXML = sb.ToString
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' OperacionExists copies the found Id into OperacionInfo, or sets it to 0, before the DAO
    ''' call. The update therefore targets the stored row, and the insert always starts from Id 0.
    ''' </summary>
    Public Function SaveOperacion(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Int32
        Dim nResult As Int32
        Try
            m_OperacionDAO = New CLS_OperacionDAO With {.ConnectionString = ConnectionString}
            If Me.OperacionExists(SerieInfo, OperacionInfo) Then

                nResult = m_OperacionDAO.UpdateOperacion(SerieInfo, OperacionInfo)
            Else
                nResult = Me.m_OperacionDAO.InsertOperacion(SerieInfo, OperacionInfo)
            End If
            Return nResult
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Existence is decided by looking the operation up by series and folio through a fresh DAO,
    ''' which also replaces m_OperacionDAO.
    ''' </summary>
    Private Function OperacionExists(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Boolean
        Try
            Dim oOperacionInfo As CLS_OperacionInfo
            m_OperacionDAO = New CLS_OperacionDAO With {.ConnectionString = ConnectionString}
            oOperacionInfo = m_OperacionDAO.GetOperacionBySerieFolio(SerieInfo, OperacionInfo)

            If Not oOperacionInfo Is Nothing Then
                OperacionInfo.Id = oOperacionInfo.Id
                Return True
            Else
                OperacionInfo.Id = 0
                Return False
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

End Class
