' Business layer for employee end-user records. Most lookups and saves go straight to one DAL
' instance, whose connection string is set through ConnectionString. Failures are written to the
' console and rethrown as a new Exception with a message prefix. The class also builds the book's
' field layout and structure: employee number and email come first, then the general end-user
' fields. It makes sure the welcome email template and the help table exist, and
' VerifyHelpinFields calls GetOrCreateHelp before linking that help to the book's contact field.
' Both SendWelcomeEmail overloads read the template through ConnectionString, so it must be set
' first, and they send nothing when VerifyWelcomeUserEmailTemplate has not created the template.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks.CLS_EndUserEmployeeDAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks


Namespace eBook.BusinessLayer.DefaultBooks
Public Class CLS_EndUserEmployeeBAL
	Inherits CLS_BaseDefaultBook

#Region " Class Members Declarations "
	''' <summary>
	''' The same value is the book name, the header table name and the template description, and it
	''' is the key GetOrCreateHelp and VerifyHelpinFields use to look the book up, so all of these
	''' must agree.
	''' </summary>
	Public Const BookName As String = "eEmployeeUser"
	''' <summary>
	''' Key under which VerifyWelcomeUserEmailTemplate stores the welcome template and under which
	''' both SendWelcomeEmail overloads fetch it.
	''' </summary>
	Protected Const WelcomeEmailTemplateName As String = "Lanlavio_WelcomeUser"
	''' <summary>
	''' The single DAL that every instance lookup and save delegates to; it also holds the
	''' connection string.
	''' </summary>
	Dim _eEmployeeUserDAL As New CLS_EndUserEmployeeDAL
	''' <summary>
	''' Stamped onto the template built by GetEndUserEmployeeBookStructure.
	''' </summary>
	Public Const TemplateVersion as String = "4.2.0.2"
#End Region

	Public Sub New()
		_eEmployeeUserDAL = New CLS_EndUserEmployeeDAL
	End Sub


#Region " Properties "

	''' <summary>
	''' Kept only in the DAL and read back from it; the email methods copy it into a new
	''' CLS_EmailTemplate on every call.
	''' </summary>
	Public Property ConnectionString() As String
		Set(ByVal value As String)
			_eEmployeeUserDAL.ConnectionString = value
		End Set
		Get
			Return _eEmployeeUserDAL.ConnectionString
		End Get
	End Property

#End Region


