' Reads, inserts and updates a single configuration record whose table name is resolved at run
' time from the book prefix held in m_BookNamePrefix. GetConfiguration asks CLS_MAESTRA for the
' header table bound to that prefix, queries it and maps the first row onto a
' CLS_InterfaseBetaConfigInfo. Insert and Update go the other way: they flatten the same object
' into a list of column, text value and field type entries and hand it to the base class book
' routines under the same prefix. The three methods share the same columns, so a column added to
' one must be added to the other two.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces

Namespace DataLayer.Interfaces
    Public Class CLS_InterfaseBetaConfigDAO
        Inherits CLS_BaseDataObject


        ''' <summary>
        ''' The prefix is used both to look up the physical table in GetConfiguration and as the
        ''' book name passed to InsertinBook and UpdateinBook, so all three methods touch the same
        ''' table.
        ''' </summary>
        Public Const m_BookNamePrefix As String = "InterfaseBetaCfg"

        ''' <summary>
        ''' Returns Nothing when the table has no rows, and throws when no table is registered for
        ''' the prefix, so callers must handle both outcomes.
        ''' </summary>
        Public Function GetConfiguration() As CLS_InterfaseBetaConfigInfo
            Try
                Dim dtConfig As DataTable
                Dim row As DataRow
                Dim InterfaseConfigInfo As CLS_InterfaseBetaConfigInfo
                Dim ConfigTable As String

                ' CLS_MAESTRA is given this object's ConnectionString so the catalog lookup and
                ' the data query run against the same database.
                Dim clsMAESTRA As New CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }

                ConfigTable = clsMAESTRA.GetHeaderTableName(m_BookNamePrefix)

                If String.IsNullOrEmpty(ConfigTable) Then
                    Throw New Exception(String.Format("No se encontró el catalogo {0}", m_BookNamePrefix))
                End If

                ' Every column is selected and only the first row is used, so the table is treated
                ' as holding one configuration record; any extra rows are ignored.
                dtConfig = SqlHelper.ExecuteDatatable(String.Format("Select * from {0}", ConfigTable), ConnectionString)
                If dtConfig IsNot Nothing And dtConfig.Rows.Count > 0 Then
                    row = dtConfig.Rows(0)

                    InterfaseConfigInfo = New CLS_InterfaseBetaConfigInfo

                    With InterfaseConfigInfo
                        ' The primary key is converted without a DBNull check, so a null key makes
                        ' this conversion throw.
                        .Id = CType(row(CLS_InterfaseBetaConfigInfo.ColumnName.primkey), Integer)
                        If Not IsDBNull(row(CLS_InterfaseBetaConfigInfo.ColumnName.autostart)) Then
                            ' Only a stored value equal to 1 sets the flag; 0, 2 or any other
                            ' number leaves the property at whatever value a new
                            ' CLS_InterfaseBetaConfigInfo starts with, and DBNull is skipped by
                            ' the check above.
                            If row(CLS_InterfaseBetaConfigInfo.ColumnName.autostart) = 1 Then .AutoStart = True
                        End If
                        If Not IsDBNull(row(CLS_InterfaseBetaConfigInfo.ColumnName.closewhenfinish)) Then
                            If row(CLS_InterfaseBetaConfigInfo.ColumnName.closewhenfinish) = 1 Then .CloseWhenFinish = True
                        End If
                        ' The text columns are not null-checked; DBNull.ToString yields an empty
                        ' string, so a null email or path arrives as empty text after Trim.
                        .EmailForResults = row(CLS_InterfaseBetaConfigInfo.ColumnName.emailforresults).ToString.Trim
                        .ImportPath = row(CLS_InterfaseBetaConfigInfo.ColumnName.importpath).ToString.Trim
                        .ProcessedPath = row(CLS_InterfaseBetaConfigInfo.ColumnName.processedpath).ToString.Trim
                        If Not IsDBNull(row(CLS_InterfaseBetaConfigInfo.ColumnName.sendresultemail)) Then
                            If row(CLS_InterfaseBetaConfigInfo.ColumnName.sendresultemail) = 1 Then .SendResultEmail = True
                        End If
                        If Not IsDBNull(row(CLS_InterfaseBetaConfigInfo.ColumnName.sendresultstosuppliers)) Then
                            If row(CLS_InterfaseBetaConfigInfo.ColumnName.sendresultstosuppliers) = 1 Then .SendResultsToSuppliers = True
                        End If
                        If Not IsDBNull(row(CLS_InterfaseBetaConfigInfo.ColumnName.ordenarprocesadospor)) Then
                            ' The raw column value is assigned directly and left to Visual Basic's
                            ' implicit conversion to the property's type; a null column keeps the
                            ' property's initial value.
                            .OrdenarProcesadosPor = row(CLS_InterfaseBetaConfigInfo.ColumnName.ordenarprocesadospor)
                        End If
                        If Not IsDBNull(row(CLS_InterfaseBetaConfigInfo.ColumnName.attachresultfile)) Then
                            If row(CLS_InterfaseBetaConfigInfo.ColumnName.attachresultfile) = 1 Then .AttachResultFile = True
                        End If
                    End With

                Else
                    InterfaseConfigInfo = Nothing
                End If

                Return InterfaseConfigInfo

            Catch ex As Exception
                ' Any failure in the lookup, query or mapping is rethrown to the caller unchanged
                ' in message.
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Inserta un registro en la tabla de configuraciones del proceso de Interface
        ''' </summary>
        Public Function Insert(ByVal InterfaseConfigInfo As CLS_InterfaseBetaConfigInfo) As Integer
            Try
                ' A Nothing argument is rejected with an exception, which the Catch below rewraps
                ' with the method prefix.
                If InterfaseConfigInfo IsNot Nothing Then

                    Dim FieldValueList As New List(Of CLS_FieldValues)

                    With InterfaseConfigInfo
                        ' Booleans are stored as numeric text, for example AutoStart True gives
                        ' IIf result 1, converted to "1" and tagged NUM; False gives "0".
                        ' GetConfiguration reads "1" back as True.
                        FieldValueList.Add(New CLS_FieldValues(CLS_InterfaseBetaConfigInfo.ColumnName.autostart, CType(IIf(.AutoStart, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUM))
                        FieldValueList.Add(New CLS_FieldValues(CLS_InterfaseBetaConfigInfo.ColumnName.closewhenfinish, CType(IIf(.CloseWhenFinish, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUM))
                        ' Trim is called on each text property, so EmailForResults, ImportPath and
                        ' ProcessedPath must not be Nothing or the call fails and is reported
                        ' through the Catch.
                        FieldValueList.Add(New CLS_FieldValues(CLS_InterfaseBetaConfigInfo.ColumnName.emailforresults, .EmailForResults.Trim, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TXT))
                        FieldValueList.Add(New CLS_FieldValues(CLS_InterfaseBetaConfigInfo.ColumnName.importpath, .ImportPath.Trim, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TXT))
                        FieldValueList.Add(New CLS_FieldValues(CLS_InterfaseBetaConfigInfo.ColumnName.processedpath, .ProcessedPath.Trim, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TXT))
                        FieldValueList.Add(New CLS_FieldValues(CLS_InterfaseBetaConfigInfo.ColumnName.sendresultemail, CType(IIf(.SendResultEmail, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUM))
                        FieldValueList.Add(New CLS_FieldValues(CLS_InterfaseBetaConfigInfo.ColumnName.sendresultstosuppliers, CType(IIf(.SendResultsToSuppliers, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUM))
                        ' The ordering value is sent as numeric text, so it must be convertible to
                        ' String and meaningful as a number in the NUM column.
                        FieldValueList.Add(New CLS_FieldValues(CLS_InterfaseBetaConfigInfo.ColumnName.ordenarprocesadospor, CType(.OrdenarProcesadosPor, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUM))
                        FieldValueList.Add(New CLS_FieldValues(CLS_InterfaseBetaConfigInfo.ColumnName.attachresultfile, CType(IIf(.AttachResultFile, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUM))
                        ' The primary key column is not in the list, so its value is not supplied
                        ' by this method; the Integer result comes straight from InsertinBook.
                        Return InsertinBook(m_BookNamePrefix, FieldValueList, Nothing)
                    End With

                Else
                    Throw New Exception("Configuración no Encontrada.")
                End If

            Catch ex As Exception
                ' The caller receives a new Exception whose message is the method prefix followed
                ' by the original message; the same text is also written to the console.
                Dim Message As String = String.Format("DAO.InterfaceConfigDAO.Insert: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

        ''' <summary>
        ''' Actualiza un registro en la tabla de configuraciones del proceso de Interface
        ''' </summary>
        Public Function Update(ByVal InterfaseConfig As CLS_InterfaseBetaConfigInfo) As Integer
            Try
                If InterfaseConfig IsNot Nothing Then

                    With InterfaseConfig
                        Dim FieldValueList As New List(Of CLS_FieldValues)
                        ' Unlike Insert, the key column is sent with the other fields and Id is
                        ' also passed separately to UpdateinBook to identify the row.
                        FieldValueList.Add(New CLS_FieldValues(CLS_InterfaseBetaConfigInfo.ColumnName.primkey, CType(.Id, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUM))
                        ' The flag and text encoding matches Insert exactly, with 1 or 0 as
                        ' numeric text and trimmed strings, so a record written by either method
                        ' reads back the same through GetConfiguration.
                        FieldValueList.Add(New CLS_FieldValues(CLS_InterfaseBetaConfigInfo.ColumnName.autostart, CType(IIf(.AutoStart, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUM))
                        FieldValueList.Add(New CLS_FieldValues(CLS_InterfaseBetaConfigInfo.ColumnName.closewhenfinish, CType(IIf(.CloseWhenFinish, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUM))
                        FieldValueList.Add(New CLS_FieldValues(CLS_InterfaseBetaConfigInfo.ColumnName.emailforresults, .EmailForResults.Trim, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TXT))
                        FieldValueList.Add(New CLS_FieldValues(CLS_InterfaseBetaConfigInfo.ColumnName.importpath, .ImportPath.Trim, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TXT))
                        FieldValueList.Add(New CLS_FieldValues(CLS_InterfaseBetaConfigInfo.ColumnName.processedpath, .ProcessedPath.Trim, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TXT))
                        FieldValueList.Add(New CLS_FieldValues(CLS_InterfaseBetaConfigInfo.ColumnName.sendresultemail, CType(IIf(.SendResultEmail, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUM))
                        FieldValueList.Add(New CLS_FieldValues(CLS_InterfaseBetaConfigInfo.ColumnName.sendresultstosuppliers, CType(IIf(.SendResultsToSuppliers, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUM))
                        FieldValueList.Add(New CLS_FieldValues(CLS_InterfaseBetaConfigInfo.ColumnName.ordenarprocesadospor, CType(.OrdenarProcesadosPor, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUM))
                        FieldValueList.Add(New CLS_FieldValues(CLS_InterfaseBetaConfigInfo.ColumnName.attachresultfile, CType(IIf(.AttachResultFile, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUM))
                        ' The Integer result is whatever UpdateinBook returns for this prefix,
                        ' field list and Id.
                        Return UpdateinBook(m_BookNamePrefix, FieldValueList, Nothing, .Id)
                    End With
                Else
                    Throw New Exception("Configuración no Encontrada.")
                End If

            Catch ex As Exception
                ' Errors are reported the same way as in Insert, with this method's own prefix on
                ' the message.
                Dim Message As String = String.Format("ConfigInterfacesDAO.Update: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function


    End Class
End Namespace
