' Business-layer wrapper over CLS_OperacionDAO that decides whether an operation record is
' inserted, updated or left alone, and forwards lookups and field updates to the DAO. Both Save
' overloads first call a private ExisteOperacion, which copies Id, BookId, IsGenerated and
' IsCancelled from a matching stored record into the caller's OperacionInfo, so the following
' Update acts on that Id. The connection string lives only in the DAO; several Get methods replace
' the DAO with a new one that inherits it, and the other methods use whichever instance is
' current. A second group of methods uses CoreFoundation.eBook classes to load a book and its
' template, adjust template fields, or delete a book document, rethrowing failures with a prefixed
' message.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core
Imports LORVAVEX.MINETRA.Satelites.NorlaVik.DataLayer
Imports LORVAVEX.MINETRA.Satelites.NorlaVik.EntityObjects

Namespace Global.LORVAVEX.MINETRA.Satelites.NorlaVik.BusinessLayer
    Public Class CLS_OperacionBAL


#Region " Variables privadas "
        ''' <summary>
        ''' Single DAO behind every call; GetOperacion, GetOperacionByComprobante,
        ''' GetOperacionByComprobantePago and GetLastOperacion swap in a fresh instance, so later
        ''' calls go to that newest instance.
        ''' </summary>
        Protected m_OperacionDAO As CLS_OperacionDAO
#End Region

#Region " Propiedades (Publicas y Privadas) "
        ''' <summary>
        ''' No backing field: the value is stored only on the current DAO, so it must be set after
        ''' construction and before any data call.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return m_OperacionDAO.ConnectionString
            End Get
            Set(ByVal Value As String)
                m_OperacionDAO.ConnectionString = Value
            End Set
        End Property

        ''' <summary>
        ''' Field initializers run when an instance is built, so the default is the working
        ''' directory at construction time, not at the moment of use.
        ''' </summary>
        Private m_TempPath As String = Environment.CurrentDirectory
        Public Property TempPath() As String
            Get
                Return m_TempPath
            End Get
            Set(ByVal value As String)
                m_TempPath = value
            End Set
        End Property
#End Region

#Region " Constructor(es) y Destructor "
        Public Sub New()
            ' Created eagerly because the ConnectionString property reads and writes through this
            ' instance and would fail on Nothing.
            Me.m_OperacionDAO = New CLS_OperacionDAO
        End Sub
#End Region