#Region " Class Methods "


	Public Function GetContactInfo(ByVal Id As Integer) As CLS_EmployeeUserInfo
		Return _eEmployeeUserDAL.GetContactInfo(Id)
	End Function

	Public Function GetContactInfo(ByVal UserName As String) As CLS_EmployeeUserInfo
		Return _eEmployeeUserDAL.GetContactInfo(UserName)
	End Function

	''' <summary>
	''' Search by example: only NumEmpleado is set on the probe, so any record with that number
	''' matches. When several match, the first in DAL order is returned; when none match or the DAL
	''' returns Nothing, the result is Nothing.
	''' </summary>
	Public Function GetContactInfoByNumEmpleado(ByVal NumEmpleado As String) As CLS_EmployeeUserInfo
		Dim _Usr As New CLS_EmployeeUserInfo
		_Usr.NumEmpleado = NumEmpleado
		Dim employees As List(Of CLS_EmployeeUserInfo) = _eEmployeeUserDAL.FindBy(_Usr)
		If employees IsNot Nothing AndAlso employees.Count > 0 Then
			Return employees(0)
		End If
		Return Nothing
	End Function

	Public Function GetContactsList() As List(Of CLS_EmployeeUserInfo)
		Return _eEmployeeUserDAL.GetContactsList()
	End Function

	Public Function GetContactInfo(ByVal UserName As String, ByVal Password As String) As CLS_EmployeeUserInfo
		Return _eEmployeeUserDAL.GetContactInfo(UserName, Password)
	End Function

	Public Function GetContactInfoByClaveSupplier(ByVal ClaveSupplier As Integer) As CLS_EmployeeUserInfo
		Return _eEmployeeUserDAL.GetContactInfoByClaveSupplier(ClaveSupplier)
	End Function

	Public Function GetSimpleHelpTable(ByVal DirectoryCode As String, ByVal BookId As Integer) As DataTable
		Return _eEmployeeUserDAL.GetSimpleHelpTable(DirectoryCode, BookId)
	End Function

	''' <summary>
	''' An Id of 0 marks a new record and goes to Insert; any other Id goes to Update, and the DAL's
	''' result is returned. The NO_ENTITY exception for a Nothing contact is thrown inside the Try,
	''' so it is caught and rewrapped with DAL_CONNECTION_ERROR like any DAL failure.
	''' </summary>
	Public Function Save(ByVal Contact As CLS_EmployeeUserInfo) As Integer
		Try
			If Contact IsNot Nothing Then
				If Contact.Id = 0 Then
					Return _eEmployeeUserDAL.Insert(Contact)
				Else
					Return _eEmployeeUserDAL.Update(Contact)
				End If
			Else
				Throw New Exception(NO_ENTITY)
			End If
		Catch ex As Exception
			Dim ErrMesg = String.Format(DAL_CONNECTION_ERROR, ex.Message)
			Console.WriteLine(ErrMesg)
			Throw New Exception(ErrMesg)
		End Try
	End Function

	''' <summary>
	''' Fields are checked in order Email, Name, Password, UserName, and the first empty one throws.
	''' The method returns True or throws, never False. Any failure, including one from a Nothing
	''' contact, is rethrown with the NO_CONTACT_VALID_SETUP prefix.
	''' </summary>
	Public Function UserConfigurationIsValid(ByVal Contact As CLS_EmployeeUserInfo) As Boolean
		Try
			With Contact
				If String.IsNullOrEmpty(Contact.Email) Then
					Throw New Exception(NO_CONTACT_EMAIL)
				ElseIf String.IsNullOrEmpty(.Name) Then
					Throw New Exception(NO_CONTACT_NAME)
				ElseIf String.IsNullOrEmpty(.Password) Then
					Throw New Exception(NO_CONTACT_PASSWORD)
				ElseIf String.IsNullOrEmpty(.UserName) Then
					Throw New Exception(NO_CONTACT_USERNAME)
				End If
				Return True
			End With
		Catch ex As Exception
			Dim ErrMesg = NO_CONTACT_VALID_SETUP + ex.Message
			Console.WriteLine(ErrMesg)
			Throw New Exception(ErrMesg)
		End Try
	End Function

	''' <summary>
	''' Mail goes out only when the contact has an email and the template exists. If either is
	''' missing, the method returns without sending and without an error. Only a Nothing contact
	''' throws, wrapped with DEFAULT_EMAIL_ERROR.
	''' </summary>
	Public Overridable Sub SendWelcomeEmail(ByVal Contact As CLS_EmployeeUserInfo)
		Try
			If Not Contact Is Nothing Then
				With Contact
					If Not String.IsNullOrEmpty(.Email) Then
						Dim EmailTemplateBAL As New CLS_EmailTemplate
						EmailTemplateBAL.ConnectionString = (ConnectionString)
						Dim EmailTemplate As CLS_EmailTemplateInfo = EmailTemplateBAL.GetEmailTemplate(WelcomeEmailTemplateName)
						If Not EmailTemplate Is Nothing Then
							' Each Replace rewrites every occurrence of one placeholder in the
							' fetched template's body, so the contact's data, including the
							' password as stored on the entity, ends up in the mail text; ClientId
							' is converted with CStr.
							EmailTemplate.Body = Replace(EmailTemplate.Body, BOOK_NUMBER, CStr(.ClientId))
							EmailTemplate.Body = Replace(EmailTemplate.Body, BOOK_FAX, .Fax)
							EmailTemplate.Body = Replace(EmailTemplate.Body, BOOK_NAME, .Name)
							EmailTemplate.Body = Replace(EmailTemplate.Body, BOOK_PASSWORD, .Password)
							EmailTemplate.Body = Replace(EmailTemplate.Body, BOOK_TELEPHONE, .Telephone)
							EmailTemplate.Body = Replace(EmailTemplate.Body, BOOK_USERNAME, .UserName)
							EmailTemplate.Body = Replace(EmailTemplate.Body, BOOK_EMAIL, .Email)

							Dim Receivers As New List(Of String)
							Receivers.Add(.Email)
							EmailTemplateBAL.SendEmail(EmailTemplate, Receivers)
						End If
					End If
				End With
			Else
				Throw New Exception(NO_ENTITY)
			End If
		Catch ex As Exception
			Dim ErrMesg = DEFAULT_EMAIL_ERROR + ex.Message
			Console.WriteLine(ErrMesg)
			Throw New Exception(ErrMesg)
		End Try
	End Sub

	''' <summary>
	''' Same as the one-argument overload except that GeneralConfig is passed on to SendEmail; keep
	''' the placeholder list of both overloads in step.
	''' </summary>
	Public Overridable Sub SendWelcomeEmail(ByVal Contact As CLS_EmployeeUserInfo, ByVal GeneralConfig As LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo)
		Try
			If Not Contact Is Nothing Then
				With Contact
					If Not String.IsNullOrEmpty(.Email) Then
						Dim EmailTemplateBAL As New CLS_EmailTemplate
						EmailTemplateBAL.ConnectionString = (ConnectionString)
						Dim EmailTemplate As CLS_EmailTemplateInfo = EmailTemplateBAL.GetEmailTemplate(WelcomeEmailTemplateName)
						If Not EmailTemplate Is Nothing Then
							' Same substitution sequence as the other overload, one placeholder
							' per line.
							EmailTemplate.Body = Replace(EmailTemplate.Body, BOOK_NUMBER, CStr(.ClientId))
							EmailTemplate.Body = Replace(EmailTemplate.Body, BOOK_FAX, .Fax)
							EmailTemplate.Body = Replace(EmailTemplate.Body, BOOK_NAME, .Name)
							EmailTemplate.Body = Replace(EmailTemplate.Body, BOOK_PASSWORD, .Password)
							EmailTemplate.Body = Replace(EmailTemplate.Body, BOOK_TELEPHONE, .Telephone)
							EmailTemplate.Body = Replace(EmailTemplate.Body, BOOK_USERNAME, .UserName)
							EmailTemplate.Body = Replace(EmailTemplate.Body, BOOK_EMAIL, .Email)

							Dim Receivers As New List(Of String)
							Receivers.Add(.Email)
							EmailTemplateBAL.SendEmail(EmailTemplate, Receivers, GeneralConfig)
						End If
					End If
				End With
			Else
				Throw New Exception(NO_ENTITY)
			End If
		Catch ex As Exception
			Dim ErrMesg = DEFAULT_EMAIL_ERROR + ex.Message
			Console.WriteLine(ErrMesg)
			Throw New Exception(ErrMesg)
		End Try
	End Sub

	''' <summary>
	''' Retrieves Contact info given the contact Id and the Book Id
	''' </summary>
	''' <param name="ContactId"></param>
	''' <param name="BookId">Optional. After reviewing the system FR, the Contactus will be shared between all the needed books(1521)</param>
	''' <returns>Cls_ContactInfo</returns>
	''' <remarks></remarks>
	Public Function GetContactInfo(ByVal ContactId As Integer, ByVal BookId As Integer) As CLS_EmployeeUserInfo
		' Both ids are passed to the DAL unchanged.
		Return _eEmployeeUserDAL.GetContactInfo(ContactId, BookId)
	End Function


	''' <summary>
	''' Contains the book information, its templates, tabs and fields information
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function EndUserEmployeeFieldCollection() As CLS_Template_Field_Collection
		' Shared, and builds a new collection on each call. Employee number comes first (tab 0, Y
		' 0), then email (tab 16, Y 120), both in section "E". After them, every field from
		' EndUser.EndUserFieldCollection is appended in its own order.
		Try
			Dim _ModuleField As New CLS_Template_Field_Collection
			Dim _Field As New CLS_Template_Fields
			'NO. EMPLEADO ( #GUID)
			_Field = New CLS_Template_Fields
			_Field.BaseField = 0
			_Field.Coord_X = 0
			_Field.Coord_Y = 0
			' Employee number is a mandatory character field of length 20, checked by the
			' BOOK_ONLY_UNDERCORE special validation.
			_Field.Description = NO_EMPLEADO
			_Field.FieldName = NO_EMPLEADO
			_Field.FieldType = BOOK_CHAR
			_Field.isMandatory = True
			_Field.Length = 20
			_Field.Letter = String.Empty
			_Field.Read_Only = False
			_Field.SectionType = "E"c
			_Field.SpecialValidation = BOOK_ONLY_UNDERCORE
			_Field.TabIndex = 0
			_Field.Width = 112
			_Field.Hide = False
			'Se pasa el numero de empleado a la tabla del enduser
			_ModuleField.Add(_Field)
			'Correo Electronico
			_Field = New CLS_Template_Fields
			_Field.BaseField = 0
			_Field.Coord_X = 0
			_Field.Coord_Y = 120
			_Field.Description = BOOK_EMAIL
			_Field.Documentation = BOOK_EMAIL
			_Field.FieldName = BOOK_EMAIL
			_Field.FieldType = BOOK_CHAR
			_Field.isMandatory = True
			_Field.Length = 300
			_Field.Letter = String.Empty
			_Field.Read_Only = False
			_Field.SectionType = "E"c
			_Field.TabIndex = 16
			_Field.Width = 437
			_ModuleField.Add(_Field)

			'Se agregan todos los campos del end user
			For Each field As CLS_Template_Fields In EndUser.EndUserFieldCollection()
				_ModuleField.Add(field)
			Next

			Return _ModuleField
		Catch ex As Exception
			Dim FieldErrMesg As String = String.Format(BOOKSTRUCTURE_EXCEPTION_LOADING_FIELDS, ex.Message)
			Console.WriteLine(FieldErrMesg)
			Throw New Exception(FieldErrMesg)
		End Try
	End Function

	''' <summary>
	''' Assembles but does not save an active internal book. Its folio counters start at 1, its last
	''' user is the global session login, and its template is of type EndUserTable, uses the fields
	''' from EndUserEmployeeFieldCollection and is stamped with TemplateVersion. AssemblyName and
	''' the icon key go into the returned CLS_BookStructure.
	''' </summary>
	Public Function GetEndUserEmployeeBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
		Try
			Dim BookIcon As String = "enduserImg"

			Dim BookData As New CLS_BookInfo
			BookData.ActualFolio = 1
			BookData.InitialFolio = 1
			BookData.LastUser = LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login
			BookData.Name = BookName
			BookData.HeaderTableName = BookName

			' Set a brief description of what this new book template does
			BookData.Description = BOOK_PW_ENDUSER
			BookData.Status = CLS_BookInfo.eStatus.Active
			BookData.IsInternalBook = True

			Dim TemplateData As New CLS_Template
			TemplateData.Description = BookName
			TemplateData.Fields = EndUserEmployeeFieldCollection()
			TemplateData.Version = TemplateVersion
			TemplateData.TemplateType = CLS_TemplateInfo.eType.EndUserTable

			' Built from the values above; errors anywhere in the method share the field-loading
			' error message.
			Return New CLS_BookStructure(AssemblyName, BookData, BookIcon, TemplateData)
		Catch ex As Exception
			Dim ErrMesg = String.Format(BOOKSTRUCTURE_EXCEPTION_LOADING_FIELDS, ex.Message)
			Console.WriteLine(ErrMesg)
			Throw New Exception(ErrMesg)
		End Try
	End Function


	''' <summary>
	''' Same search by example as the lookups in this class, which set a single property on a new
	''' entity and pass it here.
	''' </summary>
	Public Function FindBy(ByVal User As CLS_EmployeeUserInfo) As List(Of CLS_EmployeeUserInfo)
		Return _eEmployeeUserDAL.FindBy(User)
	End Function
	Public Function GetSimpleHelpTable() As DataTable
		Return _eEmployeeUserDAL.GetSimpleHelpTable()
	End Function

	''' <summary>
	''' All three filters are passed to the DAL unchanged.
	''' </summary>
	Public Function GetReport(ByVal User As String, ByVal Name As String, ByVal Company As String) As DataTable
		Return _eEmployeeUserDAL.GetReport(User, Name, Company)
	End Function

