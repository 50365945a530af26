' Holds the connection settings for a system, a pass and an Estuder database plus a license
' database, stores them in an XML document on disk, and builds SQL Server connection strings from
' them. A constructor only fixes the file path and resets fields through Initialize. Read then
' loads the file, or creates it from the current defaults, and ReadConfigurationNodes copies its
' values into fields; Save pushes the fields back through SaveNodes. The file is protected twice:
' each value with CLS_Encryption.Encrypt, then the whole XML text with AES256_Encrypt. Property
' setters keep the derived connection strings in step with the server, user and password fields,
' and VerifyConnectionToDatabases tests three of them.
Namespace BusinessLayer
    Public Class CLS_Config99
        ''' <summary>
        ''' Decrypted on every instantiation, because field initializers run before any constructor
        ''' body; CONN_STRING_BOOK is given the identical ciphertext, so both fields hold the same
        ''' value.
        ''' </summary>
        Public CONN_STRING_SIST As String = CLS_Encryption.AES256_Decrypt("SHZaWER1NGFNRXpXV3B5TmNJUXh5LGQ5egJJK9d4ADq4tOu/2OJN82/FYtjy4fg3hDc/fRx572lDjJhykD3vfmBnJ2EO9ysdcIaLf7c2XVCccTli4x7Fx901vrFJ8Emp78XR6exBvWBa25yh94r8vcgSg0C100HMroVAaQcWQ9lIT32c0q5I3VKYP/F6NymPkf5sblkbCErh53hMXlcUByJar0ZYvsDmHUSHU8OGYldpoyXscgdcNRTH0+IF0fKw+/V/gg==")
        Public CONN_STRING_PASS As String = String.Empty
        Public CONN_STRING_BOOK As String = CLS_Encryption.AES256_Decrypt("SHZaWER1NGFNRXpXV3B5TmNJUXh5LGQ5egJJK9d4ADq4tOu/2OJN82/FYtjy4fg3hDc/fRx572lDjJhykD3vfmBnJ2EO9ysdcIaLf7c2XVCccTli4x7Fx901vrFJ8Emp78XR6exBvWBa25yh94r8vcgSg0C100HMroVAaQcWQ9lIT32c0q5I3VKYP/F6NymPkf5sblkbCErh53hMXlcUByJar0ZYvsDmHUSHU8OGYldpoyXscgdcNRTH0+IF0fKw+/V/gg==")
        Public CONN_STRING_LICENSE As String = CLS_Encryption.AES256_Decrypt("i395xG3aB3dum50D1djh5KTc3C6Q8AdyH+5BN2eGaVB05LSE0QN+nmVwkFT1u5yUvMwuuWelzncA+j2LrkreJYTZo4Gqe8thiggRI3OijzzE14nkaExUSrMKKF0SjoRSD+NfxN83ltwG72PPBRSOLzDrTIUejfOnkLFMZ+s8Obv=")
        Public CONN_STRING_CFD As String = CLS_Encryption.AES256_Decrypt("2+MQwivP/6cZvTp/mkgbLPfSLKIs0glnLBiCS6qjtr2WNvsIOlkZixToooIar0rxZa6Dv8cTAHhTVW3SQ17Y1SZs9rFQnuyas0vmz2NUHuCdLm/KR7EOawnUWwyCyP+7uPtd1bw7tgcPIRK7DG59z8JBAjSZw6w518W6w00J+ZLL/CF4CPOdEMtuOsUwwuz4kaVsV5cWJzld668LP8Xt+4YE6V5vAtSefb3EBJQFVajmJfvUrself/3UL1gFHxua")
        ''' <summary>
        ''' Captured when the object is created, so a later change of the working directory does not
        ''' move it.
        ''' </summary>
        Public PATH_STRING As String = System.Environment.CurrentDirectory
        Public CLAVE_SISTEMA As String = String.Empty
        ''' <summary>
        ''' The single document that Read, Save, LoadXMLSchema and the node helpers all work on; it
        ''' stays empty until Read or LoadXMLSchema fills it.
        ''' </summary>
        Private _xmlConfig As New System.Xml.XmlDocument

        Public Sub New()
            ' Uses the process working directory, which can differ from the executable's folder
            ' used by the SystemName overload. No file is read here; callers must call Read to
            ' load values.
            _configFileName = System.Environment.CurrentDirectory & "\System.config"
            Me.Initialize()
        End Sub

        ''' <summary>
        ''' Constructor used to initialize different object from the dll
        ''' </summary>
        ''' <param name="SystemName">En quitar el app. por el SystemName en el configfilename</param>
        Public Sub New(ByVal SystemName As String)
            ' Application.StartupPath is the executable's folder, so SystemName "App" gives
            ' "<startup folder>\App.config".
            _configFileName = Application.StartupPath & "\" & SystemName & ".config"
            Me.Initialize()
        End Sub

        Public Sub New(ByVal SystemName As String, ByVal Path As String)
            ' The path is joined to the name with no separator added, so the value from
            ' Funciones.mod_path_ must end in one: "C:\Cfg\" and "App" give "C:\Cfg\App.config".
            Path = Funciones.mod_path_(Path)
            _configFileName = Path & SystemName & ".config"
            Me.Initialize()
        End Sub

        ''' <summary>
        ''' Server for the system database; it is also copied in as the pass and Estuder server when
        ''' theirs is blank (see SetConnectionStrings).
        ''' </summary>
        Dim _server As String

        Public Property Server() As String
            Get
                Return _server
            End Get
            Set(ByVal value As String)
                _server = value
                ' Each of the nine server, user and password setters rebuilds all three
                ' application connection strings, so the order in which they are set matters
                ' because of the fallback copying in SetConnectionStrings.
                Me.SetConnectionStrings()
            End Set
        End Property

        Dim _username As String

        ''' <summary>
        ''' A non-empty Username switches the system string from Integrated Security to a SQL login;
        ''' an empty one switches it back.
        ''' </summary>
        Public Property Username() As String
            Get
                Return _username
            End Get
            Set(ByVal value As String)
                _username = value
                Me.SetConnectionStrings()
            End Set
        End Property

        Dim _password As String

        Public Property Password() As String
            Get
                Return _password
            End Get
            Set(ByVal value As String)
                _password = value
                Me.SetConnectionStrings()
            End Set
        End Property

        Dim _serverPassword As String

        ''' <summary>
        ''' Set this before UsernamePassword and PasswordPassword. While it is blank, every
        ''' SetConnectionStrings call replaces the pass user and password with the system ones.
        ''' </summary>
        Public Property ServerPassword() As String
            Get
                Return _serverPassword
            End Get
            Set(ByVal value As String)
                _serverPassword = value
                Me.SetConnectionStrings()
            End Set
        End Property

        Dim _usernamePassword As String

        Public Property UsernamePassword() As String
            Get
                Return _usernamePassword
            End Get
            Set(ByVal value As String)
                _usernamePassword = value
                Me.SetConnectionStrings()
            End Set
        End Property

        Dim _passwordPassword As String

        Public Property PasswordPassword() As String
            Get
                Return _passwordPassword
            End Get
            Set(ByVal value As String)
                _passwordPassword = value
                Me.SetConnectionStrings()
            End Set
        End Property

        Dim _serverEstuder As String

        ''' <summary>
        ''' Set this before UsernameEstuder and PasswordEstuder. While it is blank, every
        ''' SetConnectionStrings call replaces the Estuder user and password with the system ones.
        ''' </summary>
        Public Property ServerEstuder() As String
            Get
                Return _serverEstuder
            End Get
            Set(ByVal value As String)
                _serverEstuder = value
                Me.SetConnectionStrings()
            End Set
        End Property

        Dim _usernameEstuder As String

        Public Property UsernameEstuder() As String
            Get
                Return _usernameEstuder
            End Get
            Set(ByVal value As String)
                _usernameEstuder = value
                Me.SetConnectionStrings()
            End Set
        End Property

        Dim _passwordEstuder As String

        Public Property PasswordEstuder() As String
            Get
                Return _passwordEstuder
            End Get
            Set(ByVal value As String)
                _passwordEstuder = value
                Me.SetConnectionStrings()
            End Set
        End Property

        Dim _dbSystem As String

        Public Property DbSystem() As String
            Get
                Return _dbSystem
            End Get
            Set(ByVal value As String)
                ' Unlike the server, user and password setters, the Db setters rebuild only their
                ' own string and skip the fallback copying. With server "SRV", user "sa" and
                ' database "Main", the result is "Data Source=SRV;Initial Catalog=Main;User
                ' Id=sa;Password=<password>"; with an empty user, the Integrated Security form is
                ' built.
                _dbSystem = value
                If Not String.IsNullOrEmpty(_username) Then
                    _systemConnectionString = String.Format("Data Source={0};Initial Catalog={3};User Id={1};Password={2}", _server.Trim, _username.Trim, _password.Trim, _dbSystem.Trim)
                Else
                    _systemConnectionString = String.Format("Data Source={0};Initial Catalog={1};Integrated Security=True", _server.Trim, _dbSystem.Trim)
                End If
            End Set
        End Property

        Dim _dbPass As String

        Public Property DbPass() As String
            Get
                Return _dbPass
            End Get
            Set(ByVal value As String)
                _dbPass = value
                ' Which form is built depends on _username being non-empty, while the text itself
                ' takes the pass-specific server, user and password.
                If Not String.IsNullOrEmpty(_username) Then
                    _passConnectionString = String.Format("Data Source={0};Initial Catalog={3};User Id={1};Password={2}", _serverPassword.Trim, _usernamePassword.Trim, _passwordPassword.Trim, _dbPass.Trim)
                Else
                    _passConnectionString = String.Format("Data Source={0};Initial Catalog={1};Integrated Security=True", _serverPassword.Trim, _dbPass.Trim)
                End If
            End Set
        End Property

        Dim _dbEstuder As String

        Public Property DbEstuder() As String
            Get
                Return _dbEstuder
            End Get
            Set(ByVal value As String)
                _dbEstuder = value
                If Not String.IsNullOrEmpty(_username) Then
                    _estuderConnectionString = String.Format("Data Source={0};Initial Catalog={3};User Id={1};Password={2}", _serverEstuder.Trim, _usernameEstuder.Trim, _passwordEstuder.Trim, _dbEstuder.Trim)
                Else
                    _estuderConnectionString = String.Format("Data Source={0};Initial Catalog={1};Integrated Security=True", _serverEstuder.Trim, _dbEstuder.Trim)
                End If
            End Set
        End Property

        ''' <summary>
        ''' These five values (license code, project code and name, license object id and serial)
        ''' are only stored and persisted; no setter derives anything from them.
        ''' </summary>
        Dim _licenseCode As String

        Public Property LicenseCode() As String
            Get
                Return _licenseCode
            End Get
            Set(ByVal value As String)
                _licenseCode = value
            End Set
        End Property

        Dim _projectCode As String

        Public Property ProjectCode() As String
            Get
                Return _projectCode
            End Get
            Set(ByVal value As String)
                _projectCode = value
            End Set
        End Property

        Dim _projectName As String

        Public Property ProjectName() As String
            Get
                Return _projectName
            End Get
            Set(ByVal value As String)
                _projectName = value
            End Set
        End Property

        Dim _licenseObjectId As String

        Public Property LicenseObjectId() As String
            Get
                Return _licenseObjectId
            End Get
            Set(ByVal value As String)
                _licenseObjectId = value
            End Set
        End Property

        Dim _licenseSerial As String

        Public Property LicenseSerial() As String
            Get
                Return _licenseSerial
            End Get
            Set(ByVal value As String)
                _licenseSerial = value
            End Set
        End Property

        ''' <summary>
        ''' A derived value: anything assigned here lasts only until the next server, user, password
        ''' or DbSystem setter, or a Read, rebuilds it.
        ''' </summary>
        Dim _systemConnectionString As String

        Public Property SystemConnectionString() As String
            Get
                Return _systemConnectionString
            End Get
            Set(ByVal value As String)
                _systemConnectionString = value
            End Set
        End Property

        Dim _passConnectionString As String

        Public Property PassConnectionString() As String
            Get
                Return _passConnectionString
            End Get
            Set(ByVal value As String)
                _passConnectionString = value
            End Set
        End Property

        Dim _estuderConnectionString As String

        Public Property EstuderConnectionString() As String
            Get
                Return _estuderConnectionString
            End Get
            Set(ByVal value As String)
                _estuderConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' The Estuder database under its former name, as the license and task-list code reads it.
        ''' </summary>
        Public ReadOnly Property WelraviaConnectionString() As String
            Get
                Return _estuderConnectionString
            End Get
        End Property

        Dim _licenseServer As String

        Public Property LicenseServer() As String
            Get
                Return _licenseServer
            End Get
            Set(ByVal value As String)
                _licenseServer = value
                ' The same four-field license template appears in each license setter and at the
                ' end of ReadConfigurationNodes, so a change must be made in all five places. Each
                ' field is trimmed, so setting any of the four to Nothing makes this rebuild
                ' throw.
                _licenseConnectionString = "Data Source=" & Me._licenseServer.Trim & ";Initial Catalog=" & _licenseUsername.Trim & ";User Id=" & _licensePassword.Trim & ";Password=" & _dbLicense.Trim
            End Set
        End Property

        Dim _licenseUsername As String

        Public Property LicenseUsername() As String
            Get
                Return _licenseUsername
            End Get
            Set(ByVal value As String)
                _licenseUsername = value
                _licenseConnectionString = "Data Source=" & Me._licenseServer.Trim & ";Initial Catalog=" & _licenseUsername.Trim & ";User Id=" & _licensePassword.Trim & ";Password=" & _dbLicense.Trim
            End Set
        End Property

        Dim _licensePassword As String

        Public Property LicensePassword() As String
            Get
                Return _licensePassword
            End Get
            Set(ByVal value As String)
                _licensePassword = value
                _licenseConnectionString = "Data Source=" & Me._licenseServer.Trim & ";Initial Catalog=" & _licenseUsername.Trim & ";User Id=" & _licensePassword.Trim & ";Password=" & _dbLicense.Trim
            End Set
        End Property

        Dim _dbLicense As String

        Public Property DbLicense() As String
            Get
                Return _dbLicense
            End Get
            Set(ByVal value As String)
                _dbLicense = value

                _licenseConnectionString = "Data Source=" & Me._licenseServer.Trim & ";Initial Catalog=" & _licenseUsername.Trim & ";User Id=" & _licensePassword.Trim & ";Password=" & _dbLicense.Trim
            End Set
        End Property

        Dim _licenseConnectionString As String

        ''' <summary>
        ''' Read-only; it changes only through the four license setters or a Read that finds the
        ''' file.
        ''' </summary>
        Public ReadOnly Property LicenseConnectionString() As String
            Get
                Return _licenseConnectionString
            End Get
        End Property

        Dim _configFileName As String

        ''' <summary>
        ''' Changing it only redirects later Read and Save calls; the document already loaded is not
        ''' reloaded.
        ''' </summary>
        Public Property ConfigFileName() As String
            Get
                Return _configFileName
            End Get
            Set(ByVal value As String)
                _configFileName = value
            End Set
        End Property

        ''' <summary>
        ''' Sets every value to an empty string so the Trim calls in the setters and
        ''' SetConnectionStrings never meet Nothing; the license fields instead get built-in
        ''' decrypted defaults. No connection string is built here, so all derived strings stay
        ''' empty until a setter or a Read that finds the file runs.
        ''' </summary>
        Private Sub Initialize()
            _server = String.Empty
            _username = String.Empty
            _password = String.Empty
            _serverPassword = String.Empty
            _usernamePassword = String.Empty
            _passwordPassword = String.Empty
            _serverEstuder = String.Empty
            _usernameEstuder = String.Empty
            _passwordEstuder = String.Empty
            _dbSystem = String.Empty
            _dbPass = String.Empty
            _dbEstuder = String.Empty
            _systemConnectionString = String.Empty
            _estuderConnectionString = String.Empty
            _passConnectionString = String.Empty
            _licenseServer = CLS_Encryption.AES256_Decrypt("2LRbHwmBU18VdYTJsmmJ4umYz3ZHSXidbqJGiadM/UX0JoHnD8XQaAs5Rm9Fhnj4Ldj1hHR14Y4Y69Qp3vjPPyICyaztkThzApht0LKwbErKfn90ysCQV1A87ePwcE6i")
            _licenseUsername = CLS_Encryption.AES256_Decrypt("2LRbHwfTS62BxQZNzymC9vcPc5GBIQmwlnQLsonS/ZVdUZ+KHAvuN7OFJG4zCXTL")
            _licensePassword = CLS_Encryption.AES256_Decrypt("2LRcGmvTR63ZiEJUxbaC0snZq0BFAYfaycKLzjsO/CIzIC7iL7TKffcdMfejNqpp")
            _dbLicense = CLS_Encryption.AES256_Decrypt("2LRbHwfTS62BxQZNzymC9vcPc5GBIQmwlnQLsonS/ZXqkc6hDdePZvljdo0BLZfM")
            _licenseConnectionString = String.Empty
            _licenseCode = String.Empty
            _projectCode = String.Empty
            _projectName = String.Empty
            _licenseObjectId = String.Empty
            _licenseSerial = String.Empty
        End Sub

        ''' <summary>
        ''' Rebuilds the system, pass and Estuder strings. For example, Server " SRV ", an empty
        ''' Username and DbSystem "Main" give "Data Source=SRV;Initial Catalog=Main;Integrated
        ''' Security=True".
        ''' </summary>
        Private Sub SetConnectionStrings()
            If Not String.IsNullOrEmpty(_username) Then
                _systemConnectionString = String.Format("Data Source={0};Initial Catalog={3};User Id={1};Password={2}", _server.Trim, _username.Trim, _password.Trim, _dbSystem.Trim)
            Else
                _systemConnectionString = String.Format("Data Source={0};Initial Catalog={1};Integrated Security=True", _server.Trim, _dbSystem.Trim)
            End If
            ' While the pass server is blank, the pass server, user and password are all
            ' overwritten with trimmed copies of the system ones, replacing any pass user set
            ' earlier; once ServerPassword holds text, the pass values are left alone.
            If String.IsNullOrWhiteSpace(_serverPassword) Then
                _serverPassword = If(String.IsNullOrWhiteSpace(_server), String.Empty, _server.Trim)
                _usernamePassword = If(String.IsNullOrWhiteSpace(_username), String.Empty, _username.Trim)
                _passwordPassword = If(String.IsNullOrWhiteSpace(_password), String.Empty, _password.Trim)
            End If
            ' Here the choice of form depends on the pass user itself, which may have just been
            ' copied from the system user.
            If Not String.IsNullOrEmpty(_usernamePassword) Then
                _passConnectionString = String.Format("Data Source={0};Initial Catalog={3};User Id={1};Password={2}", _serverPassword.Trim, _usernamePassword.Trim, _passwordPassword.Trim, _dbPass.Trim)
            Else
                _passConnectionString = String.Format("Data Source={0};Initial Catalog={1};Integrated Security=True", _serverPassword.Trim, _dbPass.Trim)
            End If
            ' The same fallback for the Estuder database: a blank Estuder server pulls in the
            ' system server, user and password.
            If String.IsNullOrWhiteSpace(_serverEstuder) Then
                _serverEstuder = If(String.IsNullOrWhiteSpace(_server), String.Empty, _server.Trim)
                _usernameEstuder = If(String.IsNullOrWhiteSpace(_username), String.Empty, _username.Trim)
                _passwordEstuder = If(String.IsNullOrWhiteSpace(_password), String.Empty, _password.Trim)
            End If
            If Not String.IsNullOrEmpty(_usernameEstuder) Then
                _estuderConnectionString = String.Format("Data Source={0};Initial Catalog={3};User Id={1};Password={2}", _serverEstuder.Trim, _usernameEstuder.Trim, _passwordEstuder.Trim, _dbEstuder.Trim)
            Else
                _estuderConnectionString = String.Format("Data Source={0};Initial Catalog={1};Integrated Security=True", _serverEstuder.Trim, _dbEstuder.Trim)
            End If
        End Sub

        ''' <summary>
        ''' Plain-text variant of Read: it loads the file directly as XML, or creates it from the
        ''' current values when it is missing.
        ''' </summary>
        Private Sub ReadFile()
            If System.IO.File.Exists(_configFileName) Then
                _xmlConfig.Load(_configFileName)
                Me.ReadConfigurationNodes()
            Else
                LoadXMLSchema()
                _xmlConfig.Save(_configFileName)
            End If
        End Sub

        ''' <summary>
        ''' Plain-text counterpart of Save; the document is written as XML without the outer
        ''' encryption.
        ''' </summary>
        Private Sub WriteFile()
            Me.SaveNodes()
            _xmlConfig.Save(_configFileName)
        End Sub

        'This is to read ONLY encrypted values from file
        Public Sub Read()
            ' If the file text passes Funciones.IsBase64String, it is taken as encrypted and
            ' decrypted. Otherwise it is loaded as plain XML and the file is rewritten encrypted,
            ' so a plain file is converted on its first Read.
            If System.IO.File.Exists(_configFileName) Then
                Dim Text As String = System.IO.File.ReadAllText(_configFileName)
                If Funciones.IsBase64String(Text) Then
                    Text = CLS_Encryption.AES256_Decrypt(Text)
                Else
                    Dim EncryptText As String = CLS_Encryption.AES256_Encrypt(Text)
                    System.IO.File.WriteAllText(_configFileName, EncryptText)
                End If
                ' LoadXml throws if the resulting text is not well-formed XML, and nothing here
                ' catches that.
                _xmlConfig.LoadXml(Text)

                ' Copies the file's values into the fields and rebuilds every connection string.
                Me.ReadConfigurationNodes()
            Else
                'Aqui es necesario cargar el schema con los valores que debe ir el documento en la pc local
                LoadXMLSchema()

                ' This branch writes the current values left by Initialize but skips
                ' ReadConfigurationNodes, so the three application strings and the license string
                ' are still empty after this Read.
                Dim XmlText As String = _xmlConfig.InnerXml
                XmlText = CLS_Encryption.AES256_Encrypt(XmlText)

                System.IO.File.WriteAllText(_configFileName, XmlText)
            End If
        End Sub

        'This is to save ONLY encrypted values from file
        Public Sub Save()
            ' SaveNodes only updates nodes that already exist, so Read or LoadXMLSchema must have
            ' filled the document first; otherwise no field values reach the file.
            Me.SaveNodes()

            Dim XmlText As String = _xmlConfig.InnerXml

            ' The whole XML text, whose values are already encrypted one by one, is encrypted
            ' again, which is the form Read expects.
            XmlText = CLS_Encryption.AES256_Encrypt(XmlText)
            System.IO.File.WriteAllText(_configFileName, XmlText)
        End Sub

        ''' <summary>
        ''' Replaces the whole document with a fresh one that holds the current field values,
        ''' discarding anything loaded before. Each "{0}" in the format text becomes the type
        ''' attribute. The connectionStrings element is written with an empty connection string and
        ''' is never read by this class.
        ''' </summary>
        Public Sub LoadXMLSchema()
            Dim SB As New System.Text.StringBuilder("<?xml version=""1.0"" encoding=""utf-8""?>")
            SB.Append("<config>")
            SB.Append("<settings>")
            SB.Append("<connectionStrings>")
            SB.Append("<add name=""UnitTesting.My.MySettings.CONNECTION_STRING"" connectionString="""" providerName=""System.Data.SqlClient"" />")
            SB.Append("</connectionStrings>")
            ' Keys are paired with fields by position, not by name; for instance, the key "Server"
            ' carries _passwordPassword. The same pairing is repeated in SaveNodes and
            ' ReadConfigurationNodes and must stay identical in all three, or values come back in
            ' the wrong fields.
            SB.AppendFormat("<add key=""cs_sist"" value=""" & Me.EncryptBase64(_server) & """ {0} />", "type=""System.String""")
            SB.AppendFormat("<add key=""cs_pass"" value=""" & Me.EncryptBase64(_username) & """ {0} />", "type=""System.String""")
            SB.AppendFormat("<add key=""cs_estuder"" value=""" & Me.EncryptBase64(_password) & """ {0} />", "type=""System.String""")
            SB.AppendFormat("<add key=""cs_license"" value=""" & Me.EncryptBase64(_serverPassword) & """ {0} />", "type=""System.String""")
            SB.AppendFormat("<add key=""CONN_STRING_CFD"" value=""" & Me.EncryptBase64(Me._usernamePassword) & """ {0} />", "type=""System.String""")
            SB.AppendFormat("<add key=""Server"" value=""" & Me.EncryptBase64(Me._passwordPassword) & """ {0} />", "type=""System.String""")
            SB.AppendFormat("<add key=""Username"" value=""" & Me.EncryptBase64(Me._serverEstuder) & """ {0} />", "type=""System.String""")
            SB.AppendFormat("<add key=""Password"" value=""" & Me.EncryptBase64(Me._usernameEstuder) & """ {0} />", "type=""System.String""")
            SB.AppendFormat("<add key=""ServerPassword"" value=""" & Me.EncryptBase64(Me._passwordEstuder) & """ {0} />", "type=""System.String""")
            SB.AppendFormat("<add key=""UsernamePassword"" value=""" & Me.EncryptBase64(Me._dbSystem) & """ {0} />", "type=""System.String""")
            SB.AppendFormat("<add key=""PasswordPassword"" value=""" & Me.EncryptBase64(Me._dbPass) & """ {0} />", "type=""System.String""")
            SB.AppendFormat("<add key=""ServerEstuder"" value=""" & Me.EncryptBase64(Me._dbEstuder) & """ {0} />", "type=""System.String""")
            SB.AppendFormat("<add key=""UsernameEstuder"" value=""" & Me.EncryptBase64(_licenseCode) & """ {0} />", "type=""System.String""")
            SB.AppendFormat("<add key=""PasswordEstuder"" value=""" & Me.EncryptBase64(_projectCode) & """ {0} />", "type=""System.String""")
            SB.AppendFormat("<add key=""DbSystem"" value=""" & Me.EncryptBase64(_projectName) & """ {0} />", "type=""System.String""")
            SB.AppendFormat("<add key=""DbPass"" value=""" & Me.EncryptBase64(_licenseObjectId) & """ {0} />", "type=""System.String""")
            SB.AppendFormat("<add key=""DbEstuder"" value=""" & Me.EncryptBase64(_licenseSerial) & """ {0} />", "type=""System.String""")
            SB.Append("</settings>")
            SB.Append("<license>")
            ' The license section reuses the key names cs_sist, cs_pass and cs_estuder; the
            ' "config/license" prefix in the XPath keeps them apart from the settings entries.
            SB.AppendFormat("<add key=""cs_sist"" value=""" & Me.EncryptBase64(Me._licenseServer) & """ {0} />", "type=""System.String""")
            SB.AppendFormat("<add key=""cs_pass"" value=""" & Me.EncryptBase64(_licenseUsername) & """ {0} />", "type=""System.String""")
            SB.AppendFormat("<add key=""cs_estuder"" value=""" & Me.EncryptBase64(_licensePassword) & """ {0} />", "type=""System.String""")
            SB.AppendFormat("<add key=""DbLicense"" value=""" & Me.EncryptBase64(_dbLicense) & """ {0} />", "type=""System.String""")
            SB.Append("</license>")

            SB.Append("</config>")

            _xmlConfig.LoadXml(SB.ToString)
        End Sub

        ''' <summary>
        ''' Finds the add element with the given key under the given path and returns its value
        ''' attribute, or DefaultValue when no such element exists. An element without a value
        ''' attribute would make the lookup throw. The key is placed inside single quotes in the
        ''' XPath, so it must not contain one.
        ''' </summary>
        Private Function GetNodeDefaultValue(ByVal XpathFileName As String, ByVal KeyValue As String,
                                             ByVal DefaultValue As String) As String
            Dim Node As System.Xml.XmlNode
            Node = _xmlConfig.SelectSingleNode(XpathFileName & "/add[@key='" & KeyValue & "']")
            If Not Node Is Nothing Then
                Return Node.Attributes("value").InnerText
            End If
            Return DefaultValue
        End Function

        ''' <summary>
        ''' Does nothing when the key is absent, so a key missing from a loaded file is never added
        ''' and that field is not stored on Save.
        ''' </summary>
        Private Sub SetNodeValue(ByVal XpathFileName As String, ByVal KeyValue As String,
                                 ByVal value As String)
            Dim Node As System.Xml.XmlNode
            Node = _xmlConfig.SelectSingleNode(XpathFileName & "/add[@key='" & KeyValue & "']")
            If Not Node Is Nothing Then
                Node.Attributes("value").InnerText = value
            End If
        End Sub

        ''' <summary>
        ''' Returns whatever CLS_Reflection.CopyPropertyValues builds from this instance.
        ''' </summary>
        Public Function Copy() As CLS_Config99
            Return CLS_Reflection.CopyPropertyValues(Me)
        End Function

        ''' <summary>
        ''' Writes each field, encrypted, into its existing node. The order of the calls carries no
        ''' meaning; only the pairing of key and field does, and it must match LoadXMLSchema and
        ''' ReadConfigurationNodes.
        ''' </summary>
        Private Sub SaveNodes()
            SetNodeValue("config/settings", "cs_sist", EncryptBase64(_server))
            SetNodeValue("config/settings", "cs_pass", EncryptBase64(_username))
            SetNodeValue("config/settings", "cs_estuder", EncryptBase64(_password))
            SetNodeValue("config/settings", "cs_license", EncryptBase64(_serverPassword))
            SetNodeValue("config/settings", "CONN_STRING_CFD", EncryptBase64(_usernamePassword))
            SetNodeValue("config/settings", "Server", EncryptBase64(_passwordPassword))
            SetNodeValue("config/settings", "Username", EncryptBase64(_serverEstuder))
            SetNodeValue("config/settings", "Password", EncryptBase64(_usernameEstuder))
            SetNodeValue("config/settings", "ServerPassword", EncryptBase64(_passwordEstuder))
            SetNodeValue("config/settings", "UsernamePassword", EncryptBase64(_dbSystem))
            SetNodeValue("config/settings", "PasswordPassword", EncryptBase64(_dbPass))
            SetNodeValue("config/settings", "ServerEstuder", EncryptBase64(_dbEstuder))
            SetNodeValue("config/settings", "UsernameEstuder", EncryptBase64(_licenseCode))
            SetNodeValue("config/settings", "PasswordEstuder", EncryptBase64(_projectCode))
            SetNodeValue("config/settings", "DbSystem", EncryptBase64(_projectName))
            SetNodeValue("config/settings", "DbPass", EncryptBase64(_licenseObjectId))
            SetNodeValue("config/settings", "DbEstuder", EncryptBase64(_licenseSerial))

            SetNodeValue("config/license", "cs_sist", EncryptBase64(_licenseServer))
            SetNodeValue("config/license", "cs_pass", EncryptBase64(_licenseUsername))
            SetNodeValue("config/license", "cs_estuder", EncryptBase64(_licensePassword))
            SetNodeValue("config/license", "DbLicense", EncryptBase64(_dbLicense))
        End Sub

        ''' <summary>
        ''' Reads all settings and rebuilds the application strings, then reads the license values
        ''' and builds the license string last. A missing key or a value that fails to decrypt
        ''' yields an empty string.
        ''' </summary>
        Private Sub ReadConfigurationNodes()
            Dim StrXml As String

            StrXml = GetNodeDefaultValue("config/settings", "cs_sist", String.Empty)
            StrXml = DecryptBase64(StrXml)
            _server = StrXml

            StrXml = GetNodeDefaultValue("config/settings", "cs_pass", String.Empty)
            StrXml = DecryptBase64(StrXml)
            _username = StrXml

            StrXml = GetNodeDefaultValue("config/settings", "cs_estuder", String.Empty)
            StrXml = DecryptBase64(StrXml)
            _password = StrXml

            StrXml = GetNodeDefaultValue("config/settings", "cs_license", String.Empty)
            StrXml = DecryptBase64(StrXml)
            _serverPassword = StrXml

            StrXml = GetNodeDefaultValue("config/settings", "CONN_STRING_CFD", String.Empty)
            StrXml = DecryptBase64(StrXml)
            _usernamePassword = StrXml

            StrXml = GetNodeDefaultValue("config/settings", "Server", String.Empty)
            StrXml = DecryptBase64(StrXml)
            _passwordPassword = StrXml

            StrXml = GetNodeDefaultValue("config/settings", "Username", String.Empty)
            StrXml = DecryptBase64(StrXml)
            _serverEstuder = StrXml

            StrXml = GetNodeDefaultValue("config/settings", "Password", String.Empty)
            StrXml = DecryptBase64(StrXml)
            _usernameEstuder = StrXml

            StrXml = GetNodeDefaultValue("config/settings", "ServerPassword", String.Empty)
            StrXml = DecryptBase64(StrXml)
            _passwordEstuder = StrXml

            StrXml = GetNodeDefaultValue("config/settings", "UsernamePassword", String.Empty)
            StrXml = DecryptBase64(StrXml)
            _dbSystem = StrXml

            StrXml = GetNodeDefaultValue("config/settings", "PasswordPassword", String.Empty)
            StrXml = DecryptBase64(StrXml)
            _dbPass = StrXml

            StrXml = GetNodeDefaultValue("config/settings", "ServerEstuder", String.Empty)
            StrXml = DecryptBase64(StrXml)
            _dbEstuder = StrXml

            StrXml = GetNodeDefaultValue("config/settings", "UsernameEstuder", String.Empty)
            StrXml = DecryptBase64(StrXml)
            _licenseCode = StrXml

            StrXml = GetNodeDefaultValue("config/settings", "PasswordEstuder", String.Empty)
            StrXml = DecryptBase64(StrXml)
            _projectCode = StrXml

            StrXml = GetNodeDefaultValue("config/settings", "DbSystem", String.Empty)
            StrXml = DecryptBase64(StrXml)
            _projectName = StrXml

            StrXml = GetNodeDefaultValue("config/settings", "DbPass", String.Empty)
            StrXml = DecryptBase64(StrXml)
            _licenseObjectId = StrXml

            StrXml = GetNodeDefaultValue("config/settings", "DbEstuder", String.Empty)
            StrXml = DecryptBase64(StrXml)
            _licenseSerial = StrXml

            ' Runs before the license fields are read, since it does not use them. When the pass
            ' or Estuder server came back blank, it overwrites that server, user and password with
            ' the system values just read.
            Me.SetConnectionStrings()

            StrXml = GetNodeDefaultValue("config/license", "cs_sist", String.Empty)
            StrXml = DecryptBase64(StrXml)
            _licenseServer = StrXml

            StrXml = GetNodeDefaultValue("config/license", "cs_pass", String.Empty)
            StrXml = DecryptBase64(StrXml)
            _licenseUsername = StrXml

            StrXml = GetNodeDefaultValue("config/license", "cs_estuder", String.Empty)
            StrXml = DecryptBase64(StrXml)
            _licensePassword = StrXml

            StrXml = GetNodeDefaultValue("config/license", "DbLicense", String.Empty)
            StrXml = DecryptBase64(StrXml)
            _dbLicense = StrXml

            ' Built straight from the fields with the same template the license setters use.
            _licenseConnectionString = "Data Source=" & Me._licenseServer.Trim & ";Initial Catalog=" & _licenseUsername.Trim & ";User Id=" & _licensePassword.Trim & ";Password=" & _dbLicense.Trim
        End Sub

        ''' <summary>
        ''' The per-value encryption layer; it is applied to every field, including empty ones.
        ''' </summary>
        Private Function EncryptBase64(ByVal Value As String) As String
            Return CLS_Encryption.Encrypt(Value)
        End Function

        ''' <summary>
        ''' Any decryption error, such as from a corrupted or hand-typed value, becomes an empty
        ''' string, so a bad entry reads as unset instead of stopping Read.
        ''' </summary>
        Private Function DecryptBase64(ByVal Value As String) As String
            Try
                Return CLS_Encryption.Decrypt(Value)
            Catch ex As Exception
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' Checks the system, pass and Estuder strings in that order and stops at the first
        ''' failure; the license string is not checked. It either returns True or throws; it never
        ''' returns False.
        ''' </summary>
        Public Function VerifyConnectionToDatabases() As Boolean
            Try
                ' An exception thrown by the check itself lands in the same handler as a False
                ' result.
                If Not LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(Me.SystemConnectionString) Then
                    Throw New Exception("System Database Connection Error")
                End If
                If Not LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(Me.PassConnectionString) Then
                    Throw New Exception("Pass Database Connection Error")
                End If
                If Not LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(Me.EstuderConnectionString) Then
                    Throw New Exception("Estuder Database Connection Error")
                End If

                Return True
            Catch ex As Exception

                ' The inner message is appended with no separator, giving for example "Database
                ' connection errorPass Database Connection Error". It is printed to the console
                ' before the new exception is thrown.
                Dim ErrorMessage As String = String.Format("Database connection error{0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try
        End Function
    End Class
End Namespace
