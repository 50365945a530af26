' Acts as the business layer for email templates, passing most calls straight to a
' CLS_MailTemplateDAO created in the constructor. Save picks insert or update from the record's
' Id. The rest of the class manages the eBook book that stores the templates: it checks whether
' the book exists through CLS_Book, creates it through MOD_Funciones.CreateBook and then has the
' DAO check its fields, and builds an in-memory description of the book and its six template
' fields. The connection string is stored only on the DAO, so set it after construction and before
' any book call, because each CLS_Book instance copies it from this class.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace BusinessLayer

    Public Class CLS_MailTemplateBAL
        ''' <summary>
        ''' Assigned once in the constructor and never replaced. Every data call and the connection
        ''' string go through this instance.
        ''' </summary>
        Private _DAO As CLS_MailTemplateDAO

        Public Const TemplateVersion As String = "3.6.6.8"
        ''' <summary>
        ''' There is no backing field here: reads and writes go to the DAO, so a value set on the
        ''' DAO elsewhere is also visible here.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return _DAO.ConnectionString
            End Get
            Set(value As String)
                _DAO.ConnectionString = value
            End Set
        End Property

        Public Sub New()
            _DAO = New CLS_MailTemplateDAO

        End Sub


        ''' <summary>
        ''' An Id of 0 marks a new record and returns the Id that Insert produces. Any other Id is
        ''' updated and returned unchanged. For example, Id 0 returns the value from Insert, while
        ''' Id 42 calls Update and returns 42.
        ''' </summary>
        Public Function Save(EmailTemplate As CLS_MailTemplateInfo) As Integer
            Try
                If EmailTemplate IsNot Nothing Then
                    If EmailTemplate.Id = 0 Then
                        Return _DAO.Insert(EmailTemplate)
                    Else
                        _DAO.Update(EmailTemplate)
                        Return EmailTemplate.Id
                    End If
                Else
                    ' This throw is caught by the handler below, so a null template also reaches
                    ' the caller with the wrapped message.
                    Throw New Exception("El objeto del registro es nulo.")
                End If
            Catch ex As Exception
                ' Any failure is written to the console and raised again as a new Exception. Only
                ' the original message is carried into it, after the Spanish prefix.
                Dim msg As String = String.Format("Ocurrió un problema al guardar la información del correo electrónico:{0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function

        Public Function GetMailTemplateByTipoComprobante(TipoInfo As CLS_TipoComprobanteInfo) As CLS_MailTemplateInfo
            Return _DAO.GetMailTemplateByTipoComprobante(TipoInfo)
        End Function

        Public Function GetMailTemplatesByOperationType(OperationType As String) As List(Of CLS_MailTemplateInfo)
            Return _DAO.GetMailTemplatesByOperationType(OperationType)
        End Function

        Public Function GetMailTemplates() As List(Of CLS_MailTemplateInfo)
            Return _DAO.GetMailTemplates()
        End Function

        Public Function UpdateReceptorEmail(Email As String) As Integer
            Return _DAO.UpdateReceptorEmail(Email)
        End Function
#Region "eBook Book"

        ''' <summary>
        ''' Verifica si ya existe el libro donde se guardará la plantilla con los textos predeterminados a utilizar en la gestión de envío de emails
        ''' </summary>
        Public Function CheckIfBookExists() As Boolean
            Dim str_bookname As String
            Try
                ' Starting at True makes the And below yield exactly the value that
                ' ChkifBookExists returns.
                Dim result As Boolean = True
                str_bookname = String.Format("{0}", CLS_MailTemplateDAO.BookName)
                With New CLS_Book() With {.ConnectionString = Me.ConnectionString}
                    ' A throwaway CLS_Book is given this class's connection string, so an unset
                    ' connection string reaches the existence check as is.
                    result = result And .ChkifBookExists(str_bookname)
                End With
                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Crea el libro Bd_Faktools para almacenar las estructuras de la plantillas que se utilizarán para la creación de los emails
        ''' </summary>
        Public Function CreateBook() As Integer
            Dim Result As Integer
            Dim str_bookname As String

            Try
                str_bookname = String.Format("{0}", CLS_MailTemplateDAO.BookName)
                ' The book is created only when it is absent. If it already exists, Result keeps
                ' its default of 0, and 0 is returned.
                If Not New CLS_Book() With {.ConnectionString = Me.ConnectionString}.ChkifBookExists(str_bookname) Then
                    Result = MOD_Funciones.CreateBook(str_bookname, "Plantillas para gestionar los mensajes de correo despachados por la aplicación.", True, False, 370, ConnectionString)
                    ' A positive result is treated as a successful creation. Only then does the
                    ' DAO check the book's fields, and that call's return value is discarded.
                    If Result > 0 Then
                        _DAO.CheckFields()
                    End If
                End If
                Return Result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function CheckFields() As Integer
            Try
                Dim str_bookname As String = String.Format("{0}", CLS_MailTemplateDAO.BookName)
                Dim mailDao As CLS_MailTemplateDAO = _DAO

                ' Returns the DAO's field-check result unchanged.
                Return mailDao.CheckFields()
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Shared and delegated straight to the DAO, so no instance or connection string of this
        ''' class is involved.
        ''' </summary>
        Public Shared Sub VerifyDefaultTemplatesCfg()
            CLS_MailTemplateDAO.VerifyDefaultTemplatesCfg()
        End Sub
        ''' <summary>
        ''' Builds the structure in memory only and touches no database. The assembly name is passed
        ''' unchanged to the CLS_BookStructure constructor.
        ''' </summary>
        Public Function GetEmailBookStructure(_AssemblyName As String) As CLS_BookStructure

            ' Passed as the third constructor argument of CLS_BookStructure exactly as written.
            Dim strLink As String = "MIMEPartDecoderPartCollectionPartEndHeaderEnumeratorMIMEPartDecoderPartCollectionPartEndHeaderEnumerator<?"
            Dim EmailBook As CLS_BookInfo
            Dim EmailTemplate As CLS_Template
            Dim EmailBookStructure As CLS_BookStructure
            Dim TemplateFields As CLS_Template_Field_Collection
            Dim TemplateField As CLS_Template_Fields

            Try

                '******Definicion de la estructura del libro******
                EmailBook = New CLS_BookInfo() With {.ActualFolio = 1, .InitialFolio = 1, .LastUser = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login, _
                                                     .Name = "Bd_Faktools", .Description = "Libro de plantillas y otros objetos del sistema de facturación Faktools", _
                                                     .Status = CLS_BookInfo.eStatus.Hidden, .IsInternalBook = True}

                ' Six fields, all mandatory, writable and in section "E". They are stacked at X=5,
                ' with Y stepping by 20 (5, 25, … 105) and TabIndex stepping by 5 (0 … 25), so a
                ' new field slots in at Y=125 and TabIndex 30.
                TemplateFields = New CLS_Template_Field_Collection
                TemplateField = New CLS_Template_Fields() With {.Coord_X = 5, .Coord_Y = 5, .Description = "Descripción del servidor SMTP que sera utilizado para realizar el envío de correo", .Documentation = "En este campo se especificará la descripción del servidor de correo electrónico SMTP que ha sido configurado en el servidor de correo de su empresa y que será utilizado para realizar el envío de los correos electrónicos por parte de la aplicación", .FieldName = "Host", .FieldType = "System.String", .isMandatory = True, .Length = 20, .Letter = "ABC", .Read_Only = False, .SectionType = "E", .TabIndex = 0, .Width = 112}
                TemplateFields.Add(TemplateField)
                TemplateField = New CLS_Template_Fields() With {.Coord_X = 5, .Coord_Y = 25, .Description = "Deberá incluirse aquí el Nombre Mostrado con el que se enviarán los correos electrónicos.	", .Documentation = "NombreMostrado", .FieldName = "NombreMostrado", .FieldType = "System.String", .isMandatory = True, .Length = 150, .Letter = String.Empty, .Read_Only = False, .SectionType = "E", .TabIndex = 5, .Width = 112}
                TemplateFields.Add(TemplateField)
                TemplateField = New CLS_Template_Fields() With {.Coord_X = 5, .Coord_Y = 45, .Description = "Dirección de correo electrónico del emisor donde los usuarios del sistema recibirán las notificaciones que son propias de la aplicación de facturación", .Documentation = "Correo electrónico que se usa para el envío de notificaciones en las operaciones con la aplicación", .FieldName = "CuentaCorreo", .FieldType = "System.String", .isMandatory = True, .Length = 100, .Letter = String.Empty, .Read_Only = False, .SectionType = "E", .TabIndex = 10, .Width = 112}
                TemplateFields.Add(TemplateField)
                TemplateField = New CLS_Template_Fields() With {.Coord_X = 5, .Coord_Y = 65, .Description = "usuario_correo", .Documentation = "usuario_correo", .FieldName = "usuario_correo", .FieldType = "System.String", .isMandatory = True, .Length = 150, .Letter = String.Empty, .Read_Only = False, .SectionType = "E", .TabIndex = 15, .Width = 112}
                TemplateFields.Add(TemplateField)
                TemplateField = New CLS_Template_Fields() With {.Coord_X = 5, .Coord_Y = 85, .Description = "Clave de la cuenta de correo para el envío de Notificaciones", .Documentation = "Clave_Correo", .FieldName = "Clave_Correo", .FieldType = "System.String", .isMandatory = True, .Length = 100, .Letter = String.Empty, .Read_Only = False, .SectionType = "E", .TabIndex = 20, .Width = 112}
                TemplateFields.Add(TemplateField)
                ' The message-body field allows 4000 characters, far more than the other fields,
                ' which allow 20 to 150.
                TemplateField = New CLS_Template_Fields() With {.Coord_X = 5, .Coord_Y = 105, .Description = "Texto predeterminado del cuerpo del email a enviar para la factura", .Documentation = "Cuerpo_Correo_Factura", .FieldName = "Cuerpo_Correo_Factura", .FieldType = "System.String", .isMandatory = True, .Length = 4000, .Letter = String.Empty, .Read_Only = False, .SectionType = "E", .TabIndex = 25, .Width = 112}
                TemplateFields.Add(TemplateField)

                ' The template description reuses the book name "Bd_Faktools" set above.
                EmailTemplate = New CLS_Template() With {.Description = EmailBook.Name, .Fields = TemplateFields}


                EmailBookStructure = New CLS_BookStructure(_AssemblyName _
                                                    , EmailBook _
                                                    , strLink _
                                                    , EmailTemplate)

            Catch ex As Exception
                ' The message is joined to the exception text with no separator. The original
                ' exception is not attached as the inner exception.
                Dim mensaje = "Error al descargar la estructura del libro Bd_Faktools" + ex.Message
                Console.WriteLine(mensaje)
                Throw New Exception(mensaje)
            End Try
            ' Reached only when the Try block finishes, so the returned structure is always the
            ' one built above.
            Return EmailBookStructure
        End Function
#End Region

    End Class


End Namespace
