Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Data
Imports System.Reflection
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Imports System.Runtime.InteropServices
Imports System.ServiceModel

Partial Public Class xBook

    ''' <summary>
    ''' Verifica si el id del almacen registrad en el encabezado concuerda con el Registrado en el control
    ''' en caso es diferente solicita una confirmacion y en el caso en que se confirme si el usuario no es
    ''' administrador entonces ejecuta el evento correspondiente
    ''' </summary>
    ''' <param name="ClientForm">Formulario donde se encuentra el control del almacen</param>
    ''' <param name="ClaveControl">Nombre del control que guarda en nuesvo id de almacen</param>
    ''' <returns>Retorna un valur Booleano que indica si se puede continuar con eñ guardado</returns>
    Private Shared Function ConfirmDocumentChange(ByVal ClientForm As Object, ByVal ClaveControl As Object) As Boolean
        Dim blnResult As Boolean
        Dim dtDatos As New DataTable()
        Dim objIDAlmacenQuery As Object
        Dim lngIDAlmacenQuery As Integer
        Dim sbIDAlmacenFrm As String = ClientForm.ListaDeControles.Item("txtidAlmacen").ToString.Trim

        objIDAlmacenQuery = ClientForm.ListaDeControles.Item("FocusedRowHandle")
        lngIDAlmacenQuery = 0

        If objIDAlmacenQuery Is Nothing Then
            lngIDAlmacenQuery = 0
        Else
            lngIDAlmacenQuery = Integer.Parse(objIDAlmacenQuery.ToString())
        End If

        ' Validamos la coincidencia
        If lngIDAlmacenQuery = 0 Then

            If sbIDAlmacenFrm <> StringLookup.GetString(1078657794) Then
                If MsgBox(String.Format("Se detecto un cambio en el 'DESTINO' desde la última consulta, si continua con la operación su documento recaera en ese almacen ¿Desea continuar con la operación?"),
                       MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                    If gUsuario.Nivel <> 1 Then
                        blnResult = CanOverrideLimit(ClientForm)
                    Else
                        blnResult = True
                    End If

                Else
                    blnResult = False
                End If

            Else
                blnResult = True

            End If

        Else

            ' Comprobamos que los datos concuerden en la base de datos y en la consulta hecha para pintar el browse
            dtDatos = SqlHelper.ExecuteDatatable(String.Format(StringLookup.GetString(1078712953), objIDAlmacenQuery), CONFIG.SystemConnectionString)

            If dtDatos IsNot Nothing AndAlso dtDatos.Rows.Count > 0 AndAlso Not IsDBNull(dtDatos.Rows(0)(0)) AndAlso dtDatos.Rows(0)(0).ToString() <> sbIDAlmacenFrm Then  ' Si no concuerda el dato enviado de interfaz con el obtenido de la babe de datos
                ' Mostramos el error y mandamos la duda al usuario de si se continua con el proceso
                If MsgBox(String.Format("Se detecto un cambio en el 'DESTINO' desde la última consulta, si continua con la operación su documento recaera en ese almacen ¿Desea continuar con la operación?"),
                       MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                    If gUsuario.Nivel <> 1 Then
                        blnResult = CanOverrideLimit(ClientForm)
                    Else
                        blnResult = True
                    End If

                Else
                    blnResult = False
                End If

            Else
                blnResult = True
            End If

        End If

        ' Returnamos el valor
        Return blnResult

    End Function

    Private Shared Function ValidateDocumentSequence2(ByVal ClientForm As Object, ByVal ClaveControl As Object) As Boolean
        Dim intCveDocumentoDB As Integer
        Dim blnResult As Boolean = True
        Dim objDocumento As CLS_Book_Document
        Dim strNombreBDD As String
        Dim strSerie As String
        Dim intCveDocumentoLeida As Integer
        Dim intDoctoIdFrm As Integer
        Dim intDoctoIdEnc As Integer
        Dim intCveDocumentoFrm As Integer = 0

        Try
            objDocumento = New CLS_Book_Document(New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook(StringLookup.GetString(1078658196)))
            objDocumento.SetNumDocto(1)

            strNombreBDD = ClientForm.ListaDeControles.Item(StringLookup.GetString(1078698062)).ToString.Trim
            strSerie = ClientForm.ListaDeControles.Item(StringLookup.GetString(1078713297)).ToString.Trim
            intCveDocumentoLeida = CInt(ClientForm.ListaDeControles.Item(StringLookup.GetString(1078698380)).ToString.Trim)
            intDoctoIdFrm = CInt(ClientForm.ListaDeControles.Item(StringLookup.GetString(1078657470)).ToString.Trim)
            intDoctoIdEnc = CInt(IIf(objDocumento.dtEnc.Rows(0)(StringLookup.GetString(1078658237)).ToString.Trim = String.Empty, 0, objDocumento.dtEnc.Rows(0)(StringLookup.GetString(1078658237)).ToString))

            If intDoctoIdFrm = objDocumento.dtEnc.Rows(0)(StringLookup.GetString(1078658222)) Or intDoctoIdFrm = intDoctoIdEnc Then

                intCveDocumentoDB = CInt(SqlHelper.ExecuteScalar(String.Format(StringLookup.GetString(1078713809), strNombreBDD, strSerie.Replace("'", "''")), CONFIG.SystemConnectionString))

                If intCveDocumentoDB = 0 Then
                    blnResult = True
                Else
                    ' Obtenemos la clave desde la base de datos
                    intCveDocumentoDB = CInt(SqlHelper.ExecuteScalar(String.Format(StringLookup.GetString(1078713678), strNombreBDD, strSerie.Replace("'", "''")), CONFIG.SystemConnectionString))

                    If CallByName(CallByName(CallByName(ClientForm, StringLookup.GetString(1078658059), CallType.Get), StringLookup.GetString(1078658107), CallType.Get), StringLookup.GetString(1078657253), CallType.Get) <> String.Empty Then
                        intCveDocumentoFrm = Convert.ToInt32(CallByName(CallByName(CallByName(ClientForm, StringLookup.GetString(1078658059), CallType.Get), StringLookup.GetString(1078658107), CallType.Get), StringLookup.GetString(1078657253), CallType.Get))
                    End If

                    If intCveDocumentoFrm = intCveDocumentoDB Then
                        blnResult = True
                    Else
                        MsgBox(String.Format(StringLookup.GetString(1078713553), strSerie, strNombreBDD), vbOKOnly)
                        blnResult = False
                    End If

                End If

            End If

        Catch ex As Exception
            MsgBox(String.Format(StringLookup.GetString(1078713528), ex.Message))
            blnResult = False

        End Try

        Return blnResult

    End Function

    Private Shared Function ValidateBookCounter(ByVal ClientForm As Object, ByVal ClaveControl As Object) As Boolean
        Dim intCveDocumentoDB As Integer
        Dim blnResult As Boolean = True
        Dim dtDatos As New DataTable()
        Dim strNombreBDD As String = String.Empty
        Dim strClave As String
        Dim intCveDocumentoFrm As Integer = 0

        Try
            strClave = ClientForm.ListaDeControles.Item(StringLookup.GetString(1078668865)).ToString.Trim
            dtDatos = SqlHelper.ExecuteDatatable(StringLookup.GetString(1078657850), CONFIG.SystemConnectionString)

            ' Obtenemos el nombre de la base de datos 
            If dtDatos IsNot Nothing AndAlso dtDatos.Rows.Count > 0 AndAlso dtDatos.Rows(0)("NOMBREBDD").ToString.Trim <> String.Empty Then
                strNombreBDD = dtDatos.Rows(0)("NOMBREBDD").ToString.Trim
            End If

            intCveDocumentoDB = CInt(SqlHelper.ExecuteScalar(String.Format(StringLookup.GetString(1078713409), strNombreBDD, strClave.Replace("'", "''")), CONFIG.SystemConnectionString))

            If intCveDocumentoDB = 0 Then
                blnResult = True
            Else
                intCveDocumentoDB = CInt(SqlHelper.ExecuteScalar(String.Format(StringLookup.GetString(1078713378), strNombreBDD, strClave.Replace("'", "''")), CONFIG.SystemConnectionString))

                If CallByName(CallByName(CallByName(ClientForm, StringLookup.GetString(1078658059), CallType.Get), StringLookup.GetString(1078658107), CallType.Get), StringLookup.GetString(1078657253), CallType.Get) <> String.Empty Then
                    intCveDocumentoFrm = Convert.ToInt32(CallByName(CallByName(CallByName(ClientForm, StringLookup.GetString(1078658059), CallType.Get), StringLookup.GetString(1078658107), CallType.Get), StringLookup.GetString(1078657253), CallType.Get))
                End If

                If intCveDocumentoFrm = intCveDocumentoDB Then
                    blnResult = True
                Else
                    MsgBox(String.Format(StringLookup.GetString(1078714249), strClave), vbOKOnly)
                    blnResult = False
                End If

            End If

        Catch ex As Exception
            MsgBox(String.Format(StringLookup.GetString(1078714200), ex.Message))
            blnResult = False

        End Try

        Return blnResult

    End Function

    Private Shared Function ValidateAndLockDocument(ByVal ClientForm As Object, ByVal ClaveControl As Object) As Boolean
        Dim blnResult As Boolean = True
        Dim dtDatos As New DataTable()
        Dim strNombreBDD As String = String.Empty

        Try
            Dim strClave As String = ClientForm.ListaDeControles.Item(StringLookup.GetString(1078662574)).ToString.Trim
            dtDatos = SqlHelper.ExecuteDatatable(StringLookup.GetString(1078657850), CONFIG.SystemConnectionString)

            ' Obtenemos el nombre de la base de datos 
            If dtDatos IsNot Nothing AndAlso dtDatos.Rows.Count > 0 AndAlso dtDatos.Rows(0)("NOMBREBDD").ToString.Trim <> String.Empty Then
                strNombreBDD = dtDatos.Rows(0)("NOMBREBDD").ToString.Trim
            End If

            If CInt(SqlHelper.ExecuteScalar(String.Format(StringLookup.GetString(1078714210), strNombreBDD, strClave.Replace("'", "''")), CONFIG.SystemConnectionString)) = 0 Then
                blnResult = True
            Else
                CallByName(ClientForm.ListaDeControles, StringLookup.GetString(1078657877), CallType.Method, StringLookup.GetString(1078662574), True)
                blnResult = True
            End If

        Catch ex As Exception
            MsgBox(String.Format(StringLookup.GetString(1078714067), ex.Message))

        End Try

        Return blnResult

    End Function

    Public Shared Function eFact_ValidaIDAlmacen(ByVal ClientForm As Object, ByVal ClaveControl As Object) As Boolean
        Dim blnResult As Boolean = True
        Dim strBaseDatos As String
        Dim objProyecto As CLS_ProjectInfo
        Dim lstProyectos As List(Of CLS_ProjectInfo)

        Try
            strBaseDatos = String.Empty
            lstProyectos = New CLS_Project().DeserializeProjects()

            For Each objProyecto In lstProyectos
                If objProyecto.Id.ToString() = ClientForm.ListaDeControles.Item(StringLookup.GetString(1078714012)).ToString.Trim Then
                    strBaseDatos = objProyecto.EbookDatabase
                    CallByName(ClientForm.ListaDeControles, StringLookup.GetString(1078665682), CallType.Method, StringLookup.GetString(1078713996), strBaseDatos)
                End If
            Next

            blnResult = True

        Catch ex As Exception
            blnResult = False

        End Try

        Return blnResult

    End Function

    ''' <summary>
    ''' Valida que la serie del documento no se encuentre en uso por otro documento
    ''' registrado en la Base de datos
    ''' </summary>
    ''' <param name="ClientForm">Formulario posicionado en el cabezero del documento</param>
    ''' <param name="ClaveControl">Nombre de la llave primaria</param>
    ''' <returns>Regresa un valor booleano que indica si se puede usar la serie, (No lanza ningún error)</returns>
    Public Shared Function eFact_ValidaSerieFacturas(ByVal ClientForm As Object, ByVal ClaveControl As Object) As Boolean
        Dim intCveDocumentoDDB As Integer
        Dim blnResult As Boolean = True
        Dim dtDatos As DataTable
        Dim strNombreBDD As String
        Dim strSerie As String
        Dim lngCveDocumento As Integer = 0

        Try
            strNombreBDD = String.Empty
            dtDatos = SqlHelper.ExecuteDatatable(StringLookup.GetString(1078714044), CONFIG.SystemConnectionString)

            ' Obtenemos el nombre de la base de datos 
            If dtDatos IsNot Nothing AndAlso dtDatos.Rows.Count > 0 AndAlso dtDatos.Rows(0)("NOMBREBDD").ToString.Trim <> String.Empty Then
                strNombreBDD = dtDatos.Rows(0)("NOMBREBDD").ToString.Trim
            End If

            strSerie = ClientForm.ListaDeControles.Item("txtSerie").ToString.Trim

            ' Comprobamos si la serie ya se encuentra registrada en la base de datos
            intCveDocumentoDDB = CInt(SqlHelper.ExecuteScalar(String.Format(StringLookup.GetString(1078710773), strNombreBDD, strSerie.Replace("'", "''")), CONFIG.SystemConnectionString))

            If intCveDocumentoDDB = 0 Then
                blnResult = True
            Else
                ' Obtenemos la clave desde la base de datos
                intCveDocumentoDDB = CInt(SqlHelper.ExecuteScalar(String.Format(StringLookup.GetString(1078710698), strNombreBDD, strSerie.Replace("'", "''")), CONFIG.SystemConnectionString))

                If CallByName(CallByName(CallByName(ClientForm, StringLookup.GetString(1078658059), CallType.Get), StringLookup.GetString(1078658107), CallType.Get), StringLookup.GetString(1078657253), CallType.Get) <> String.Empty Then
                    lngCveDocumento = Convert.ToInt32(CallByName(CallByName(CallByName(ClientForm, StringLookup.GetString(1078658059), CallType.Get), StringLookup.GetString(1078658107), CallType.Get), StringLookup.GetString(1078657253), CallType.Get))
                End If

                If lngCveDocumento = intCveDocumentoDDB Then
                    blnResult = True
                Else
                    ' Mandamos el error de que la serie es ya usada
                    MsgBox(String.Format("La serie '{0}' ya se encuentra en uso, favor de verificar los datos que desea guardar", strSerie), vbOKOnly)
                    blnResult = False
                End If

            End If

        Catch ex As Exception
            MsgBox(String.Format("Ocurrio un error validando el ID de cliente del documento. Error: {0}", ex.Message))
            blnResult = False

        End Try

        Return blnResult

    End Function

    Private Shared Function ValidateGridRow(ByVal ClientForm As Object, ByVal pGridView As Object) As Boolean
        Dim blnResult As Boolean

        Try
            Dim dtDatos As DataTable
            Dim dgvGrid As DataGridView

            Try
                dgvGrid = CType(pGridView, DataGridView)
            Catch ex As Exception
                Return True
            End Try

            If Not String.IsNullOrEmpty(CStr(dgvGrid.CurrentRow.Cells(StringLookup.GetString(1078710500)).Value)) AndAlso dgvGrid.CurrentRow.Cells(StringLookup.GetString(1078710500)).Value.ToString.Trim <> String.Empty Then
                Dim strLista As String
                Dim strCodigo As String = CStr(dgvGrid.CurrentRow.Cells(StringLookup.GetString(1078710500)).Value)
                Dim strClave As String
                Dim strCantidad As String = CStr(dgvGrid.CurrentRow.Cells(StringLookup.GetString(1078657307)).Value)

                strClave = ClientForm.ListaDeControles.Item(StringLookup.GetString(1078710416)).ToString.Trim
                dtDatos = SqlHelper.ExecuteDatatable(String.Format(StringLookup.GetString(1078710460), strClave.Replace("'", "''"), strCodigo.Replace("'", "''"), If(strCantidad, String.Empty).Replace("'", "''")), CONFIG.SystemConnectionString)

                Dim drFila As DataRow

                If dtDatos IsNot Nothing AndAlso dtDatos.Rows.Count > 0 Then
                    Dim drDatos As DataRow = dtDatos.Rows(0)
                    dgvGrid.CurrentRow.Cells(StringLookup.GetString(1078711229)).Value = GetType(Math).InvokeMember(StringLookup.GetString(1078710185),
                        BindingFlags.InvokeMethod Or BindingFlags.Public Or BindingFlags.Static, Nothing, Nothing,
                        New Object() {drDatos(StringLookup.GetString(1078711209)) / strCantidad, 5})
                    Return True
                End If

                dtDatos = SqlHelper.ExecuteDatatable(String.Format(StringLookup.GetString(1078711126), strClave.Replace("'", "''"), strCodigo.Replace("'", "''")), CONFIG.SystemConnectionString)

                If dtDatos IsNot Nothing AndAlso dtDatos.Rows.Count > 0 Then
                    strLista = String.Empty

                    For Each drFila In dtDatos.Rows
                        strLista = CStr(IIf(strLista = String.Empty, drFila(StringLookup.GetString(1078710951)).ToString, String.Format(StringLookup.GetString(1078710870), strLista, drFila(StringLookup.GetString(1078710951)).ToString)))
                    Next

                    MsgBox(String.Format(StringLookup.GetString(1078710856), strCodigo, strLista), vbOKOnly)
                    Return False
                End If

                MsgBox(StringLookup.GetString(1078710794), vbOKOnly)
                blnResult = False
            End If

        Catch ex As Exception
            MsgBox(String.Format(StringLookup.GetString(1078711765), ex.Message))

        End Try

        Return blnResult

    End Function

End Class
