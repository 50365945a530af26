' Stores and maintains a folio-control record: a header holding counts of folios bought and
' consumed plus an encoded serial key built from them, and detail rows of purchase dates and
' quantities. All of it lives in the eBOOK book named by BookName, whose physical table names are
' looked up on each call. GetEntityObject reads the first header row and its details. Insert and
' Update rebuild the encoded keys from the current counts before writing through the eBOOK
' helpers, and they change the passed entity in place. SetFoliosControl assembles an entity from
' the series tables or the remote license service, and GetFoliosControl consumes one folio inside
' a caller's transaction.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports System.Linq
Imports System.Data
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA

Namespace DataLayer


    Public Class CLS_FoliosControlDAO
        Inherits CLS_BaseDataObject
        ''' <summary>
        ''' Book name passed to the eBOOK Functions helpers, which resolve the header and detail
        ''' table names and perform the inserts and updates for this record.
        ''' </summary>
        Public Const BookName As String = "eFact_FoliosControl"
        Public Const SubSetName As String = "SubSet-eFact_FoliosControl"
        ''' <summary>
        ''' Credentials for the SOAP header of the license service call in SetFoliosControl, set
        ''' once in the constructor.
        ''' </summary>
        Dim _UserSB As String
        Dim _PasswordSB As String

        Public Sub New()
            ' Each credential is decrypted with AES256_Decrypt and then re-encrypted with Encrypt,
            ' and the Encrypt result is what the SOAP header carries.
            _UserSB = PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("4dd8chvHZZg3MDsUdoQROPSgwxDjNelMuYOMhJf4KzA="))
            _PasswordSB = PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("BrOrqyJ47AvAwzs5r36kHpat4QaKc7Gl3hsG5QvrZcJ="))
        End Sub