#Region " Métodos Operacio (Públicos y Privados)"
        ''' <summary>
        ''' Returns the DAO result for Insert or Update, or the existing Id when the stored record
        ''' is already generated. Example: a stored non-cancelled match with Id 42 and IsGenerated
        ''' True returns 42 without writing; a cancelled match counts as absent, so a new row is
        ''' inserted.
        ''' </summary>
        Public Overridable Function Save(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Integer
            Try ' Intenta ejecutar el procedimiento y captura los errores lanzados en el bloque SQL
                ' Determino que operación de persistencia debo realizar
                If Not ExisteOperacion(SerieInfo, OperacionInfo) Then
                    Return m_OperacionDAO.Insert(SerieInfo, OperacionInfo)
                Else ' Ya existe
                    ' IsGenerated here is the stored record's flag copied in by ExisteOperacion,
                    ' not the caller's original value.
                    If OperacionInfo.IsGenerated = False Then
                        Return m_OperacionDAO.Update(OperacionInfo)
                    Else
                        Return OperacionInfo.Id
                    End If

                End If

            Catch ex As Exception   ' Captura un posible error
                Throw ex    ' Propaga el error original
            End Try
        End Function

        Public Overridable Function ActualizarUUID(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Integer
            Try ' Intenta ejecutar el procedimiento y captura los errores lanzados en el bloque SQL

                ' The operation takes the series' BookId so UpdateUUID works on the book that
                ' series belongs to, whatever BookId the caller had set.
                OperacionInfo.BookId = SerieInfo.BookId
                Return m_OperacionDAO.UpdateUUID(OperacionInfo)

            Catch ex As Exception   ' Captura un posible error
                Throw ex    ' Propaga el error original
            End Try
        End Function

        ''' <summary>
        ''' Overload without a series: existence is checked by TipoComprobante, and any found record
        ''' is updated regardless of its generated or cancelled state.
        ''' </summary>
        Public Overridable Function Save(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
            Try ' Intenta ejecutar el procedimiento y captura los errores lanzados en el bloque SQL
                ' Determino que operación de persistencia debo realizar
                If Not ExisteOperacion(OperacionInfo) Then
                    Return m_OperacionDAO.Insert(OperacionInfo)
                Else ' Ya existe
                    Return m_OperacionDAO.Update(OperacionInfo)
                End If

            Catch ex As Exception   ' Captura un posible error
                Throw ex    ' Propaga el error original
            End Try
        End Function
        Public Overridable Function UpdateOperacionComprobante(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
            Try

                Return m_OperacionDAO.UpdateOperacionComprobante(OperacionInfo)

            Catch ex As Exception   ' Captura un posible error
                Throw ex    ' Propaga el error original
            End Try
        End Function
        Public Function SavePDFFile(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
            Try
                Return m_OperacionDAO.UpdatePDFFile(OperacionInfo)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        Public Function GetOperacion(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionId As Integer) As CLS_OperacionInfo
            Try
                ' The right-hand side is evaluated before assignment, so ConnectionString reads
                ' the old DAO and the new instance inherits the same connection string.
                Me.m_OperacionDAO = New CLS_OperacionDAO With {.ConnectionString = ConnectionString}
                Dim OperacionInfo As New CLS_OperacionInfo
                ' The lookup key travels inside a new entity; the object returned by the DAO
                ' replaces it.
                OperacionInfo.Id = OperacionId
                OperacionInfo = Me.m_OperacionDAO.GetOperacion(SerieInfo, OperacionInfo)

                Return OperacionInfo
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        Public Function GetOperacionByComprobante(ByVal SerieInfo As CLS_SerieInfo, ByVal OperationBookId As Integer, ByVal OperationId As Integer) As CLS_OperacionInfo
            Try
                Me.m_OperacionDAO = New CLS_OperacionDAO With {.ConnectionString = ConnectionString}

                Dim OperacionInfo As New CLS_OperacionInfo
                OperacionInfo.Id = OperationId
                ' The Id round-trips through the entity before being passed as a plain value
                ' together with the book id.
                OperacionInfo = Me.m_OperacionDAO.GetOperacionByComprobante(SerieInfo, OperationBookId, OperacionInfo.Id)

                Return OperacionInfo
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function GetOperacionByComprobantePago(ByVal Num_Doc As String, Optional ByVal ConnString As String = "") As CLS_OperacionInfo
            Try
                Me.m_OperacionDAO = New CLS_OperacionDAO With {.ConnectionString = Me.ConnectionString}

                Dim OperacionInfo As New CLS_OperacionInfo
                ' CInt makes a non-numeric Num_Doc throw here, before the DAO lookup runs.
                OperacionInfo.Id = CInt(Num_Doc)
                ' ConnString defaults to an empty string and is forwarded unchanged; the DAO
                ' itself was already given this object's connection string.
                OperacionInfo = Me.m_OperacionDAO.GetOperacionByComprobantePago(Num_Doc, ConnString)

                Return OperacionInfo
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function GetLastOperacion(ByVal serie As String) As Integer
            Try
                Me.m_OperacionDAO = New CLS_OperacionDAO With {.ConnectionString = ConnectionString}
                ' Returns the DAO's integer for the given series name.
                Return Me.m_OperacionDAO.GetLastOperacion(serie)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Treats a match by control number as existing only when it is not cancelled. On a hit it
        ''' copies the stored identity and flags into OperacionInfo; on a miss or cancelled match it
        ''' forces Id to 0 so an insert follows, while still carrying over the cancelled flag.
        ''' </summary>
        Private Function ExisteOperacion(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Boolean
            Try
                Dim TheOpInfo As CLS_OperacionInfo = Me.m_OperacionDAO.GetOperacionByNumeroControl(SerieInfo, OperacionInfo)
                If (Not (TheOpInfo) Is Nothing AndAlso TheOpInfo.IsCancelled = False) Then
                    OperacionInfo.Id = TheOpInfo.Id
                    OperacionInfo.BookId = TheOpInfo.BookId
                    OperacionInfo.IsGenerated = TheOpInfo.IsGenerated
                    OperacionInfo.IsCancelled = TheOpInfo.IsCancelled
                    Return True
                Else
                    OperacionInfo.Id = 0
                    If (Not (TheOpInfo) Is Nothing) Then
                        OperacionInfo.IsCancelled = TheOpInfo.IsCancelled
                    End If
                    Return False
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Private Function ExisteOperacion(ByVal OperacionInfo As CLS_OperacionInfo) As Boolean
            Try
                ' The comprobante type is passed as the first argument of the DAO lookup,
                ' alongside the entity.
                Dim TheOpInfo As CLS_OperacionInfo = Me.m_OperacionDAO.GetOperacion(OperacionInfo.TipoComprobante, OperacionInfo)
                ' Unlike the series overload, a cancelled stored record still counts as existing
                ' here.
                If (Not (TheOpInfo) Is Nothing) Then
                    OperacionInfo.Id = TheOpInfo.Id
                    OperacionInfo.BookId = TheOpInfo.BookId
                    OperacionInfo.IsGenerated = TheOpInfo.IsGenerated
                    OperacionInfo.IsCancelled = TheOpInfo.IsCancelled
                    Return True
                Else
                    OperacionInfo.Id = 0
                    If (Not (TheOpInfo) Is Nothing) Then
                        OperacionInfo.IsCancelled = TheOpInfo.IsCancelled
                    End If
                    Return False
                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function UpdateStatusGenerado(ByVal OperacionInfo As CLS_OperacionInfo) As Boolean
            ' The DAO's integer result is reduced to True for any non-zero value.
            Return ((Me.m_OperacionDAO.UpdateStatusGenerado(OperacionInfo, "") <> 0))
        End Function

        Public Function UpdateFolioPolizaCXC(ByVal OperacionInfo As CLS_OperacionInfo, ByVal EsCancelacion As Boolean) As Boolean
            ' EsCancelacion is forwarded unchanged; any non-zero DAO result becomes True.
            Return ((Me.m_OperacionDAO.UpdateFolioPolizaCXC(OperacionInfo, EsCancelacion) <> 0))
        End Function
        ''' <summary>
        ''' Returns Nothing when the book's template has Id 0; a BookId of 0 or less throws and is
        ''' rewrapped by the Catch below.
        ''' </summary>
        Public Function GetConfigurationIvaEnDetalle(ByVal BookId As Integer) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Dim m_BkStructure As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = Nothing
            Try
                If BookId > 0 Then
                    Dim theBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                    Dim theBookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = theBook.GetBook(BookId)
                    Dim theTemplate As New CoreFoundation.eBook.BusinessLayer.CLS_Template(theBookInfo.TemplateId)
                    If theTemplate.Id > 0 Then
                        With theTemplate.Fields
                            ' Both fields are looked up in section "D"; if GetField returns
                            ' Nothing, the property assignments fail and surface through the
                            ' wrapped exception.
                            Dim fldPorcDstoDet As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = .GetField("PorcDstoDet", "D"c)
                            With fldPorcDstoDet
                                ' Discount percent becomes visible, optional and editable at tab
                                ' position 56.
                                .DefaultValue = 0
                                .Hide = False
                                .isMandatory = False
                                .Read_Only = False
                                .TabIndex = 56
                            End With
                            ' The same variable is reused for the tax amount field, which becomes
                            ' mandatory but read-only at tab position 64.
                            fldPorcDstoDet = .GetField("CantIVADet", "D"c)
                            With fldPorcDstoDet
                                .DefaultValue = 0
                                .Hide = False
                                .isMandatory = True
                                .Read_Only = True
                                .TabIndex = 64
                            End With
                        End With
                        ' The adjusted template object is handed to the structure; nothing in this
                        ' method calls Save on the fields.
                        m_BkStructure = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure("eFacturas", theBookInfo, "", theTemplate)

                    End If
                Else
                    Throw New Exception("No encontré el book especificado.")
                End If

            Catch ex As Exception
                ' Every failure, including the explicit BookId check, is printed to the console
                ' and rethrown as a new Exception whose message begins with the method name.
                Dim msg As String = String.Format("CLS_OperacionBAL.GetConfigurationIvaEnDetalle: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

            Return m_BkStructure
        End Function

        Public Function GetConfigurationAddendaDalvolio(ByVal BookId As Integer) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Dim m_BkStructure As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = Nothing
            Try
                If BookId > 0 Then
                    Dim theBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                    Dim theBookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = theBook.GetBook(BookId)
                    Dim theTemplate As New CoreFoundation.eBook.BusinessLayer.CLS_Template(theBookInfo.TemplateId)
                    If theTemplate.Id > 0 Then
                        With theTemplate.Fields
                            Dim fldPorcDstoDet As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = .GetField("PorcDstoDet", "D"c)
                            ' A missing field is replaced by a blank CLS_Template_Fields so the Id
                            ' check below can add it.
                            If fldPorcDstoDet Is Nothing Then
                                fldPorcDstoDet = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                            End If
                            With fldPorcDstoDet
                            End With
                            ' Id 0 marks a field that the template does not already hold, so only
                            ' that one is added to the Fields collection.
                            If fldPorcDstoDet.Id = 0 Then
                                .Add(fldPorcDstoDet)
                            End If
                        End With
                        ' Built the same way as in GetConfigurationIvaEnDetalle, from the book
                        ' info and the possibly extended template.
                        m_BkStructure = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure("eFacturas", theBookInfo, "", theTemplate)

                    End If
                Else
                    Throw New Exception("No encontré el book especificado.")
                End If

            Catch ex As Exception
                Dim msg As String = String.Format("CLS_OperacionBAL.GetConfigurationAddendaDalvolio: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

            Return m_BkStructure
        End Function

        ''' <summary>
        ''' Returns True only when the document delete completes; otherwise the error is rethrown
        ''' with a prefixed message, so callers never see False.
        ''' </summary>
        Public Function Delete(ByVal BookId As Integer, ByVal DocumentNumber As Integer) As Boolean
            Try
                Dim theBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                Dim theBookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = theBook.GetBook(BookId)
                ' The document object is bound to the loaded book before its number is set, so the
                ' delete targets that book's document.
                Dim theDoc As New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(theBookInfo)
                theDoc.SetNumDocto(DocumentNumber)
                theDoc.Delete()
                Return True

            Catch ex As Exception
                Dim msg As String = String.Format("CLS_OperacionDAO.Delete: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
        ''' <summary>
        ''' This and the following pass-through methods reuse the current DAO instead of creating a
        ''' new one.
        ''' </summary>
        Public Function GetOperacionByNumeroControl(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As CLS_OperacionInfo
            Return Me.m_OperacionDAO.GetOperacionByNumeroControl(SerieInfo, OperacionInfo)
        End Function
        Public Function GetOperacionPolizaCXCByUUID(ByVal SerieInfo As CLS_SerieInfo, ByVal UUID As String) As CLS_OperacionInfo
            Return Me.m_OperacionDAO.GetOperacionPolizaCXCByUUID(SerieInfo, UUID)
        End Function
        Public Function GetOperacionByFolioNumber(ByVal SerieInfo As CLS_SerieInfo, ByVal FolioNumber As String) As String
            ' The DAO method is called as getOperacionByFolioNumber and its String result is
            ' returned unchanged.
            Return Me.m_OperacionDAO.getOperacionByFolioNumber(SerieInfo, FolioNumber)
        End Function
        Public Function GetOperacionPolizaCXCByFolioNumber(ByVal SerieInfo As CLS_SerieInfo, ByVal FolioNumber As String) As CLS_OperacionInfo
            Return Me.m_OperacionDAO.GetOperacionPolizaCXCByFolioNumber(SerieInfo, FolioNumber)
        End Function
        Public Function UpdatePrepagoTEMP(SerieInfo As CLS_SerieInfo, ComprobanteInfo As CLS_ComprobanteInfo) As Integer
            ' Forwards the series and comprobante to the DAO and returns its integer result.
            Return Me.m_OperacionDAO.UpdatePrepagoTEMP(SerieInfo, ComprobanteInfo)
        End Function
        Public Function AlterObservacionesPagos() As Integer
            ' Takes no input and returns the DAO's integer result directly.
            Return Me.m_OperacionDAO.AlterObservacionesPagos()
        End Function
        Public Function UpdatePedidoPreFactura(ByVal OperacionId As Integer, ByVal SerieName As String, ByVal Pedido As Integer) As Integer
            ' Forwards the operation id, series name and order number unchanged.
            Return Me.m_OperacionDAO.UpdatePedidoPreFactura(OperacionId, SerieName, Pedido)
        End Function

        ''' <summary>
        ''' Asigna la ayuda de estatus de cobranza al campo StatusSemaforo del book y lo oculta
        ''' </summary>
        ''' <param name="bookName">Nombre del book</param>
        Public Sub cxcCampo_StatusSemaforo(ByVal bookName As String)
            ' The book is looked up by name, and this lookup runs outside the Try block.
            Dim theBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim theBookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = theBook.GetBook(bookName)

            Dim campo As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Dim TabEst As Integer = 0
            Dim hlp As New CoreFoundation.eBook.BusinessLayer.CLS_HELP
            Dim tabe As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
            tabe.Description = "AYUDA-StatusCobranza"
            ' Only the first help-table entry with this description is used; when none is found
            ' TabEst stays 0 and the method does nothing.
            Dim lis As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) = hlp.FindBy(tabe)
            If lis IsNot Nothing AndAlso lis.Count > 0 Then
                TabEst = lis.Item(0).Id
            End If

            Try
                If TabEst > 0 Then
                    ' The search key is the field name, header section "E" and the book's
                    ' template.
                    campo.FieldName = "StatusSemaforo"
                    campo.SectionType = "E"c
                    campo.TemplateId = theBookInfo.TemplateId
                    Dim lista As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(campo)
                    If lista IsNot Nothing AndAlso lista.Count > 0 Then
                        ' Only the first matching field is changed and saved; if the template has
                        ' no such field, nothing is written.
                        campo = lista.Item(0)
                        campo.HelpId = TabEst
                        campo.Hide = True
                        campo.Save()
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

#End Region

    End Class
End Namespace