#Region "New SharedContact Methods"

	''' <summary>
	''' Checks if the given username already is registered on the system
	''' </summary>
	''' <param name="UserName"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function UserExists(ByVal UserName As String) As Boolean
		' Returns True when at least one record has this username, and False when the DAL returns
		' Nothing or an empty list. An empty name throws BOOK_USER_OBLIGATORY, rewrapped with the
		' BOOK_ERROR prefix.
		Try
			If Not String.IsNullOrEmpty(UserName) Then
				Dim _Usr As New CLS_EmployeeUserInfo
				_Usr.UserName = UserName
				Dim contacts As List(Of CLS_EmployeeUserInfo) = _eEmployeeUserDAL.FindBy(_Usr)
				If Not contacts Is Nothing Then
					If contacts.Count > 0 Then
						Return True
					End If
				End If

			Else
				Throw New Exception(BOOK_USER_OBLIGATORY)
			End If
		Catch ex As Exception
			Dim ErrMesg = BOOK_ERROR + ex.Message
			Console.WriteLine(ErrMesg)
			Throw New Exception(ErrMesg)
		End Try
	End Function

	''' <summary>
	''' Checks if the given employee number already is registered on the system
	''' </summary>
	''' <param name="NumEmpleado"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function UserExistsByNumEmpleado(ByVal NumEmpleado As String) As Boolean
		' Same pattern as UserExists, keyed on NumEmpleado; it reuses the same
		' BOOK_USER_OBLIGATORY message for an empty number.
		Try
			If Not String.IsNullOrEmpty(NumEmpleado) Then
				Dim _Usr As New CLS_EmployeeUserInfo
				_Usr.NumEmpleado = NumEmpleado
				Dim employees As List(Of CLS_EmployeeUserInfo) = _eEmployeeUserDAL.FindBy(_Usr)
				If Not employees Is Nothing Then
					If employees.Count > 0 Then
						Return True
					End If
				End If

			Else
				Throw New Exception(BOOK_USER_OBLIGATORY)
			End If
		Catch ex As Exception
			Dim ErrMesg = BOOK_ERROR + ex.Message
			Console.WriteLine(ErrMesg)
			Throw New Exception(ErrMesg)
		End Try
	End Function

	''' <summary>
	''' Checks if the given email already exists on the system
	''' </summary>
	''' <param name="Email">Required.</param>
	''' <returns>TRUE if there is another user with the same email already registered. FALSE otherwise.</returns>
	''' <remarks></remarks>
	Public Function EmailExists(ByVal Email As String) As Boolean
		' Unlike the methods around it there is no Try here, so DAL errors and the
		' BOOK_USER_OBLIGATORY exception for an empty email reach the caller without the
		' BOOK_ERROR prefix.
		If Not String.IsNullOrEmpty(Email) Then

			Dim _Usr As New CLS_EmployeeUserInfo
			_Usr.Email = Email
			Dim contacts As List(Of CLS_EmployeeUserInfo) = _eEmployeeUserDAL.FindBy(_Usr)
			If Not contacts Is Nothing Then
				Return If(contacts.Count > 0, True, False)
			Else
				Return False
			End If
		Else
			Throw New Exception(BOOK_USER_OBLIGATORY)
		End If
	End Function

	''' <summary>
	''' Checks if the given userName is a valid username
	''' </summary>
	''' <param name="UserName">Required. </param>
	''' <returns>
	'''   <list>
	'''         <item>TRUE if the user is valid.</item>
	'''         <item>FALSE if the user is invalid.</item>
	'''       </list>
	''' </returns>
	''' <remarks></remarks>
	Public Function UserIsValid(ByVal UserName As String) As Boolean
		Try
			If Not String.IsNullOrEmpty(UserName) Then
				' Only lengths 7 to 14 pass: "abcdef" (6) returns False, while "abcdefg" (7) goes
				' on to the lookup. A name in range is then valid only if it is already stored, so
				' for such names the result matches UserExists.
				If UserName.Length <= 6 OrElse UserName.Length >= 15 Then Return False 'Esta validacion la tiene el web config, dejar de manera estatica o no meter al web config, analizarlo
				Dim _Usr As New CLS_EmployeeUserInfo
				_Usr.UserName = UserName
				Dim contacts As List(Of CLS_EmployeeUserInfo) = _eEmployeeUserDAL.FindBy(_Usr)
				If Not contacts Is Nothing Then
					If contacts.Count > 0 Then
						Return True
					End If
				End If

			Else
				Throw New Exception(BOOK_USER_OBLIGATORY)
			End If
		Catch ex As Exception
			Dim ErrMesg = BOOK_ERROR + ex.Message
			Console.WriteLine(ErrMesg)
			Throw New Exception(ErrMesg)
		End Try
	End Function

	''' <summary>
	''' Checks if the given user password is a valid one
	''' </summary>
	''' <param name="Password">Required. A PlainText password</param>
	''' <returns>
	'''   <list>
	'''         <item>TRUE if the user password is valid.</item>
	'''         <item>FALSE if the user password is invalid.</item>
	'''       </list>
	''' </returns>
	''' <remarks></remarks>
	Public Shared Function PasswordIsValid(ByVal Password As String) As Boolean
		Try
			If Not String.IsNullOrEmpty(Password) Then
				' Only lengths 9 to 14 pass: "12345678" (8) returns False, a 9-character password
				' returns True. There is no store lookup, which is why this method can be Shared.
				If Password.Length <= 8 OrElse Password.Length >= 15 Then Return False 'Esta validacion la tiene el web config, dejar de manera estatica o no meter al web config, analizarlo
				Return True
			Else
				Throw New Exception(BOOK_USER_OBLIGATORY)
			End If
		Catch ex As Exception
			Dim ErrMesg = String.Format(BOOK_PASSWORD_ERROR, ex.Message)
			Console.WriteLine(ErrMesg)
			Throw New Exception(ErrMesg)
		End Try
	End Function

	''' <summary>
	''' Creates on the datasource the base email template used.
	''' </summary>
	''' <remarks></remarks>
	Public Sub VerifyWelcomeUserEmailTemplate()
		' A template is created only when the lookup returns Nothing or an Id of 0 or less. An
		' existing template is never overwritten, so repeated calls keep any edits made to it.
		Try
			Dim EmailTemplateBAL As New CLS_EmailTemplate
			EmailTemplateBAL.ConnectionString = (ConnectionString)
			Dim EmailTemplate As CLS_EmailTemplateInfo = EmailTemplateBAL.GetEmailTemplate(WelcomeEmailTemplateName)
			If EmailTemplate Is Nothing OrElse EmailTemplate.Id <= 0 Then
				Dim NewEmailTemplate As New CLS_EmailTemplateInfo
				With NewEmailTemplate
					.Name = WelcomeEmailTemplateName
					.DisplayName = BOOK_WELCOME_EMAIL
					.EmailSender = BOOK_STD_SENDER
					.Subject = BOOK_STD_SUBJECT
					.Body = BOOK_STD_BODY
				End With
				EmailTemplateBAL.Save(NewEmailTemplate)
			End If
		Catch ex As Exception
			Dim ErrMesg = String.Format(BOOK_EMAILTEMPLATE_CREATION, ex.Message)
			Console.WriteLine(ErrMesg)
			Throw New Exception(ErrMesg)
		End Try
	End Sub

	''' <summary>
	''' Retrieves the Id of the help table of this book, creating it when it does not exist
	''' </summary>
	''' <returns>The Id of the help table</returns>
	''' <remarks></remarks>
	Public Shared Function GetOrCreateHelp() As Integer
		' When the book is not registered (BookId 0 or less), no branch returns, so the Integer
		' default 0 comes back. The help row is searched only by its description BOOK_STD_ENDUSER,
		' and the first match's Id is returned. Otherwise the same probe object, with its
		' description already set, is completed with a code formatted from BookId and inserted.
		Try
			Dim _ContBook As New CLS_Book
			Dim BookId As Integer = _ContBook.GetId(CLS_EndUserEmployeeBAL.BookName)
			Dim HeaderTableName As String = Functions.GetHeaderTableName(CLS_EndUserEmployeeBAL.BookName)
			If BookId > 0 Then
				Dim _HelpDal As New CLS_HELP
				Dim helpInfo As New CLS_TabEstInfo
				helpInfo.Description = BOOK_STD_ENDUSER
				Dim _TabEstList As List(Of CLS_TabEstInfo) = _HelpDal.FindBy(helpInfo)
				If _TabEstList Is Nothing OrElse _TabEstList.Count <= 0 Then
					helpInfo.Field1 = BOOK_DEFAULT_HELP_FIELD1
					helpInfo.Code = String.Format(BOOK_DEFAULT_HELP_CODE, BookId.ToString)
					helpInfo.Header1 = BOOK_STD_ENDUSER
					helpInfo.TableName = HeaderTableName
					Return _HelpDal.Insert(helpInfo)
				Else
					Return _TabEstList(0).Id
				End If
			End If
		Catch ex As Exception
			Dim ErrMesg = String.Format(BOOK_HELP_CREATEORGET_ERROR, ex.Message)
			Console.WriteLine(ErrMesg)
			Throw New Exception(ErrMesg)
		End Try
	End Function

	''' <summary>
	''' Exposes BookName to the base class.
	''' </summary>
	Public Overrides ReadOnly Property Book_Name As String
		Get
			Return BookName
		End Get
	End Property

	Public Overrides Sub VerifyHelpinFields()
		' GetOrCreateHelp runs first so the help row exists. The method then finds the
		' CONTACT_FIELD header field (section "E") on the book's template and sets its HelpId only
		' while it is 0, so a help already linked is never replaced. Failures are rethrown with
		' BOOK_FIELD_UPDATE.
		Try
			Dim ContactsHelpId As Integer = GetOrCreateHelp()
			'It should Update the fields so the FieldType is a Help, not a TextBox
			Dim _ContBook As New CLS_Book
			Dim _contBk As CLS_BookInfo = _ContBook.GetBook(CLS_EndUserEmployeeBAL.BookName)

			Dim _TmpFieldToFind As New CLS_Template_Fields
			_TmpFieldToFind.FieldName = CONTACT_FIELD
			_TmpFieldToFind.SectionType = "E"c
			_TmpFieldToFind.TemplateId = _contBk.TemplateId
			Dim _TmpFieldList As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(_TmpFieldToFind)
			If _TmpFieldList IsNot Nothing AndAlso _TmpFieldList.Count > 0 Then
				_TmpFieldToFind = _TmpFieldList(0)
				If _TmpFieldToFind.HelpId = 0 Then
					_TmpFieldToFind.HelpId = ContactsHelpId
					_TmpFieldToFind.Save()
				End If
			End If
		Catch ex As Exception
			Dim ErrMesg = String.Format(BOOK_FIELD_UPDATE, ex.Message)
			Console.WriteLine(ErrMesg)
			Throw New Exception(ErrMesg)
		End Try

	End Sub

#End Region

#End Region

End Class
End Namespace