#Region "Metodos"

        ''' <summary>
        ''' Recupera una entidad de la BD
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetEntityObject() As CLS_FoliosControlInfo
            Dim ReturnValue As CLS_FoliosControlInfo
            Try

                ' Table names are resolved from the book on every call.
                Dim HeaderTableName As String = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, ConnectionString)
                Dim DetailTableName As String = CoreFoundation.eBOOK.DataLayer.Functions.GetDetailTableName(BookName, ConnectionString)
                Dim mydtHeader As DataTable
                Dim mydtDetail As DataTable

                ' Every header row is fetched but only the first is read; with no rows the entity
                ' keeps its defaults, including Id, which then drives the detail query.
                mydtHeader = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} ", HeaderTableName), ConnectionString, 999)
                Dim myHeader As New CLS_FoliosControlInfo
                If mydtHeader IsNot Nothing Then
                    If mydtHeader.Rows.Count > 0 Then
                        ' A null IdFolio becomes 0.
                        myHeader.Id = IIf(IsDBNull(mydtHeader.Rows(0)("IdFolio")), 0, mydtHeader.Rows(0)("IdFolio"))
                        myHeader.SerialKeyENC = IIf(IsDBNull(mydtHeader.Rows(0)("SerialKey")), String.Empty, mydtHeader.Rows(0)("SerialKey"))
                        ' The counts are not read from plain columns: the key is decoded and split
                        ' on dashes, and fields 2 and 3 become the bought and consumed counts; a
                        ' decoded key with fewer than four fields throws, and the Catch below
                        ' handles it.
                        Dim mySerialKey_ = Funciones.Decodifica_(myHeader.SerialKeyENC).Split("-")
                        myHeader.FoliosComprados = mySerialKey_(2)
                        myHeader.FolioConsumidos = mySerialKey_(3)

                    End If
                End If
                ' Details are keyed by the header Id, so with no header row this queries IdFolio =
                ' 0.
                mydtDetail = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE IdFolio = {1}", DetailTableName, myHeader.Id), ConnectionString, 999)
                If mydtDetail IsNot Nothing Then
                    If mydtDetail.Rows.Count > 0 Then
                        For Each mydr As DataRow In mydtDetail.Rows
                            Dim myDetail As New CLS_FoliosControlDetalleInfo
                            ' Null dates fall back to the current time and null quantities to 0.
                            myDetail.FechaCompra = CDate(IIf(IsDBNull(mydr("Fecha")), Now, mydr("Fecha")))
                            myDetail.Cantidad = CDbl(IIf(IsDBNull(mydr("Cantidad")), 0, mydr("Cantidad")))
                            myDetail.SerialKeyDET = IIf(IsDBNull(mydr("SerialKey")), Now, mydr("SerialKey"))
                            myHeader.Folios.Add(myDetail)
                        Next
                    End If
                End If
                ReturnValue = myHeader
            Catch ex As Exception
                ' Any failure is written to the console and rethrown as a new Exception whose text
                ' embeds the inner message; the original exception is not attached as its inner
                ' exception.
                Dim exceptionMessage As String = String.Format("Error al ejecutar el método GetEntityObject de la clase CLS_LogProcesoDAO. Detalles: {0}", ex.Message)
                Console.WriteLine(exceptionMessage)
                Throw New System.Exception(exceptionMessage)
            End Try
            Return ReturnValue

        End Function

        ''' <summary>
        ''' Inserta una entidad en la base de datos
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Insert(ByVal EntityObject As CLS_FoliosControlInfo) As Integer
            Dim ReturnValue As Integer
            Try

                Dim myROHeader As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)()
                Dim myRODetail As List(Of List(Of CLS_FieldValues))
                Dim myHeader As CLS_FoliosControlInfo
                Dim myDetail As CLS_FoliosControlDetalleInfo
                ' myHeader is the same object as EntityObject, so SerialKeyENC and each detail's
                ' SerialKeyDET are overwritten on the caller's entity.
                myHeader = EntityObject
                ' The key encodes the project code and the bought and consumed counts joined by
                ' dashes; for project code 7 with 100 bought and 3 consumed, the encoded text is
                ' "7-100-3".
                myHeader.SerialKeyENC = Funciones.Codifica_($"{[GLOBAL].CONFIG.ProjectCode}-{myHeader.FoliosComprados.ToString}-{myHeader.FolioConsumidos.ToString}")
                ' Column FolioControl receives the consumed count and FesCompra the bought count;
                ' GetFoliosControl writes the same columns directly.
                myROHeader.Add(New CLS_FieldValues("FolioControl", CStr(myHeader.FolioConsumidos), ModEnums.FieldType.Number))
                myROHeader.Add(New CLS_FieldValues("FesCompra", CStr(myHeader.FoliosComprados), ModEnums.FieldType.Number))
                myROHeader.Add(New CLS_FieldValues("SerialKey", myHeader.SerialKeyENC, ModEnums.FieldType.Text))
                myHeader = Nothing

                myRODetail = New List(Of List(Of CLS_FieldValues))
                For Each mydetail_ As CLS_FoliosControlDetalleInfo In EntityObject.Folios
                    Dim myROitemDetail As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)()
                    myDetail = mydetail_
                    With myDetail
                        ' The date is formatted with pipes, so it adds no dashes to the
                        ' dash-separated detail key of project code, date and quantity; with
                        ' quantity 50 the text ends in "-50".
                        .SerialKeyDET = Funciones.Codifica_($"{[GLOBAL].CONFIG.ProjectCode}-{.FechaCompra.ToString("yyyy|MM|dd")}-{.Cantidad.ToString}")
                        myROitemDetail.Add(New CLS_FieldValues("Fecha", CStr(.FechaCompra), ModEnums.FieldType.DateTime))
                        myROitemDetail.Add(New CLS_FieldValues("Cantidad", CStr(.Cantidad), ModEnums.FieldType.Number))
                        myROitemDetail.Add(New CLS_FieldValues("SerialKey", .SerialKeyDET, ModEnums.FieldType.Text))
                    End With
                    myDetail = Nothing
                    myRODetail.Add(myROitemDetail)
                Next

                ' InsertinBook writes the header and detail field lists together, and its return
                ' value becomes the entity's Id, which Update later passes back.
                ReturnValue = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, myROHeader, myRODetail, ConnectionString)
                EntityObject.Id = ReturnValue

            Catch ex As Exception
                Throw ex
            End Try
            Return ReturnValue

        End Function

        ''' <summary>
        ''' Actualiza una entidad en la base de datos
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Update(ByVal EntityObject As CLS_FoliosControlInfo) As Integer
            Dim ReturnValue As Integer
            Try

                Dim myROHeader As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)()
                Dim myRODetail As List(Of List(Of CLS_FieldValues))
                Dim myHeader As CLS_FoliosControlInfo
                Dim myDetail As CLS_FoliosControlDetalleInfo
                myHeader = EntityObject
                ' Keys are rebuilt from the current counts exactly as in Insert, so after
                ' FoliosComprados or FolioConsumidos change, the stored key matches them again.
                myHeader.SerialKeyENC = Funciones.Codifica_($"{[GLOBAL].CONFIG.ProjectCode}-{myHeader.FoliosComprados.ToString}-{myHeader.FolioConsumidos.ToString}")
                myROHeader.Add(New CLS_FieldValues("FolioControl", CStr(myHeader.FolioConsumidos), ModEnums.FieldType.Number))
                myROHeader.Add(New CLS_FieldValues("FesCompra", CStr(myHeader.FoliosComprados), ModEnums.FieldType.Number))
                myROHeader.Add(New CLS_FieldValues("SerialKey", myHeader.SerialKeyENC, ModEnums.FieldType.Text))
                myHeader = Nothing

                myRODetail = New List(Of List(Of CLS_FieldValues))
                For Each mydetail_ As CLS_FoliosControlDetalleInfo In EntityObject.Folios
                    Dim myROitemDetail As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)()
                    myDetail = mydetail_
                    With myDetail
                        .SerialKeyDET = Funciones.Codifica_($"{[GLOBAL].CONFIG.ProjectCode}-{.FechaCompra.ToString("yyyy|MM|dd")}-{.Cantidad.ToString}")
                        myROitemDetail.Add(New CLS_FieldValues("Fecha", CStr(.FechaCompra), ModEnums.FieldType.DateTime))
                        myROitemDetail.Add(New CLS_FieldValues("Cantidad", CStr(.Cantidad), ModEnums.FieldType.Number))
                        myROitemDetail.Add(New CLS_FieldValues("SerialKey", .SerialKeyDET, ModEnums.FieldType.Text))
                    End With
                    myDetail = Nothing
                    myRODetail.Add(myROitemDetail)
                Next

                ' The row is located by EntityObject.Id, and the return value of UpdateinBook
                ' replaces that Id on the entity.
                ReturnValue = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, myROHeader, myRODetail, EntityObject.Id, ConnectionString)
                EntityObject.Id = ReturnValue

            Catch ex As Exception
                Throw ex
            End Try
            Return ReturnValue

        End Function

        ''' <summary>
        ''' Builds an entity and returns it without saving it; Insert and Update are the methods
        ''' here that store one.
        ''' </summary>
        Public Function SetFoliosControl() As CLS_FoliosControlInfo
            Dim ReturnValue As CLS_FoliosControlInfo = Nothing
            Try
                Dim FolioControl As New CLS_FoliosControlInfo
                Dim lFolioC As New CLS_FoliosControlDetalleInfo

                Dim HeaderCB As String = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, ConnectionString)
                ' The current series comes from the series book: GetFolioSerie returns an encoded
                ' value, which is decoded and passed through Letras, and then single quotes are
                ' doubled for the SQL literals below.
                Dim strConexion As String = CLS_SerieDAO.BookName
                Dim strResult As String = CoreFoundation.eBOOK.DataLayer.Functions.GetFolioSerie(strConexion, ConnectionString)
                Dim strFolio As String = Funciones.Decodifica_(strResult)
                Dim strSerie As String = Funciones.Letras(strFolio).Replace("'", "''")
                ' mySerie_ holds a table name, not a series: the header table of the
                ' comprobante-type book, which carries the Sierial, Folio and Estatus columns
                ' joined below.
                Dim mySerie_ As String = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(CLS_TipoComprobanteDAO.BookName, ConnectionString)
                ' FoliosD is the largest stored FoliosDescargados among header rows whose
                ' SerialKey equals the series, or 0 when there are none; it chooses between the
                ' two sources below.
                Dim FoliosD As Integer = CInt(SqlHelper.ExecuteScalar(String.Format("SELECT ISNULL(MAX(FoliosDescargados),0) as fl FROM {0} WHERE FoliosDescargados IS NOT NULL AND SerialKey = '{1}' ", HeaderCB, strSerie), ConnectionString))
                If Not IsDBNull(FoliosD) AndAlso FoliosD > 0 Then

                    SqlHelper.ExecuteNonQuery(String.Format("UPDATE {0} SET Estatus = '{1}' WHERE Sierial = '{2}' AND  Estatus = 'A' AND  Sierial + '-' + CONVERT(VARCHAR(MAX),Folio) COLLATE Modern_Spanish_CS_AS != SerialKey COLLATE Modern_Spanish_CS_AS", mySerie_, strSerie, HeaderCB), ConnectionString)

                    ' With a stored download count, the entity starts from the saved header and
                    ' details instead of being empty.
                    FolioControl = Me.GetEntityObject
                End If


                ' The batch first looks for active comprobante-type rows whose Sierial, a dash and
                ' Folio equal the series key; if none exist, it falls back to every active row
                ' whose Sierial alone matches a header SerialKey. Both comparisons use the
                ' case-sensitive Modern_Spanish_CS_AS collation.
                Dim sqlCadena As New Text.StringBuilder()
                sqlCadena.AppendFormat("IF EXISTS ( ", "")
                sqlCadena.AppendFormat("SELECT * FROM {0} t1 ", HeaderCB)
                sqlCadena.AppendFormat("INNER JOIN {0} t0 ON t1.SerialKey = t0.Sierial + '-' + CONVERT(VARCHAR(MAX),t0.Folio) COLLATE Modern_Spanish_CS_AS ", mySerie_)
                sqlCadena.AppendFormat("WHERE t1.SerialKey = '{0}' ", strSerie)
                sqlCadena.AppendFormat("AND t0.Estatus = 'A') ", "")
                sqlCadena.AppendFormat("BEGIN ", "")
                sqlCadena.AppendFormat("SELECT t1.IdFolio, t1.SerialKey,t1.Cantidad,t1.Foliosdescargados,t0.Estatus FROM {0} t1 ", HeaderCB)
                sqlCadena.AppendFormat("INNER JOIN {0} t0 ON t1.SerialKey = t0.Sierial + '-' + CONVERT(VARCHAR(MAX),t0.Folio) COLLATE Modern_Spanish_CS_AS ", mySerie_)
                sqlCadena.AppendFormat("WHERE t1.SerialKey = '{0}' ", strSerie)
                sqlCadena.AppendFormat("AND t0.Estatus = 'A' ", "")
                sqlCadena.AppendFormat("END ", "")
                sqlCadena.AppendFormat("ELSE ", "")
                sqlCadena.AppendFormat("BEGIN ", "")
                sqlCadena.AppendFormat("SELECT t1.IdFolio, t1.SerialKey,t1.Cantidad,t1.Foliosdescargados,t0.Estatus FROM {0} t1 ", HeaderCB)
                sqlCadena.AppendFormat("INNER JOIN {0} t0 ON t1.SerialKey = t0.Sierial COLLATE Modern_Spanish_CS_AS WHERE t0.Estatus = 'A' ", mySerie_)
                sqlCadena.AppendFormat("END ", "")
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(sqlCadena.ToString, ConnectionString)

                ' Only the first returned row is used, and only when its Cantidad is above zero.
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 AndAlso dt.Rows(0).Item("Cantidad") > 0 Then

                    If IsDBNull(FolioControl.FolioConsumidos) Then
                        FolioControl.FolioConsumidos = 0
                    End If

                    If IsDBNull(FolioControl.FoliosComprados) Then
                        FolioControl.FoliosComprados = 0
                    End If

                    FolioControl.FolioConsumidos += dt.Rows(0).Item("Estatus")
                    ' The row's quantity is added to the bought count and also recorded as a new
                    ' detail stamped with the current time.
                    FolioControl.FoliosComprados += dt.Rows(0).Item("Cantidad")
                    lFolioC.FechaCompra = Now
                    lFolioC.Cantidad = dt.Rows(0).Item("Cantidad")
                    FolioControl.Folios.Add(lFolioC)

                End If

                ' The license service is asked only when no download count is stored; a stored
                ' count above zero skips it.
                If Not IsDBNull(FoliosD) AndAlso FoliosD = 0 Then
                    Dim SADF As New MinetraLicenseService.Service With {
                        .UserAgent = "Minetra.NET"
                    }
                    ' The SOAP header carries the re-encrypted credentials prepared in the
                    ' constructor.
                    SADF.AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {
                        .UserName = _UserSB,
                        .Password = _PasswordSB
                    }
                    Dim FoliosDisp_dt As New DataTable
                    ' LicenseCode and ProjectCode from the global configuration go through CInt,
                    ' so non-numeric values throw before the call is made.
                    FoliosDisp_dt = SADF.GetFoliosDescargados(CInt([GLOBAL].CONFIG.LicenseCode), CInt([GLOBAL].CONFIG.ProjectCode))
                    If Not IsNothing(FoliosDisp_dt) Then
                        For Each mydr_ As DataRow In FoliosDisp_dt.Rows
                            Dim myFolioCDetalle As New CLS_FoliosControlDetalleInfo
                            myFolioCDetalle.FechaCompra = mydr_("fechaRecarga")
                            ' Each recharge contributes only its remaining folios: Cantidad 500
                            ' with CantidadConsumida 120 adds a detail of 380 and raises
                            ' FoliosComprados by 380.
                            myFolioCDetalle.Cantidad = mydr_("Cantidad") - mydr_("CantidadConsumida")
                            FolioControl.Folios.Add(myFolioCDetalle)

                            FolioControl.FoliosComprados += myFolioCDetalle.Cantidad
                        Next

                    End If

                End If

                ReturnValue = FolioControl


            Catch ex As Exception
                Throw ex

            End Try

            Return ReturnValue

        End Function

        ''' <summary>
        ''' Resolves the series and tables exactly as SetFoliosControl does and runs the same UPDATE
        ''' against the comprobante-type header table, returning the affected row count from
        ''' ExecuteNonQuery.
        ''' </summary>
        Public Function DeactivateOldFolios() As Integer
            Dim ReturnValue As Integer = Nothing
            Try
                Dim HeaderCB As String = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, ConnectionString)
                Dim strConexion As String = CLS_SerieDAO.BookName
                Dim strResult As String = CoreFoundation.eBOOK.DataLayer.Functions.GetFolioSerie(strConexion, ConnectionString)
                Dim strFolio As String = Funciones.Decodifica_(strResult)
                Dim strSerie As String = Funciones.Letras(strFolio).Replace("'", "''")
                Dim mySerie_ As String = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(CLS_TipoComprobanteDAO.BookName, ConnectionString)

                ' Rows are touched only while their Estatus is 'A' and their Sierial, a dash and
                ' Folio differ, case-sensitively, from their SerialKey column.
                ReturnValue = SqlHelper.ExecuteNonQuery(String.Format("UPDATE {0} SET Estatus = '{1}' WHERE Sierial = '{2}' AND  Estatus = 'A' AND  Sierial + '-' + CONVERT(VARCHAR(MAX),Folio) COLLATE Modern_Spanish_CS_AS != SerialKey COLLATE Modern_Spanish_CS_AS", mySerie_, strSerie, HeaderCB), ConnectionString)

            Catch ex As Exception
                Throw ex

            End Try

            Return ReturnValue
        End Function

        ''' <summary>
        ''' Consumes one folio: it reads the stored entity, increments the consumed count, and
        ''' writes the new counts and key to the header row through the caller's transaction, so the
        ''' write commits or rolls back with the caller's work.
        ''' </summary>
        Public Function GetFoliosControl(Transaction As CLS_SqlCommandWithTransaction) As CLS_FoliosControlInfo
            Dim ReturnValue As CLS_FoliosControlInfo
            Try

                Dim HeaderCB As String = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, ConnectionString)


                Dim FolioControl As New CLS_FoliosControlInfo
                ' The read goes through GetEntityObject on ConnectionString, not through
                ' Transaction; only the UPDATE below runs inside the transaction.
                FolioControl = Me.GetEntityObject

                If Not IsNothing(FolioControl) Then
                    Dim sqlCadena As New Text.StringBuilder()
                    ' With 100 bought and 3 consumed, the count becomes 4 and the encoded text for
                    ' project code 7 is "7-100-4", the same key format that Insert and Update use.
                    FolioControl.FolioConsumidos += 1
                    Dim SerialKeySD As String = Funciones.Codifica_($"{[GLOBAL].CONFIG.ProjectCode}-{FolioControl.FoliosComprados.ToString}-{FolioControl.FolioConsumidos.ToString}")

                    sqlCadena.AppendFormat("", "")
                    sqlCadena.AppendFormat("", FolioControl.FolioConsumidos.ToString, "")
                    ' The row is addressed by the Id loaded above, and the key's quotes are
                    ' doubled because it is embedded as a SQL literal.
                    sqlCadena.AppendFormat("UPDATE {0} SET FolioControl = '{1}', FesCompra = '{2}', SerialKey = '{3}' WHERE IdFolio = {4}", HeaderCB, FolioControl.FolioConsumidos.ToString, FolioControl.FoliosComprados.ToString, SerialKeySD.Replace("'", "''"), FolioControl.Id)
                    Transaction.ExecuteScalar(sqlCadena.ToString)


                End If

                ReturnValue = FolioControl

            Catch ex As Exception
                ' Failures surface as a new Exception carrying the inner message, so callers see
                ' one message whichever step failed.
                Throw New System.Exception(String.Format("Error al realizar la actalizacion del control de folios. Detalles : {0}", ex.Message))

            End Try
            Return ReturnValue

        End Function

#End Region

    End Class

End Namespace
