' Creates an accounting account for one eBook document whose header has no value in the
' Configuracion.PadreInd column. It loads the configured book and opens the requested document. If
' the parent field is blank, it reads default account ids from document 1, picks one by TipoAlta
' and resolves it to a major-account column through CLS_GenericSQLInterfaseDAO.
' CLS_CuentaContableBAL.AltaCuenta_Automatica then registers the account. Errors are shown with
' MessageBox, not rethrown.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Validator
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook

Namespace BusinessLayer.Interfase

    Partial Public Class CLS_InterfaseGenericSQLBAL
        Implements IFacturakGenericSQLInterfase

        ''' <summary>
        ''' Returns True when the document has a header row, whether or not an account was created.
        ''' Returns False when a book is missing, the header is absent or any step throws.
        ''' </summary>
        Public Function CreateCuentaContable(TipoAlta As String, Num_Doc As Integer) As Boolean
            Dim dbChar, dbCharInd As String
            Dim Result As Boolean
            Try
                Dim txPadreIn, txPadreCo As String
                Dim bk As eBook.EntityObjects.CLS_BookInfo

                ' bk is used as a presence check here and later only for its Name.
                bk = (New eBook.BusinessLayer.CLS_Book).GetBook(Configuracion.BookContable)

                If bk Is Nothing Then
                    Result = False
                Else

                    Dim bkclass As eBook.BusinessLayer.CLS_Book_Document

                    Dim ColumnaCuentaMayor As String

                    Dim dtbk As eBook.EntityObjects.CLS_BookInfo

                    ' Both recognised TipoAlta values select the same book names. For any other
                    ' value dbChar stays empty, and that empty name is what GetBook receives.
                    dbChar = String.Empty
                    dbCharInd = String.Empty
                    If TipoAlta = Configuracion.CREAR_CUENTAS Then
                        dbCharInd = Configuracion.BookContableInd
                        dbChar = Configuracion.BookContable
                    End If

                    If TipoAlta = Configuracion.CREAR_CUENTAS_C Then
                        dbCharInd = Configuracion.BookContableInd
                        dbChar = Configuracion.BookContable
                    End If

                    dtbk = (New eBook.BusinessLayer.CLS_Book).GetBook(dbChar)
                    If dtbk Is Nothing Then
                        MessageBox.Show("No se encontro el Libro al que se le agregará la cuenta " & dbCharInd)
                        Result = False
                        Return Result
                    End If

                    bkclass = New eBook.BusinessLayer.CLS_Book_Document(dtbk)


                    ' After SetNumDocto, dtEnc holds the document's header rows, and only row 0 is
                    ' read.
                    bkclass.SetNumDocto(Num_Doc)

                    'Existe el documento 
                    If bkclass.dtEnc.Rows.Count > 0 Then

                        'No esta creada la cuenta  
                        If bkclass.dtEnc.Rows(0)(Configuracion.PadreInd).ToString.Trim = String.Empty Then
                            'Obtengo informacion del documento de COGCO LLAVES de la posicion 1 


                            'ID       numdocto   num  cuentacontable            descripcion
                            '726	    1009	    001  000-A000-0000-CO PROVEEDORES / SERVICIOS	    COMPRAS LOCALES
                            '728	    1009	    002	 000-A000-0000-CO PROVEEDORES / SERVICIOS	    ACREEDOR DE DIFERENTES CONCEPTOS
                            '729	    1009	    003	 000-A000-0000-CO PROVEEDORES / SERVICIOS	    IMPUESTOS POR PAGAR
                            '730	    1009	    004	 000-A000-0000-CO PROVEEDORES / SERVICIOS	    LLAVES

                            'Se obtiene la de Llave por ser el primer documento y siempre se crea
                            bkclass = New eBook.BusinessLayer.CLS_Book_Document((New eBook.BusinessLayer.CLS_Book).GetBook(Configuracion.BookContable))
                            ' Document 1 must have a header row holding the default fiscal and
                            ' accounting ids. Otherwise the exception below reaches the Catch and
                            ' the method returns False.
                            bkclass.SetNumDocto(1)


                            Dim IdCuentaFiscal = "", IdCuentaContable As String


                            If bkclass Is Nothing OrElse bkclass.dtEnc.Rows.Count <= 0 Then
                                Throw New Exception("No se encuentra cuenta configurada default ")
                            End If

                            IdCuentaFiscal = bkclass.dtEnc.Rows(0)("IdCuentaFiscal")
                            IdCuentaContable = bkclass.dtEnc.Rows(0)("idcuenta")



                            Dim IdCuentaMayor = String.Empty
                            Dim NumCuenta = String.Empty
                            Dim ParteVariable = String.Empty
                            ' These defaults stay if TipoAlta matches neither branch: an empty
                            ' major account, number, variable part and debit/credit flag, with
                            ' type "2".
                            Dim IdTipoCuenta = "2"



                            If Not bkclass.dtEnc Is Nothing Then

                                Dim Deudora = String.Empty

                                ' CREAR_CUENTAS uses the fiscal id, BookContableInd and the credit
                                ' default. CREAR_CUENTAS_C uses the accounting id, BookContable,
                                ' type "2" and the debit default.
                                If TipoAlta = Configuracion.CREAR_CUENTAS Then
                                    IdCuentaMayor = IdCuentaFiscal
                                    NumCuenta = txPadreIn
                                    ParteVariable = Configuracion.BookContableInd
                                    IdTipoCuenta = Configuracion.CREAR_CUENTAS
                                    Deudora = Configuracion.CuentaAcreedoraDef
                                End If

                                If TipoAlta = Configuracion.CREAR_CUENTAS_C Then
                                    IdCuentaMayor = IdCuentaContable
                                    NumCuenta = txPadreCo
                                    ParteVariable = Configuracion.BookContable
                                    IdTipoCuenta = "2"
                                    Deudora = Configuracion.CuentaDeudoraDef
                                End If

                                ' The chosen id becomes a column name of bk's table, which
                                ' GetCuentaInfo turns into the account info for the registration
                                ' call.
                                ColumnaCuentaMayor = (New CLS_GenericSQLInterfaseDAO).GetCuentaMayor(IdCuentaMayor, bk.Name)

                                Dim udo2 As New eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL
                                udo2.HelperDataTable = udo2.GetCuentasContablesExt(Configuracion.PadreInd, String.Empty)
                                ' The filter keeps rows of dbChar whose MSCH# equals the document
                                ' number, e.g. Num_Doc 1009 gives "MSCH# = 1009".
                                Dim MDIParentTmp As New eBook.BusinessLayer.CLS_BookDataset(dbChar, String.Format("MSCH# = {0}", Num_Doc))
                                udo2.AltaCuenta_Automatica(MDIParentTmp, udo2.GetCuentaInfo(ColumnaCuentaMayor), Num_Doc, NumCuenta, ParteVariable, IdTipoCuenta, Deudora)

                            End If
                        End If
                        ' Reached whenever the header exists, including when PadreInd was already
                        ' filled and nothing was created.
                        Result = True

                    End If ' Existe el doc

                End If

            Catch ex As Exception
                ' No throwing point comes after Result is set to True, so an error always returns
                ' False after the message.
                MessageBox.Show("Error al tratar de crear cuentas contables " & ex.Message)
            End Try

            Return Result


        End Function


    End Class

End Namespace
