' Loads one license's data from a central license database into an object, copies it into an
' encrypted Licencia table in each project database, and answers validity questions for a serial.
' In the instance flow, a constructor calls Read against the server, then CreateLicTable and
' SaveLicInfo write the local copy, ReadLicInfo decrypts it back, and ValidateLicInfo grades its
' dates. Shared methods validate serials, suspend licenses and push the change to project
' databases, insert clients and licenses, and update security, payment and library data. Server
' queries through the shared connLicSis depend on ChecarConn having first set its connection
' string.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.BusinessLayer
Imports System.Text.RegularExpressions

Namespace Classes
''' <summary>
''' Each instance holds one license. Lookups mostly report failure by leaving IdLicencia at "-1" and
''' showing a message box, rather than by throwing, so callers should check IdLicencia after
''' constructing or reading.
''' </summary>
Public Class CLS_LIC_LOCAL

#Region "Atributos"

    ''' <summary>
    ''' One connection shared by every instance and every shared method. Each ChecarConn call
    ''' overwrites its ConnectionString, so later commands on it use whichever server was checked
    ''' last. It is left closed between uses, and SqlDataAdapter.Fill opens and closes a closed
    ''' connection by itself for each query.
    ''' </summary>
    Private Shared connLicSis As New SqlClient.SqlConnection
    ''' <summary>
    ''' Decrypted once, when the class is first used, and kept as the fallback license-server
    ''' connection string. The shared methods use it whenever any of the four license settings in
    ''' the configuration is blank. An exception thrown here surfaces as a type initialization
    ''' failure on first use of the class.
    ''' </summary>
    Private Shared claveWelravia As String = CLS_Encryption.AES256_Decrypt("<ENCRYPTED_LICENSE_CONNECTION_STRING>")

    'Licencia
    Private _IdLicencia As String
    Private _IdCliente As String
    Private _TipoCliente As String
    Private _IdProyecto As String
    Private _NombreProyecto As String
    Private _MaxProyectos As String
    Private _FechaCaducidad As Date
    ''' <summary>
    ''' The parameterless constructor overwrites this "1" with "A", so the initializer only matters
    ''' for code that bypasses that constructor.
    ''' </summary>
    Private _MaxUsuarios As String = "1"
    Private _EstatusLicencia As String
    Private _FechaUltimaVerificacion As Date
    Private _TipoLicencia As String
    Private _ConnectionString As String
    Private _ConnectionStringLicServer As String
    Private _LicenciaNueva As String
    Private _CodigoSeguridad As String
    Private _Email As String
    Private _PreguntaSecreta As String
    Private _RespuestaSecreta As String
    Private _SerialLicensia As String
    Private _ObjectId As String
    ''' <summary>
    ''' Filled only by Read, from a count of Proyecto rows that belong to this license. It stays 0
    ''' when Read is not used.
    ''' </summary>
    Private _NumProyectos As Integer = 0
    Private _isLibrary As String
    Private _ClientId As String
    Private _ClientCode As String
    Private _LibraryName As String
    Private _comment As String
    ''' <summary>
    ''' Held as an Integer but exposed through the String property SponsorCode. Converting in both
    ''' directions keeps the field numeric.
    ''' </summary>
    Private _SponsorCode As Integer = 0
    Private _CreationDate As Date
    Private _PaymetAmount As Double = 0
    Private _PaymentDate As Date
    Private _PaymentComment As String
    Private _MasterLicense As String
#End Region

#Region "Propiedades"

    Public Property MasterLicense() As String
        Get
            MasterLicense = _MasterLicense
        End Get
        Set(ByVal Value As String)
            _MasterLicense = Value
        End Set
    End Property

    Public Property PaymentComment() As String
        Get
            PaymentComment = _PaymentComment
        End Get
        Set(ByVal Value As String)
            _PaymentComment = Value
        End Set
    End Property

    Public Property PaymentAmount() As Double
        Get
            PaymentAmount = _PaymetAmount
        End Get
        Set(ByVal Value As Double)
            _PaymetAmount = Value
        End Set
    End Property

    Public Property PaymentDate() As Date
        Get
            PaymentDate = _PaymentDate
        End Get
        Set(ByVal Value As Date)
            _PaymentDate = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter uses CInt, so an empty or non-numeric string throws InvalidCastException at
    ''' assignment time. The getter returns the number's text, for example 12 as "12".
    ''' </summary>
    Public Property SponsorCode() As String
        Get
            SponsorCode = CStr(_SponsorCode)
        End Get
        Set(ByVal Value As String)
            _SponsorCode = CInt(Value)
        End Set
    End Property

    Public Property NumProyectos() As Integer
        Get
            NumProyectos = _NumProyectos
        End Get
        Set(ByVal Value As Integer)
            _NumProyectos = Value
        End Set
    End Property

    Public Property isLibrary() As String
        Get
            isLibrary = _isLibrary
        End Get
        Set(ByVal Value As String)
            _isLibrary = Value
        End Set
    End Property

    Public Property comment() As String
        Get
            comment = _comment
        End Get
        Set(ByVal Value As String)
            _comment = Value
        End Set
    End Property
    Public Property LibraryName() As String
        Get
            LibraryName = _LibraryName
        End Get
        Set(ByVal Value As String)
            _LibraryName = Value
        End Set
    End Property

    Public Property ClientId() As String
        Get
            ClientId = _ClientId
        End Get
        Set(ByVal Value As String)
            _ClientId = Value
        End Set
    End Property

    Public Property ClientCode() As String
        Get
            ClientCode = _ClientCode
        End Get
        Set(ByVal Value As String)
            _ClientCode = Value
        End Set
    End Property


    ''' <summary>
    ''' These auto-properties start as Nothing, and nothing here initializes them. isValidForInsert
    ''' calls Trim on ClientName and ClientEmail without a Try, so callers must set them before
    ''' validating. Read stores the client's Id in ClientName.
    ''' </summary>
    Public Property ClientName As String

    Public Property ClientAddress As String

    Public Property ClientPhone As String

    Public Property ClientEmail As String

    Public Property ClientComment As String

    ''' <summary>
    ''' The serial that isUnique and InsertLic send to the license server.
    ''' </summary>
    Public Property SerieLicencia() As String
        Get
            SerieLicencia = _SerialLicensia
        End Get
        Set(ByVal Value As String)
            _SerialLicensia = Value
        End Set
    End Property
    Public Property ObjectId() As String
        Get
            ObjectId = _ObjectId
        End Get
        Set(ByVal Value As String)
            _ObjectId = Value
        End Set
    End Property
    Public Property IdLicencia() As String
        Get
            IdLicencia = _IdLicencia
        End Get
        Set(ByVal Value As String)
            _IdLicencia = Value
        End Set
    End Property

    Public Property IdCliente() As String
        Get
            IdCliente = _IdCliente
        End Get
        Set(ByVal Value As String)
            _IdCliente = Value
        End Set
    End Property

    Public Property TipoCliente() As String
        Get
            TipoCliente = _TipoCliente
        End Get
        Set(ByVal Value As String)
            _TipoCliente = Value
        End Set
    End Property

    Public Property IdProyecto() As String
        Get
            IdProyecto = _IdProyecto
        End Get
        Set(ByVal Value As String)
            _IdProyecto = Value
        End Set
    End Property

    Public Property NombreProyecto() As String
        Get
            NombreProyecto = _NombreProyecto
        End Get
        Set(ByVal Value As String)
            _NombreProyecto = Value
        End Set
    End Property

    Public Property FechaCaducidad() As Date
        Get
            FechaCaducidad = _FechaCaducidad
        End Get
        Set(ByVal Value As Date)
            _FechaCaducidad = Value
        End Set
    End Property
    Public Property CreationDate() As Date
        Get
            CreationDate = _CreationDate
        End Get
        Set(ByVal Value As Date)
            _CreationDate = Value
        End Set
    End Property

    Public Property MaxProyectos() As String
        Get
            MaxProyectos = _MaxProyectos
        End Get
        Set(ByVal Value As String)
            _MaxProyectos = Value
        End Set
    End Property

    Public Property MaxUsuarios() As String
        Get
            MaxUsuarios = _MaxUsuarios
        End Get
        Set(ByVal Value As String)
            _MaxUsuarios = Value
        End Set
    End Property

    Public Property EstatusLicencia() As String
        Get
            EstatusLicencia = _EstatusLicencia
        End Get
        Set(ByVal Value As String)
            _EstatusLicencia = Value
        End Set
    End Property

    Public Property FechaUltimaVerificacion() As Date
        Get
            FechaUltimaVerificacion = _FechaUltimaVerificacion
        End Get
        Set(ByVal Value As Date)
            _FechaUltimaVerificacion = Value
        End Set
    End Property

    Public Property TipoLicencia() As String
        Get
            TipoLicencia = _TipoLicencia
        End Get
        Set(ByVal Value As String)
            _TipoLicencia = Value
        End Set
    End Property

    ''' <summary>
    ''' Connection string of a project database holding the local encrypted Licencia table.
    ''' CreateLicTable, SaveLicInfo, ReadLicInfo and the private insert/update all write or read
    ''' through it, so it must be set before any of them.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            ConnectionString = _ConnectionString
        End Get
        Set(ByVal Value As String)
            _ConnectionString = Value
        End Set
    End Property

    Public Property LicenciaNueva() As String
        Get
            LicenciaNueva = _LicenciaNueva
        End Get
        Set(ByVal Value As String)
            _LicenciaNueva = Value
        End Set
    End Property

    Public Property CodigoSeguridad() As String
        Get
            CodigoSeguridad = _CodigoSeguridad
        End Get
        Set(ByVal Value As String)
            _CodigoSeguridad = Value
        End Set
    End Property

    Public Property Email() As String
        Get
            Email = _Email
        End Get
        Set(ByVal Value As String)
            _Email = Value
        End Set
    End Property

    Public Property PreguntaSecreta() As String
        Get
            PreguntaSecreta = _PreguntaSecreta
        End Get
        Set(ByVal Value As String)
            _PreguntaSecreta = Value
        End Set
    End Property

    Public Property RespuestaSecreta() As String
        Get
            RespuestaSecreta = _RespuestaSecreta
        End Get
        Set(ByVal Value As String)
            _RespuestaSecreta = Value
        End Set
    End Property

    ''' <summary>
    ''' License-server connection string used by InsertLic and isUnique. Read and the other
    ''' constructors take the server string as a parameter instead.
    ''' </summary>
    Public Property ConnectionStringLicServer() As String
        Get
            ConnectionStringLicServer = _ConnectionStringLicServer
        End Get
        Set(ByVal Value As String)
            _ConnectionStringLicServer = Value
        End Set
    End Property
#End Region

#Region "Métodos"

    ''' <summary>
    ''' Gives every text field a non-Nothing value, with "A" for the code-like fields and Now for
    ''' the dates. UpdateLibraryStatus and ReplicateLicenseChanges build objects this way and then
    ''' fill properties one by one. _SerialLicensia, _ClientId, _ClientCode, _PaymentComment and the
    ''' client auto-properties remain Nothing.
    ''' </summary>
    Public Sub New()
        'Licencia
        _IdLicencia = String.Empty
        _IdCliente = String.Empty
        _TipoCliente = String.Empty
        _IdProyecto = String.Empty
        _NombreProyecto = String.Empty
        _FechaCaducidad = Now
        _MaxProyectos = "A"
        _MaxUsuarios = "A"
        _EstatusLicencia = "A"
        _FechaUltimaVerificacion = Now
        _TipoLicencia = "A"
        _ConnectionString = String.Empty
        _ConnectionStringLicServer = String.Empty
        _ObjectId = String.Empty
        _LicenciaNueva = String.Empty
        _CodigoSeguridad = String.Empty
        _Email = String.Empty
        _PreguntaSecreta = String.Empty
        _RespuestaSecreta = String.Empty
        _NumProyectos = 0
        _isLibrary = String.Empty
        _LibraryName = String.Empty
        _comment = ""
        _SponsorCode = 0
        _CreationDate = Now
        _MasterLicense = "A"
    End Sub

    ''' <summary>
    ''' All the work happens in Read. Afterwards, IdLicencia is "-1" if the serial matched nothing
    ''' or any step failed.
    ''' </summary>
    Public Sub New(ByVal ConnectionStringLicServer As String, ByVal SerialLicense As String, ByVal IdProject As String)
        Me.Read(ConnectionStringLicServer, SerialLicense, IdProject)
    End Sub

    ''' <summary>
    ''' Finds the license by its numeric server Id, but only among rows whose Activo is 'A'. It then
    ''' re-reads it through Read using that row's SerialNumber, so both constructors fill the fields
    ''' the same way.
    ''' </summary>
    Public Sub New(ByVal ConnectionStringLicServer As String, ByVal LicenseId As Integer)
        Dim cmd As SqlClient.SqlCommand
        Dim dr As New DataTable

        Try
            Dim SQL As String = "Select * from Licencia where Id = " & CStr(LicenseId) & " and Activo = 'A'"

            ' If the connection test fails, the failure shows up as an exception from Fill below,
            ' which the Catch turns into IdLicencia "-1".
            ChecarConn(ConnectionStringLicServer)
            cmd = New SqlClient.SqlCommand
            cmd.Connection = connLicSis
            cmd.CommandTimeout = 999
            cmd.CommandText = SQL
            Dim da As New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dr)

            If dr.Rows.Count > 0 Then
                ' Passing "0" as the project makes CDbl(IdProject) > 0 false inside Read, so no
                ' project name is looked up.
                Me.Read(ConnectionStringLicServer, dr.Rows(0)("SerialNumber"), CStr(0))
            Else
                ' The String field receives the text "-1" through implicit conversion. This is the
                ' same not-found marker that Read and ReadLicInfo use.
                _IdLicencia = -1
            End If

        Catch ex As Exception
            _IdLicencia = -1
            MessageBox.Show("Problema al buscar la licencia: " & ex.Message, "Verifique la Licencia del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End Try
        Return

    End Sub


    ''' <summary>
    ''' Fills the object from the license server in four steps: the license row by serial, its
    ''' client, an optional project, and the number of projects under the license. Fields assigned
    ''' before an exception keep their new values, while IdLicencia becomes "-1". Callers therefore
    ''' cannot rely on partially loaded fields after a failure.
    ''' </summary>
    Private Sub Read(ByVal ConnectionStringLicServer As String, ByVal SerialLicense As String, ByVal IdProject As String)
        Dim cmd As SqlClient.SqlCommand, SQL As String
        Dim drLic As DataTable, drCliente As New DataTable
        Dim drProyecto As New DataTable, drCantProyectos As New DataTable
        drLic = New DataTable

        Try
            ' This is a containment match. Serial "AB12" also matches a stored "XAB12Y", and only
            ' the first row returned is used.
            SQL = "Select * from Licencia where SerialNumber like '%' + @Serial + '%'"

            ChecarConn(ConnectionStringLicServer)

            cmd = New SqlClient.SqlCommand
            cmd.Connection = connLicSis
            cmd.CommandTimeout = 999
            cmd.CommandText = SQL
            ' A Nothing serial becomes empty, which turns the pattern into '%%' and matches every
            ' license row.
            cmd.Parameters.AddWithValue("@Serial", If(SerialLicense, String.Empty))
            Dim da As New SqlClient.SqlDataAdapter(cmd)
            da.Fill(drLic)

            ' When no row matches, every field except IdLicencia keeps the value it had before the
            ' call.
            If drLic.Rows.Count <= 0 Then
                _IdLicencia = -1
                Exit Sub
            End If

            ' These assignments convert the row values implicitly. A DBNull in any of these
            ' columns throws, and the Catch then marks the license "-1". Note that EstatusLicencia
            ' comes from isDemo and TipoLicencia comes from SystemKey.
            _IdLicencia = drLic.Rows(0)("Id")
            _IdCliente = drLic.Rows(0)("IdCliente")
            _FechaCaducidad = drLic.Rows(0)("ExpirationDate")
            _MaxProyectos = drLic.Rows(0)("MaxProjectsNumber")
            _MaxUsuarios = drLic.Rows(0)("MaxUserNumber")
            _EstatusLicencia = drLic.Rows(0)("isDemo")
            _FechaUltimaVerificacion = drLic.Rows(0)("LastVerificationDate")
            _TipoLicencia = drLic.Rows(0)("SystemKey")
            _ObjectId = drLic.Rows(0)("ObjectId")
            ' ToString before Trim turns a DBNull into an empty string, so these optional text
            ' columns never fail the read.
            _LicenciaNueva = drLic.Rows(0)("LicenseCode").ToString.Trim()
            _CodigoSeguridad = drLic.Rows(0)("SecurityCode").ToString.Trim()
            _Email = drLic.Rows(0)("Email").ToString.Trim()
            _PreguntaSecreta = drLic.Rows(0)("Question").ToString.Trim()
            _RespuestaSecreta = drLic.Rows(0)("Answer").ToString.Trim()
            _isLibrary = drLic.Rows(0)("isLibrary").ToString.Trim()
            _CreationDate = drLic.Rows(0)("AuthDate")
            _MasterLicense = drLic.Rows(0)("MasterLicense")


            'Carga información del cliente de la licencia
            SQL = "select Id,tClientId from Cliente where Id = " & _IdCliente
            cmd = New SqlClient.SqlCommand
            cmd.Connection = connLicSis
            cmd.CommandTimeout = 999
            cmd.CommandText = SQL
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(drCliente)

            ' When the client row is missing, TipoCliente gets "N/A" and the other client-related
            ' fields keep their previous values.
            If drCliente.Rows.Count > 0 Then
                _TipoCliente = drCliente.Rows(0)("tClientId")
                ' _ClientName is the backing field of the ClientName auto-property, so after Read,
                ' ClientName holds the client's Id, not a name.
                _ClientName = drCliente.Rows(0)("Id")
                If drCliente.Rows(0)("tSponsorId").ToString.Trim.Length > 0 Then
                    _SponsorCode = CInt(drCliente.Rows(0)("tSponsorId").ToString.Trim)
                Else
                    _SponsorCode = 0
                End If

            Else
                _TipoCliente = "N/A"
            End If
            ' "N/A" stays unless a positive project id is found. A non-numeric IdProject makes
            ' CDbl throw, which ends in the Catch.
            _IdProyecto = "N/A"
            If CDbl(IdProject) > 0 Then

                'Si el parametro trajo la clave de un proyecto
                'entonces carga esa clave y busca el nombre del proyecto
                SQL = "select tSAPCode, tName from Proyecto where Id = " & IdProject
                cmd = New SqlClient.SqlCommand
                cmd.Connection = connLicSis
                cmd.CommandTimeout = 999
                cmd.CommandText = SQL
                da = New SqlClient.SqlDataAdapter(cmd)
                da.Fill(drProyecto)

                ' For example, with IdProject "15" and a Proyecto row with Id 15, IdProyecto
                ' becomes "15" and NombreProyecto becomes that row's tName.
                If drProyecto.Rows.Count > 0 Then
                    _IdProyecto = IdProject
                    _NombreProyecto = drProyecto.Rows(0)("tName")
                Else
                    'No encontró el proyecto de la licencia
                    _IdProyecto = "N/A"
                End If
            End If


            'Busca cuantos proyectos existen para la licencia
            SQL = "Select count(*) as Cont from Proyecto where IdLicencia = " & _IdLicencia
            ' Counts every Proyecto row whose IdLicencia equals this license's Id. Three such rows
            ' give NumProyectos = 3.
            cmd = New SqlClient.SqlCommand
            cmd.Connection = connLicSis
            cmd.CommandTimeout = 999
            cmd.CommandText = SQL
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(drCantProyectos)

            If drCantProyectos.Rows.Count > 0 Then
                _NumProyectos = CInt(drCantProyectos.Rows(0)("Cont"))
            End If


        Catch ex As Exception
            _IdLicencia = -1
            MessageBox.Show("Problema al buscar la licencia: " & ex.Message, "Verifique la Licencia del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End Try

    End Sub

    ''' <summary>
    ''' Writes a single row into the local Licencia table through SqlHelper, encrypting every value
    ''' with the String overload of ConvertToEncrypt. ReadLicInfo reverses this column by column, so
    ''' the two must keep the same column-to-field pairing.
    ''' </summary>
    Private Function InsertLicenseLocal() As Boolean

        Try
            ' The two dates are first formatted by the Date overload as dd/MM/yyyy (the 5th of
            ' March becomes "05/03/" plus the year) and then encrypted. ReadLicInfo decrypts the
            ' text and parses it with the same pattern.
            SqlHelper.ExecuteNonQuery("INSERT INTO Licencia (IdLicencia, IdCliente, tTipoCliente" & _
            ", tIdProyecto, tNombreProyecto, FechaCaducidad, MaxProyectos, MaxUsuarios" & _
            ", StatusLicencia, fUltimaVerificacion, TipoLicencia, ObjectId, isLibrary" & _
            ") Values ('" & Me.ConvertToEncrypt(_IdLicencia) & "','" & Me.ConvertToEncrypt(_IdCliente) & "','" & Me.ConvertToEncrypt(_TipoCliente) & _
            "','" & Me.ConvertToEncrypt(_IdProyecto) & "','" & Me.ConvertToEncrypt(_NombreProyecto) & "','" & Me.ConvertToEncrypt(Me.ConvertToEncrypt(_FechaCaducidad)) & _
            "','" & Me.ConvertToEncrypt(_MaxProyectos) & "','" & Me.ConvertToEncrypt(_MaxUsuarios) & _
            "','" & Me.ConvertToEncrypt(_EstatusLicencia) & "','" & Me.ConvertToEncrypt(Me.ConvertToEncrypt(_FechaUltimaVerificacion)) & "','" & Me.ConvertToEncrypt(_TipoLicencia) & _
            "','" & Me.ConvertToEncrypt(_ObjectId) & "','" & Me.ConvertToEncrypt(_isLibrary) & _
            "')", _ConnectionString)

            ' True only means the statement raised no exception. Errors are shown to the user
            ' rather than rethrown.
            Return True
        Catch ex As System.Exception
            MessageBox.Show("Ocurrio un problema al guardar los datos de la Licencia: " & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Rewrites every encrypted column with the same encoding InsertLicenseLocal uses, so
    ''' ReadLicInfo reads the row the same way whichever method wrote it.
    ''' </summary>
    Private Function UpdateLicenseLocal() As Boolean

        Try
            Me.ConvertToEncrypt(_FechaCaducidad)
            Me.ConvertToEncrypt(_FechaUltimaVerificacion)

            SqlHelper.ExecuteNonQuery("UPDATE Licencia " & _
                   "SET IdLicencia = '" & Me.ConvertToEncrypt(_IdLicencia) & "', IdCliente = '" & Me.ConvertToEncrypt(_IdCliente) & "', tTipoCliente = '" & Me.ConvertToEncrypt(_TipoCliente) & _
                   "', tIdProyecto = '" & Me.ConvertToEncrypt(_IdProyecto) & "', tNombreProyecto = '" & Me.ConvertToEncrypt(_NombreProyecto) & "', FechaCaducidad = '" & Me.ConvertToEncrypt(Me.ConvertToEncrypt(_FechaCaducidad)) & _
                   "', MaxProyectos = '" & Me.ConvertToEncrypt(_MaxProyectos) & "', MaxUsuarios = '" & Me.ConvertToEncrypt(_MaxUsuarios) & _
                   "', StatusLicencia = '" & Me.ConvertToEncrypt(_EstatusLicencia) & "', fUltimaVerificacion = '" & Me.ConvertToEncrypt(Me.ConvertToEncrypt(_FechaUltimaVerificacion)) & "', TipoLicencia = '" & Me.ConvertToEncrypt(_TipoLicencia) & _
                   "', ObjectId = '" & Me.ConvertToEncrypt(_ObjectId) & "', isLibrary = '" & Me.ConvertToEncrypt(_isLibrary) & _
                   "' WHERE IdLicencia = 1 ", _ConnectionString)

            ' As with the insert, True means no exception was raised. The number of rows changed
            ' is not checked.
            Return True
        Catch ex As System.Exception
            MessageBox.Show("Ocurrio un problema al actualizar los datos de la Licencia: " & ex.Message & ex.StackTrace)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Chooses between update and insert by whether the local Licencia table already has any row,
    ''' which keeps a project database to a single license row once it exists.
    ''' </summary>
    Public Function SaveLicInfo() As Boolean

        Dim tmp As New CLS_DATA
        Dim sdsLicencias As New DataSet("rg_Licencia")

        Try
            'Verifica que la tabla exista
            tmp.SetConnection_(_ConnectionString)
            ' If the table does not exist yet, this Fill throws and the method returns False.
            ' Callers therefore run CreateLicTable first.
            tmp.SetDataAdapter_("SELECT * FROM Licencia")
            tmp.DataAdapter.Fill(sdsLicencias, "Licencia")
            If sdsLicencias.Tables("Licencia").Rows.Count > 0 Then Return Me.UpdateLicenseLocal()

            Return Me.InsertLicenseLocal()

        Catch ex As Exception
            MessageBox.Show("Ocurrio un problema al guardar o actualizar los datos de la Licencia: " & ex.Message, "Verifique la Licencia del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Creates the local Licencia table with varchar columns wide enough for encrypted text. Any
    ''' exception, including the table already existing, gives False. Callers invoke this
    ''' unconditionally before SaveLicInfo and ignore the result.
    ''' </summary>
    Public Function CreateLicTable() As Boolean
        'crea la tabla de licencias.
        Try
            SqlHelper.ExecuteNonQuery("" & _
               "CREATE TABLE Licencia (" & _
               "[IdLicencia] [varchar](100) NOT NULL," & _
               "[tClavelicencia] [varchar](50) NULL," & _
               "[IdCliente] [varchar](100) NULL," & _
               "[tTipoCliente] [varchar](100) NULL," & _
               "[tCodigoLicencia] [varchar](4) NULL," & _
               "[IdProyecto] [varchar](100) NULL," & _
               "[tIdproyecto] [varchar](100) NULL," & _
               "[tNombreProyecto] [varchar](200) NULL," & _
               "[FechaCaducidad] [varchar](50) NULL," & _
               "[MaxProyectos] [varchar](50) NULL," & _
               "[MaxUsuarios] [varchar](50) NULL," & _
               "[StatusLicencia] [varchar](50) NULL," & _
               "[fUltimaVerificacion] [varchar](50) NULL," & _
               "[TipoLicencia] [varchar](50) NULL," & _
               "[LicenciaNueva] [varchar](500) NULL," & _
               "[CodigoSeguridad] [varchar](50) NULL," & _
               "[Email] [varchar](50) NULL," & _
               "[PreguntaSecreta] [varchar](50) NULL," & _
               "[RespuestaSecreta] [varchar](50) NULL," & _
               "[ObjectId] [varchar](500) NULL," & _
               "[isLibrary] [varchar](100) NULL" & _
            ") ON [PRIMARY]", _ConnectionString)

            Return True
        Catch ex As System.Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reads the local encrypted row back into the object, decrypting each column and parsing both
    ''' dates. It returns False, with IdLicencia "-1", when no row matches or any step throws.
    ''' </summary>
    Public Function ReadLicInfo(ByVal ObjectId As String) As Boolean
        Dim tmp As New CLS_DATA
        Dim objetoId As String
        Dim fechaultima As String
        Dim sdsLicencias As New DataSet("rg_Licencia")

        Try
            ' The lookup compares ciphertext, so it can only find the row if
            ' CLS_Encryption.Encrypt produces the same text for the same ObjectId that
            ' InsertLicenseLocal stored.
            objetoId = Me.ConvertToEncrypt(ObjectId)

            tmp.SetConnection_(_ConnectionString)
            ' A prefix match on the encrypted ObjectId. The first matching row wins.
            tmp.SetDataAdapter_("SELECT * FROM Licencia where ObjectId like '" & objetoId & "%'")
            tmp.DataAdapter.Fill(sdsLicencias, "Licencia")
            If sdsLicencias.Tables("Licencia").Rows.Count <= 0 Then
                _IdLicencia = -1
                Return False
            End If

            ' Apart from isLibrary, column values go straight into the String parameter, so a
            ' DBNull column throws and lands in the Catch.
            _IdLicencia = Me.DeConvertToEncrypt(sdsLicencias.Tables("Licencia").Rows(0)("IdLicencia"))
            _IdCliente = Me.DeConvertToEncrypt(sdsLicencias.Tables("Licencia").Rows(0)("IdCliente"))
            _TipoCliente = Me.DeConvertToEncrypt(sdsLicencias.Tables("Licencia").Rows(0)("tTipoCliente"))
            _IdProyecto = Me.DeConvertToEncrypt(sdsLicencias.Tables("Licencia").Rows(0)("tIdProyecto"))
            _NombreProyecto = Me.DeConvertToEncrypt(sdsLicencias.Tables("Licencia").Rows(0)("tNombreProyecto"))
            fechaultima = Me.DeConvertToEncrypt(sdsLicencias.Tables("Licencia").Rows(0)("FechaCaducidad"))
            ' The date was stored as encrypted dd/MM/yyyy text. After decryption, ParseExact with
            ' exactly that pattern rebuilds the Date and throws FormatException for any other
            ' layout.
            _FechaCaducidad = Me.DeConvertToEncrypt_Date(fechaultima)
            _MaxProyectos = Me.DeConvertToEncrypt(sdsLicencias.Tables("Licencia").Rows(0)("MaxProyectos"))
            _MaxUsuarios = Me.DeConvertToEncrypt(sdsLicencias.Tables("Licencia").Rows(0)("MaxUsuarios"))
            _EstatusLicencia = Me.DeConvertToEncrypt(sdsLicencias.Tables("Licencia").Rows(0)("StatusLicencia"))
            fechaultima = Me.DeConvertToEncrypt(sdsLicencias.Tables("Licencia").Rows(0)("fUltimaVerificacion"))


            _FechaUltimaVerificacion = Me.DeConvertToEncrypt_Date(fechaultima)
            _TipoLicencia = Me.DeConvertToEncrypt(sdsLicencias.Tables("Licencia").Rows(0)("TipoLicencia"))
            _ObjectId = Me.DeConvertToEncrypt(sdsLicencias.Tables("Licencia").Rows(0)("ObjectId"))
            ' ToString lets a NULL isLibrary column decrypt as an empty string instead of failing.
            _isLibrary = Me.DeConvertToEncrypt(sdsLicencias.Tables("Licencia").Rows(0)("isLibrary").ToString)
            Return True
        Catch ex As Exception
            _IdLicencia = -1
            MessageBox.Show("Problema al buscar la licencia: " & ex.Message, "Verifique la Licencia del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False
        End Try

    End Function

    'Funcion que valida la licencia.
    Public Function ValidateLicInfo() As Integer

        ' A license whose expiration is still in the future returns 0 at once. Otherwise the
        ' result grades how many months have passed since FechaUltimaVerificacion.
        Dim CurrentDate As Date = Now
        Dim MonthAmout As Long

        If Me.FechaCaducidad > CurrentDate Then
            Return 0
        End If
        ' DateDiff by month counts calendar month boundaries crossed, and Math.Abs makes the order
        ' irrelevant. For example, a verification made four calendar months ago gives 4, which
        ' falls in the "3 to under 6" band and returns 2.
        MonthAmout = Math.Abs(DateDiff(DateInterval.Month, CurrentDate, Me.FechaUltimaVerificacion))
        If MonthAmout < 3 Then
            Return 1 '1=Menor a 3 meses
        ElseIf MonthAmout < 6 Then
            Return 2 '2=De 3 a menos de 6 meses
        End If
        Return 3 '3=6 meses o más

    End Function

    ''' <summary>
    ''' String overload. Overload resolution picks it for text arguments, while Date arguments go to
    ''' the formatting overload below.
    ''' </summary>
    Private Function ConvertToEncrypt(ByVal Value As String) As String
        Dim tmp As String = Value
        Return CLS_Encryption.Encrypt(tmp)
    End Function

    Private Function DeConvertToEncrypt(ByVal Value As String) As String
        Dim tmp As String = Value
        Return CLS_Encryption.Decrypt(tmp)
    End Function

    ''' <summary>
    ''' Despite its name, this overload only formats the Date as dd/MM/yyyy text. Callers that want
    ''' it encrypted wrap it in the String overload.
    ''' </summary>
    Private Function ConvertToEncrypt(ByVal Value As Date) As String
        Dim tmp As Date = Value
        Return Format(tmp, "dd/MM/yyyy")
    End Function

    ''' <summary>
    ''' Inverse of the Date overload. The text must be exactly dd/MM/yyyy.
    ''' </summary>
    Private Function DeConvertToEncrypt_Date(ByVal Value As String) As Date
        Dim tmp As String = Value
        Return DateTime.ParseExact(tmp, "dd/MM/yyyy", System.Globalization.CultureInfo.CurrentCulture)
    End Function

    ''' <summary>
    ''' Month-first text used when writing dates into the license server's tables, as InsertLic
    ''' does. The local table uses the day-first form instead.
    ''' </summary>
    Private Shared Function ConvertToDate_Db(ByVal Value As Date) As String
        Dim tmp As Date = Value
        Return Format(tmp, "MM/dd/yyyy")
    End Function

    ''' <summary>
    ''' Points the shared connLicSis at cs and proves it can open. It returns True on success and
    ''' False on any failure.
    ''' </summary>
    Private Shared Function ChecarConn(ByVal cs As String) As Boolean
        Try
            Try
                ' The connection string can only be changed while the connection is closed, which
                ' is why it is closed again right after the test.
                connLicSis.ConnectionString = cs
                connLicSis.Open()
                connLicSis.Close()
            Catch ex As Exception
                ' The inner Catch takes every exception from these three calls, so a failure
                ' returns False here without showing a message.
                Return False
            End Try
        Catch ex As Exception
            MessageBox.Show("Problema al conectar con la base de datos. Verifique su conexión o los parámetros de conexión.", "¡Atención!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
        Return True
    End Function
#End Region

#Region "SharedMethods"
    ''' <summary>
    ''' Validates a serial against the license server and returns one of the listed codes. It also
    ''' sets the configuration's connection strings as a side effect, so the global configuration is
    ''' populated even when validation fails. The checks run in a fixed order: existence, active
    ''' flag, license code, security code, then expiry. The first failing check decides the code.
    ''' </summary>
    Public Shared Function LicenciaValida(ByRef CONFIG As CLS_Config99, ByVal gSistema As String, ByVal Serial As String _
                                          , ByVal SecurityCode As String, ByRef licenseCode As String, ByRef LicenseObjectId As String, ByRef isMasterLicense As Integer) As Integer

        ' #####################################################################
        ' Returns: -1 = No hay conexion a la BD de Licencias
        '           0 = Licencia válida
        '           1 = Licencia caducada
        '           2 = Falta de pago
        '           3 = Licencia no existe
        '           4 = Codigo de seguridad no es valido
        '           5 = Licencia no activa
        ' #####################################################################
        'Valida la Licencia
        Dim cm1 As System.Data.SqlClient.SqlCommand
        Dim da1 As System.Data.SqlClient.SqlDataAdapter
        Dim dt1 As System.Data.DataTable

        dt1 = New System.Data.DataTable
        ' Cleared up front so callers see an empty licenseCode on every path that fails before a
        ' row is found. LicenseObjectId and isMasterLicense are only written when a row exists.
        licenseCode = String.Empty
        Try

            ' Values read here feed the connection strings that follow, so this call must come
            ' before any of them are used.
            CONFIG.Read()

            CONFIG.CONN_STRING_SIST = CONFIG.WelraviaConnectionString
            CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
            CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString

            ' Or evaluates all four Trim calls, and Trim(Nothing) returns an empty string. A
            ' missing setting therefore counts as blank and selects the built-in fallback string.
            If Trim(CONFIG.LicenseServer) = String.Empty Or Trim(CONFIG.LicenseUsername) = String.Empty Or Trim(CONFIG.LicensePassword) = String.Empty Or Trim(CONFIG.DbLicense) = String.Empty Then
                CONFIG.CONN_STRING_LICENSE = claveWelravia
            Else
                CONFIG.CONN_STRING_LICENSE = CONFIG.LicenseConnectionString
            End If
            CONFIG.CLAVE_SISTEMA = gSistema
            ' The same connection strings and system key are copied onto [GLOBAL].CONFIG, so code
            ' reading the global configuration sees the values chosen here.
            [GLOBAL].CONFIG.CONN_STRING_SIST = CONFIG.WelraviaConnectionString
            [GLOBAL].CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
            [GLOBAL].CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString
            [GLOBAL].CONFIG.CLAVE_SISTEMA = gSistema
            [GLOBAL].CONFIG.DbPass = CONFIG.DbPass
            ' Besides testing, this sets connLicSis to the license string that the query below
            ' runs on.
            If Not ChecarConn(CONFIG.CONN_STRING_LICENSE) Then
                Return -1
            End If
            ' A prefix match: serial "AB" would also select a stored "AB12". Only the first
            ' returned row is evaluated.
            Dim sql As String = "" & _
                                 "select L.Id, L.ClaveSistema, L.LicenseCode, L.ObjectId," & _
                                 "L.SecurityCode, L.SystemKey, L.AuthDate,L.MasterLicense, L.isDemo " & _
                                 " from Licencia as L where L.SerialNumber like @Serial + '%'"
            cm1 = New System.Data.SqlClient.SqlCommand
            cm1.Connection = connLicSis
            cm1.CommandTimeout = 999
            cm1.CommandText = sql
            cm1.Parameters.AddWithValue("@Serial", If(Serial, String.Empty))
            da1 = New System.Data.SqlClient.SqlDataAdapter(cm1)
            da1.Fill(dt1)
            If dt1.Rows.Count > 0 Then
                ' licenseCode receives the license's server Id. The other ByRef outputs are
                ' converted implicitly from the row.
                licenseCode = dt1.Rows(0)("Id")
                LicenseObjectId = dt1.Rows(0)("ObjectId")
                isMasterLicense = dt1.Rows(0)("MasterLicense")
                ' Any isDemo value other than "A" yields 5. A DBNull here makes the comparison
                ' throw, and the Catch returns -1.
                If (dt1.Rows(0)("isDemo") = "A") Then
                    ' A LicenseCode other than "A" is reported as 1, before the security code is
                    ' even compared.
                    If (Not dt1.Rows(0)("LicenseCode").ToString.Trim() = "A") Then
                        Return 1
                    End If


                    ' Both sides are trimmed, so surrounding spaces never cause a mismatch. A
                    ' Nothing SecurityCode argument throws and returns -1 through the Catch.
                    If (Not (dt1.Rows(0)("SecurityCode").ToString.Trim() = SecurityCode.Trim())) Then
                        Return 4
                    End If

                    Dim AuthDate, ToDay As DateTime
                    Dim datePart As DateInterval
                    datePart = DateInterval.Day

                    If dt1.Rows(0)("SystemKey").ToString.Trim() = "A" Then  'Es demo
                        ToDay = dt1.Rows(0)("AuthDate")
                        ' Licenses whose SystemKey is "A" get a deadline 90 days after AuthDate.
                        ' With AuthDate 91 days ago, the deadline fell yesterday and the result is
                        ' 2.
                        AuthDate = DateAdd(datePart, 90, ToDay)
                    Else
                        AuthDate = dt1.Rows(0)("ExpirationDate")
                    End If

                    ' Compare is negative only when the deadline is earlier than now. A deadline
                    ' equal to or after the current moment returns 0.
                    If (System.DateTime.Compare(AuthDate, Now) < 0) Then
                        Return 2
                    Else

                        Return 0

                    End If

                Else
                    Return 5
                End If
            Else
                Return 3
            End If

        Catch ex As Exception
            MessageBox.Show("Problema al validar la licencia: " & ex.Message, "Verifique la Licencia del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Looks the license up by its number, then hands off to the serial overload so that every
    ''' status code comes from the same checks. That overload repeats the configuration and
    ''' connection steps.
    ''' </summary>
    Public Shared Function LicenciaValida(ByRef CONFIG As CLS_Config99, ByVal gSistema As String, ByVal SerialId As Integer _
                                      , ByRef licenseCode As String, ByRef LicenseObjectId As String, ByRef isMasterLicense As Integer) As Integer

        ' #####################################################################
        ' Returns: -1 = No hay conexion a la BD de Licencias o la licencia no existe
        '           0 = Licencia válida
        '           1 = Licencia caducada
        '           2 = Falta de pago
        '           3 = Licencia no existe
        '           4 = Codigo de seguridad no es valido
        '           5 = Licencia no activa
        ' #####################################################################
        'Valida la Licencia
        Dim cm1 As System.Data.SqlClient.SqlCommand
        Dim da1 As System.Data.SqlClient.SqlDataAdapter
        Dim dt1 As System.Data.DataTable

        dt1 = New System.Data.DataTable

        Try
            CONFIG.Read()

            CONFIG.CONN_STRING_SIST = CONFIG.WelraviaConnectionString
            CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
            CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString

            If Trim(CONFIG.LicenseServer) = String.Empty Or Trim(CONFIG.LicenseUsername) = String.Empty Or Trim(CONFIG.LicensePassword) = String.Empty Or Trim(CONFIG.DbLicense) = String.Empty Then
                CONFIG.CONN_STRING_LICENSE = claveWelravia
            Else
                CONFIG.CONN_STRING_LICENSE = CONFIG.LicenseConnectionString
            End If
            CONFIG.CLAVE_SISTEMA = gSistema
            [GLOBAL].CONFIG.CONN_STRING_SIST = CONFIG.WelraviaConnectionString
            [GLOBAL].CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
            [GLOBAL].CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString
            [GLOBAL].CONFIG.CLAVE_SISTEMA = gSistema
            [GLOBAL].CONFIG.DbPass = CONFIG.DbPass
            If Not ChecarConn(CONFIG.CONN_STRING_LICENSE) Then
                ' On this path licenseCode becomes "N/A", unlike the serial overload, which leaves
                ' it empty.
                licenseCode = "N/A"
                Return -1
            Else
                ' ChecarConn has already set connLicSis to this string. This repeats the
                ' open/close so a second failure is reported to the user with a connection warning
                ' before returning -1.
                Try

                    connLicSis.ConnectionString = CONFIG.CONN_STRING_LICENSE
                    connLicSis.Open()
                    connLicSis.Close()
                Catch ex As Exception
                    MessageBox.Show("No se pudo conectar al servidor de licencias. Verifique su conección a internet o la configuraciòn del servidor.", "Conection Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return -1
                End Try
            End If
            Dim sql As String = "" & _
                                 "select L.Id as IdLicencia, L.ClaveSistema, L.LicenseCode, L.ObjectId," & _
                                 "L.SecurityCode, L.SystemKey, L.AuthDate,L.MasterLicense,L.isDemo " & _
                                 " from Licencia as L where L.SerialNumber like " & CStr(SerialId)
            cm1 = New System.Data.SqlClient.SqlCommand
            cm1.Connection = connLicSis
            cm1.CommandTimeout = 999
            cm1.CommandText = sql
            da1 = New System.Data.SqlClient.SqlDataAdapter(cm1)
            da1.Fill(dt1)
            If dt1.Rows.Count > 0 Then
                Dim Serial As String
                Dim SecurityCode As String
                Serial = dt1.Rows(0)("SerialNumber")
                SecurityCode = dt1.Rows(0)("SecurityCode")
                Return LicenciaValida(CONFIG, gSistema, Serial, SecurityCode, licenseCode, LicenseObjectId, isMasterLicense)
            Else
                ' A missing license returns -1 here, never 3.
                Return -1

            End If

        Catch ex As Exception
            MessageBox.Show("Problema al validar la licencia: " & ex.Message, "Verifique la Licencia del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return -1
        End Try

    End Function


    ''' <summary>
    ''' Deactivates the license whose server Id is LicenseCode, if it is still active, and then
    ''' deactivates the licenses linked to it through InternalLicense. Returns True once both calls
    ''' finish without an exception.
    ''' </summary>
    Public Shared Function SuspendLicense(ByRef CONFIG As CLS_Config99, ByVal LicenseCode As String) As Boolean

        Try
            CONFIG.Read()

            CONFIG.CONN_STRING_SIST = CONFIG.WelraviaConnectionString
            CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
            CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString

            ' Same choice as in LicenciaValida: the configured license server if all four settings
            ' are present, otherwise the built-in fallback.
            If Trim(CONFIG.LicenseServer) = String.Empty Or Trim(CONFIG.LicenseUsername) = String.Empty Or Trim(CONFIG.LicensePassword) = String.Empty Or Trim(CONFIG.DbLicense) = String.Empty Then
                CONFIG.CONN_STRING_LICENSE = claveWelravia
            Else
                CONFIG.CONN_STRING_LICENSE = CONFIG.LicenseConnectionString
            End If
            ' LicenseCode is placed directly in the statement, so it must be the numeric Id text.
            SqlHelper.ExecuteNonQuery("UPDATE Licencia set Activo='I' where Id = " & LicenseCode & " and Activo = 'A'", CONFIG.CONN_STRING_LICENSE)
            ' Its Boolean result is not used, so SuspendLicense's result reflects only whether an
            ' exception occurred.
            UpdateLibraryStatus(LicenseCode, CONFIG.CONN_STRING_LICENSE)
            Return True
        Catch ex As Exception
            MessageBox.Show("Problema al suspender licencia: " & ex.Message)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Marks active licenses that point to licenseId through InternalLicense as inactive. Each row
    ''' the command returns then drives a refresh of the local Licencia table in that row's project
    ''' database, following the same steps as ReplicateLicenseChanges.
    ''' </summary>
    Private Shared Function UpdateLibraryStatus(ByVal licenseId As String, ByVal connString As String) As Boolean

        Dim drLic As New DataTable
        ' Sets the shared connLicSis used by the command below. The test result itself is ignored.
        ChecarConn(connString)
        Try
            Dim dateNow As Date = Now
            Dim sql As String = "update Licencia set  " &
                                "Activo = 'I' where InternalLicense = @LicenseId and Activo = 'A'"

            Dim cm As New SqlClient.SqlCommand
            cm.Connection = connLicSis
            cm.CommandTimeout = 999
            cm.CommandText = sql
            cm.Parameters.AddWithValue("@LicenseId", If(licenseId, String.Empty))
            Dim da As New SqlClient.SqlDataAdapter(cm)
            ' Fill executes the UPDATE, and whatever rows it returns are copied into drLic for the
            ' loop.
            da.Fill(drLic)
            Dim licNumber As Integer = drLic.Rows.Count
            Dim i As Integer
            ' Rows are read as i - 1 because the loop counts from 1. With zero rows the body never
            ' runs.
            For i = 1 To licNumber
                Dim licInfo As New CLS_LIC_LOCAL
                ' Each local copy is tagged with the suspended license's Id rather than an Id from
                ' the row.
                licInfo.IdLicencia = licenseId
                licInfo.IdCliente = drLic.Rows(i - 1)("IdCliente")
                licInfo.TipoCliente = drLic.Rows(i - 1)("tTipoCliente")
                licInfo.IdProyecto = drLic.Rows(i - 1)("IdProyecto")
                licInfo.NombreProyecto = drLic.Rows(i - 1)("tNombreProyecto")
                licInfo.FechaCaducidad = drLic.Rows(i - 1)("FechaCaducidad")
                licInfo.MaxProyectos = drLic.Rows(i - 1)("MaxProyectos")
                licInfo.MaxUsuarios = drLic.Rows(i - 1)("MaxUsuarios")
                licInfo.EstatusLicencia = drLic.Rows(i - 1)("StatusLicencia")
                licInfo.FechaUltimaVerificacion = drLic.Rows(i - 1)("fUltimaVerificacion")
                licInfo.TipoLicencia = drLic.Rows(i - 1)("TipoLicencia")
                licInfo.ObjectId = drLic.Rows(i - 1)("ObjectId")
                licInfo.isLibrary = drLic.Rows(i - 1)("isLibrary").ToString.Trim

                ' Each row carries its own project server, database, user and password, so every
                ' iteration writes to a different database.
                Dim strConnectionLocal As String = "Data Source=" & drLic.Rows(i - 1)("tServerPath") & ";Initial Catalog=" &
                drLic.Rows(i - 1)("tDatabase") & ";Persist Security Info=True;User ID=" &
                drLic.Rows(i - 1)("tUserName") & ";Password=" & drLic.Rows(i - 1)("tPassword")

                ' The open/close test keeps an unreachable project database from reaching
                ' CreateLicTable. Any failure here or in the writes is reported with the server
                ' path, and the loop moves on to the next row.
                Try
                    Dim sqlCon As New SqlClient.SqlConnection(strConnectionLocal)
                    sqlCon.Open()
                    sqlCon.Close()
                    licInfo.ConnectionString = strConnectionLocal
                    ' CreateLicTable must run before SaveLicInfo because SaveLicInfo selects from
                    ' the table first. It returns False once the table exists, which is expected.
                    licInfo.CreateLicTable()
                    licInfo.SaveLicInfo()
                    licInfo = Nothing
                Catch ex As Exception
                    MessageBox.Show("No pude actualizar la licencia del Proyecto " & drLic.Rows(i - 1)("tServerPath").ToString(), "Actualización de Licencia", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try

            Next

            Dim DateNowFin As Date = Now
        Catch ex As Exception
            MessageBox.Show("Ocurrio el siguiente problema: " & ex.Message, "Verifique la Licencia del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False
        End Try

    End Function
    'Actualiza las licencias de un proyecto. Se usa para las modificaciones de licencias
    Public Shared Function ReplicateLicenseChanges(ByVal ProjectId As Integer, ByVal ConnectionStringLicServer As String) As Boolean
        Dim drLic As New DataTable
        ' Sets the shared connLicSis that the command below runs on.
        ChecarConn(ConnectionStringLicServer)
        Try
            Dim dateNow As Date = Now

            ' Aliases rename server columns to the local-table field names read in the loop.
            ' Licencia joins Cliente where the license's IdCliente equals the client's tSAPCode,
            ' and ProjectId is an Integer, so it concatenates as digits. Only active licenses are
            ' replicated.
            Dim sql As String = "select l.tClaveLicencia as IdLicencia, l.IdCliente as IdCliente, c.tTipoCliente as tTipoCliente, l.tCodigoLicencia as IdProyecto, l.tTituloLicencia as tNombreProyecto," & _
                                "l.dtFechaCaducidad as FechaCaducidad, l.tProyectosLicencia as MaxProyectos, l.tUsuariosLicencia as MaxUsuarios, " & _
                                "l.tStatus as StatusLicencia, l.dtFechaUltimaVerificacion as fUltimaVerificacion, l.tTipoLicencia as TipoLicencia, " & _
                                "l.tTituloLicencia as tNombreProyecto, l.tServerPath, l.tDatabase, l.tUserName, l.tPassword, l.ObjectId, l.isLibrary " & _
                                "from Licencia as L, Cliente as c where l.IdCliente=c.tSAPCode and l.tCodigoLicencia=" & ProjectId & " and Activo = 'A'"
            Dim cm As New SqlClient.SqlCommand
            cm.Connection = connLicSis
            cm.CommandTimeout = 999
            cm.CommandText = sql
            Dim da As New SqlClient.SqlDataAdapter(cm)
            da.Fill(drLic)
            Dim licNumber As Integer = drLic.Rows.Count
            Dim i As Integer
            ' For each license of the project, this builds an object from the row, opens that
            ' row's project database, and rewrites its local encrypted copy. A failure in one
            ' database does not stop the others.
            For i = 1 To licNumber
                Dim licInfo As New CLS_LIC_LOCAL
                licInfo.IdLicencia = drLic.Rows(i - 1)("IdLicencia")
                licInfo.IdCliente = drLic.Rows(i - 1)("IdCliente")
                licInfo.TipoCliente = drLic.Rows(i - 1)("tTipoCliente")
                licInfo.IdProyecto = drLic.Rows(i - 1)("IdProyecto")
                licInfo.NombreProyecto = drLic.Rows(i - 1)("tNombreProyecto")
                licInfo.FechaCaducidad = drLic.Rows(i - 1)("FechaCaducidad")
                licInfo.MaxProyectos = drLic.Rows(i - 1)("MaxProyectos")
                licInfo.MaxUsuarios = drLic.Rows(i - 1)("MaxUsuarios")
                licInfo.EstatusLicencia = drLic.Rows(i - 1)("StatusLicencia")
                licInfo.FechaUltimaVerificacion = drLic.Rows(i - 1)("fUltimaVerificacion")
                licInfo.TipoLicencia = drLic.Rows(i - 1)("TipoLicencia")
                licInfo.ObjectId = drLic.Rows(i - 1)("ObjectId")
                licInfo.isLibrary = drLic.Rows(i - 1)("isLibrary").ToString.Trim

                ' The connection string is assembled from the row's server path, database, user
                ' and password.
                Dim strConnectionLocal As String = "Data Source=" & drLic.Rows(i - 1)("tServerPath") & ";Initial Catalog=" & _
                drLic.Rows(i - 1)("tDatabase") & ";Persist Security Info=True;User ID=" & _
                drLic.Rows(i - 1)("tUserName") & ";Password=" & drLic.Rows(i - 1)("tPassword")

                Try
                    Dim sqlCon As New SqlClient.SqlConnection(strConnectionLocal)
                    sqlCon.Open()
                    sqlCon.Close()
                    licInfo.ConnectionString = strConnectionLocal
                    ' Creates the table if needed, then inserts or updates, because SaveLicInfo
                    ' fails on a database that has no Licencia table.
                    licInfo.CreateLicTable()
                    licInfo.SaveLicInfo()
                    licInfo = Nothing
                Catch ex As Exception
                    MessageBox.Show("No pude actualizar la licencia del Proyecto " & drLic.Rows(i - 1)("tServerPath").ToString(), "Actualización de Licencia", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try

            Next

            Dim DateNowFin As Date = Now
        Catch ex As Exception
            MessageBox.Show("Ocurrio el siguiente problema: " & ex.Message, "Verifique la Licencia del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Writes the security code, e-mail and secret question and answer back to the active server
    ''' license with LicenseObject's IdLicencia, using parameters.
    ''' </summary>
    Public Shared Function UpdateSecurityData(ByRef CONFIG As CLS_Config99, ByVal LicenseObject As CLS_LIC_LOCAL) As Boolean

        Try
            CONFIG.Read()

            CONFIG.CONN_STRING_SIST = CONFIG.WelraviaConnectionString
            CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
            CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString

            If Trim(CONFIG.LicenseServer) = String.Empty Or Trim(CONFIG.LicenseUsername) = String.Empty Or Trim(CONFIG.LicensePassword) = String.Empty Or Trim(CONFIG.DbLicense) = String.Empty Then
                CONFIG.CONN_STRING_LICENSE = claveWelravia
            Else
                CONFIG.CONN_STRING_LICENSE = CONFIG.LicenseConnectionString
            End If
            ' CodigoSeguridad is trimmed without a Nothing check, so a Nothing value throws and
            ' returns False. The other values fall back to empty strings.
            ExecuteWithParameters("UPDATE Licencia SET SecurityCode = @SecurityCode, Email = @Email, Question = @Question, Answer = @Answer" _
                                  & " WHERE Id = @Id and Activo = 'A'", CONFIG.CONN_STRING_LICENSE _
                                  , New SqlClient.SqlParameter("@SecurityCode", LicenseObject.CodigoSeguridad.Trim) _
                                  , New SqlClient.SqlParameter("@Email", If(LicenseObject.Email, String.Empty)) _
                                  , New SqlClient.SqlParameter("@Question", If(LicenseObject.PreguntaSecreta, String.Empty)) _
                                  , New SqlClient.SqlParameter("@Answer", If(LicenseObject.RespuestaSecreta, String.Empty)) _
                                  , New SqlClient.SqlParameter("@Id", If(LicenseObject.IdLicencia, String.Empty)))

            ' The affected-row count from ExecuteWithParameters is not examined, so True only
            ' means no exception occurred.
            Return True

        Catch ex As Exception
            MessageBox.Show("There was an error updating security data:" & ex.Message)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Checks run in order, and the first failure appends one message line to ans and returns
    ''' False, so ans holds at most one message. There is no Try here, so a Nothing ClientCode,
    ''' ClientName or ClientEmail throws to the caller.
    ''' </summary>
    Public Shared Function isValidForInsert(ByVal licInfo As CLS_LIC_LOCAL, ByRef ans As String) As Boolean

        Dim ToDay As Date = Now
        ans = String.Empty
        Dim datePart As DateInterval = DateInterval.Day
        Dim dias_caducidad As Long

        ' isUnique catches its own errors and returns False, so a license-server error also ends
        ' validation with this message.
        If Not isUnique(licInfo) Then
            ans &= "La licencia no es valida" & vbNewLine
            Return False

        End If

        ' Now Validate Expiration Date
        dias_caducidad = DateDiff(datePart, ToDay, licInfo.FechaCaducidad)
        ' The difference counts days from today to FechaCaducidad. An expiration 10 days ago gives
        ' -10 and is rejected as expired, 600 days ahead is rejected as too far out, and anything
        ' from 0 to 540 passes.
        If dias_caducidad < 0 Then
            ans &= "La licencia ya caducó" & vbNewLine
            Return False

        ElseIf dias_caducidad > 540 Then  ' Avoid wrong expiration date 18 months = 540 days
            ans &= "Fecha de caducidad no puede exceder de un año y medio" & vbNewLine
            Return False
        End If

        ' Codes or names made of spaces only count as empty.
        If licInfo.ClientCode.Trim.Length = 0 Then
            ans &= "El Código de Cliente es obligatorio" & vbNewLine
            Return False
        End If

        If licInfo.ClientName.Trim.Length = 0 Then
            ans &= "El Nombre del Cliente es requerido como mínimo" & vbNewLine
            Return False

        End If

        ' The e-mail is optional. Only a non-empty value is checked against the pattern.
        If licInfo.ClientEmail.Trim.Length > 0 Then
            If Not IsValidEmail(licInfo.ClientEmail.Trim) Then
                ans &= "La dirección de correo electrónico de cliente es invalida" & vbNewLine
                Return False
            End If
        End If


        Return True

    End Function


    ''' <summary>
    ''' Creates the client and then the license on the license server. The client Id produced by the
    ''' first step becomes the license's IdCliente, so the order cannot be reversed.
    ''' </summary>
    Public Shared Function InsertLic(ByVal licInfo As CLS_LIC_LOCAL) As Boolean

        Dim sqlInsert As String

        ' Both inserts target the license server through ConnectionStringLicServer, not the local
        ' project database.
        Dim tmp As New CLS_DATA(licInfo.ConnectionStringLicServer)
        Dim sdsLicencias As New DataSet("rg_Licencia")

        Try


            sqlInsert = "INSERT INTO Cliente (tClientId, tSAPCode, tName, tAddress, tEmail, tComment,tAuthorizeDate " & _
                ",tClientType,tPhone) " & _
            "values ('" & licInfo.ClientCode & _
                    "','" & licInfo.ClientName & _
                    "','" & licInfo.ClientAddress & _
                    "','" & licInfo.ClientEmail & _
                    "','" & licInfo.ClientComment & _
                    "', getDate(),'" & licInfo.ClientId & _
                    "','" & licInfo.ClientPhone & "')"


            ' The adapter's select text is replaced by the INSERT so that Fill runs it. The Id is
            ' then read from the first row of the Cliente table Fill produced.
            tmp.SetDataAdapter_("Select Id from Cliente")
            tmp.DataAdapter.SelectCommand.CommandText = sqlInsert
            tmp.DataAdapter.Fill(sdsLicencias, "Cliente")

            Dim idClientelocal As String = sdsLicencias.Tables("Cliente").Rows(0)("Id") 'Se deja entre comillas, para que pueda usar textos
            ' The expiration date goes in month-first via ConvertToDate_Db. MaxUsuarios is
            ' inserted without quotes, so it must be numeric text. The project columns and
            ' tClaveLicencia are left empty.
            sqlInsert = "insert into Licencia (SerialNumber, IdCliente,IdProyecto,tIdProyecto,tNombreProyecto" & _
                            ",FechaCaducidad, MaxProyectos" & _
                            ", MaxUsuarios, tClaveLicencia,ObjectId) " &
                            "values ('" & licInfo.SerieLicencia & "','" & idClientelocal & _
                            "','','','','" & ConvertToDate_Db(licInfo.FechaCaducidad) & _
                            "','" & licInfo.MaxProyectos & _
                            "'," & licInfo.MaxUsuarios & _
                            ",'','" & licInfo.ObjectId & _
                            "')"

            ' A return of -1 from SqlHelper.ExecuteNonQuery is treated as failure, and any other
            ' count as success.
            Dim reg As Integer = SqlHelper.ExecuteNonQuery(sqlInsert, licInfo.ConnectionStringLicServer)
            If reg = -1 Then
                Return False
            End If
            Return True
        Catch e As Exception
            MessageBox.Show("Error when inserting new license: " & e.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns True only when no server license's SerialNumber starts with the serial. An empty or
    ''' Nothing serial matches every row and so returns False whenever the table has licenses.
    ''' Errors also return False.
    ''' </summary>
    Private Shared Function isUnique(ByVal licInfo As CLS_LIC_LOCAL) As Boolean

        Dim cmd As SqlClient.SqlCommand
        Dim dr As New DataTable

        Try
            Dim SQL As String = "Select * from Licencia where SerialNumber like @Serial + '%'"

            ' This uses its own connection to licInfo.ConnectionStringLicServer, so the shared
            ' connLicSis and its current server are left untouched.
            Dim licCon As New SqlClient.SqlConnection(licInfo.ConnectionStringLicServer)
            licCon.Open()

            cmd = New SqlClient.SqlCommand
            cmd.Connection = licCon
            cmd.CommandTimeout = 999
            cmd.CommandText = SQL
            cmd.Parameters.AddWithValue("@Serial", If(licInfo.SerieLicencia, String.Empty))
            Dim da As New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dr)

            If dr.Rows.Count > 0 Then
                Return False
            End If
            Return True

        Catch ex As Exception
            MessageBox.Show("Problema al buscar el serial en el servidor de licencias: " & ex.Message, "Verifique la Licencia del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Runs one parameterized non-query on a fresh connection. The Using blocks dispose the command
    ''' and connection even when an exception propagates to the caller's Catch. The returned value
    ''' is the affected-row count.
    ''' </summary>
    Private Shared Function ExecuteWithParameters(ByVal sql As String, ByVal connString As String, ByVal ParamArray parameters() As SqlClient.SqlParameter) As Integer
        Using con As New SqlClient.SqlConnection(connString)
            Using cm As New SqlClient.SqlCommand(sql, con)
                cm.CommandTimeout = 999
                cm.Parameters.AddRange(parameters)
                con.Open()
                Return cm.ExecuteNonQuery()
            End Using
        End Using
    End Function

    Private Shared Function IsValidEmail(ByVal strIn As String) As Boolean
        ' Return true if strIn is in valid e-mail format.
        Return Regex.IsMatch(strIn, "^([0-9a-zA-Z]([-.\w]*[0-9a-zA-Z])*@([0-9a-zA-Z][-\w]*[0-9a-zA-Z]\.)+[a-zA-Z]{2,9})$")

    End Function
    ''' <summary>
    ''' Returns every server license flagged as a library, as a 1-based array. Index 0 stays Nothing
    ''' and rows occupy 1 to n. When there are no rows, ObjectCol becomes Nothing and the result is
    ''' still True, so callers must handle a Nothing array.
    ''' </summary>
    Public Shared Function GetLibraryLics(ByVal connString As String, ByRef ObjectCol() As CLS_LIC_LOCAL) As Boolean

        Dim cmd As SqlClient.SqlCommand
        Dim dr As New DataTable

        Try
            ' Without wildcards, this LIKE matches only isLibrary values equal to 'A'.
            Dim SQL As String = "Select * from Licencia where isLibrary Like  'A'"

            ' This local variable shadows the shared connLicSis, so this query leaves the shared
            ' connection's settings untouched.
            Dim connLicSis As New SqlClient.SqlConnection(connString)
            connLicSis.Open()

            cmd = New SqlClient.SqlCommand
            cmd.Connection = connLicSis
            cmd.CommandTimeout = 999
            cmd.CommandText = SQL
            Dim da As New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dr)

            ReDim ObjectCol(0)
            If dr.Rows.Count = 0 Then
                ObjectCol = Nothing
                Return True

            End If
            Dim i As Integer
            Dim l As Integer = dr.Rows.Count

            ' ReDim Preserve grows the array by one slot per row, keeping earlier entries and the
            ' unused slot 0.
            For i = 1 To l

                ReDim Preserve ObjectCol(i)
                ObjectCol(i) = New CLS_LIC_LOCAL
                ObjectCol(i).IdLicencia = dr.Rows(i - 1)("Id").ToString.Trim
                ObjectCol(i).comment = dr.Rows(i - 1)("tComment").ToString.Trim
                ObjectCol(i).LibraryName = dr.Rows(i - 1)("tNombreProyecto").ToString.Trim
                ObjectCol(i).ObjectId = dr.Rows(i - 1)("ObjectId").ToString.Trim
                ObjectCol(i).SerieLicencia = dr.Rows(i - 1)("SerialNumber").ToString.Trim

            Next
            Return True

        Catch ex As Exception
            MessageBox.Show("No pude traer la lista de Licencias main:" & ex.Message, "Verifique la Licencia del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Same 1-based array result as the overload above, limited to libraries with a Proyecto row in
    ''' the given category. The join yields one entry for each matching project, so a license with
    ''' two such projects appears twice.
    ''' </summary>
    Public Shared Function GetLibraryLics(ByVal connString As String, ByRef ObjectCol() As CLS_LIC_LOCAL, ByVal libCategory As Integer) As Boolean

        Dim cmd As SqlClient.SqlCommand
        Dim dr As New DataTable

        Try
            ' With Select *, Licencia's columns come first. When a column name repeats, the
            ' DataTable renames the later copy, so "Id" and the other shared names read Licencia's
            ' values.
            Dim SQL As String = "Select * from Licencia inner join Proyecto on " &
                                "proyecto.idLicencia = licencia.Id and CategoriaId =" & libCategory & " and isLibrary like  'A'"

            Dim connLicSis As New SqlClient.SqlConnection(connString)
            connLicSis.Open()

            cmd = New SqlClient.SqlCommand
            cmd.Connection = connLicSis
            cmd.CommandTimeout = 999
            cmd.CommandText = SQL
            Dim da As New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dr)

            ReDim ObjectCol(0)
            If dr.Rows.Count = 0 Then
                ObjectCol = Nothing
                Return True

            End If
            Dim i As Integer
            Dim l As Integer = dr.Rows.Count

            For i = 1 To l

                ReDim Preserve ObjectCol(i)
                ObjectCol(i) = New CLS_LIC_LOCAL
                ObjectCol(i).IdLicencia = dr.Rows(i - 1)("Id").ToString.Trim
                ObjectCol(i).comment = dr.Rows(i - 1)("tComment").ToString.Trim
                ObjectCol(i).LibraryName = dr.Rows(i - 1)("tNombreProyecto").ToString.Trim
                ObjectCol(i).ObjectId = dr.Rows(i - 1)("ObjectId").ToString.Trim
                ObjectCol(i).SerieLicencia = dr.Rows(i - 1)("SerialNumber").ToString.Trim

            Next
            Return True

        Catch ex As Exception
            MessageBox.Show("No pude traer la lista de Licencias main:" & ex.Message, "Verifique la Licencia del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns every server license row, or Nothing after showing an error, so callers must check
    ''' for Nothing before using the table.
    ''' </summary>
    Public Shared Function getAllLicense(ByVal ConnectionStringLicServer As String) As DataTable

        Dim cmd As SqlClient.SqlCommand
        Dim dr As New DataTable

        Try
            Dim SQL As String = "Select * from Licencia"

            Dim connLicSis As New SqlClient.SqlConnection(ConnectionStringLicServer)
            connLicSis.Open()

            cmd = New SqlClient.SqlCommand
            cmd.Connection = connLicSis
            cmd.CommandTimeout = 999
            cmd.CommandText = SQL
            Dim da As New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dr)

            Return dr

        Catch ex As Exception
            MessageBox.Show("Problema al buscar la lista de licencias: " & ex.Message, "Verifique la Licencia del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Nothing, not an empty table, signals the failure.
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Updates the active license's AuthDate (set from FechaCaducidad in month-first form) and its
    ''' project and user limits. The payment row is inserted only when SqlHelper.ExecuteNonQuery
    ''' reports 0 for that update. True additionally requires the insert to report 0, and any other
    ''' value returns False. PaymentDate is written with CStr, so its text follows the current
    ''' culture.
    ''' </summary>
    Public Shared Function InsertPaymentInfo(ByRef CONFIG As CLS_Config99, ByVal LicenseObject As CLS_LIC_LOCAL) As Boolean
        Try
            CONFIG.Read()

            CONFIG.CONN_STRING_SIST = CONFIG.WelraviaConnectionString
            CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
            CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString

            If Trim(CONFIG.LicenseServer) = String.Empty Or Trim(CONFIG.LicenseUsername) = String.Empty Or Trim(CONFIG.LicensePassword) = String.Empty Or Trim(CONFIG.DbLicense) = String.Empty Then
                CONFIG.CONN_STRING_LICENSE = claveWelravia
            Else
                CONFIG.CONN_STRING_LICENSE = CONFIG.LicenseConnectionString
            End If
            'Insert into authorization date and max projects and max users
            If SqlHelper.ExecuteNonQuery("UPDATE Licencia SET AuthDate = '" & Format(LicenseObject.FechaCaducidad, "MM/dd/yyyy") _
                                               & "', MaxProjectsNumber = '" & LicenseObject.MaxProyectos _
                                               & "', MaxUserNumber = '" & LicenseObject.MaxUsuarios _
                                               & "' WHERE Id=" & LicenseObject.IdLicencia & " and Activo = 'A'", CONFIG.CONN_STRING_LICENSE) = 0 Then
                ' Insert payment information
                If SqlHelper.ExecuteNonQuery("" & _
                   "insert into LicensePayment " & _
                   "(LicenseId" & _
                   ",PaymentAmount" & _
                   ",PaymentDate" & _
                   ",Comment" & _
                   ") values ('" & LicenseObject.IdLicencia & "'," & CStr(LicenseObject.PaymentAmount) & ",'" & CStr(LicenseObject.PaymentDate) & "','" & LicenseObject.PaymentComment & "')", CONFIG.CONN_STRING_LICENSE) <> 0 Then
                    ' Returning False here does not undo the license update above, which has
                    ' already been executed.
                    Return False
                End If
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            MessageBox.Show("Problema al registrar pago de licencia: " & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Updates the library's price, category and comment on its active Proyecto row, then renames
    ''' and re-describes its Licencia row through UpdateLibraryData. Parameters are passed as text,
    ''' and the server converts them to the column types.
    ''' </summary>
    Public Shared Function UpdateLibraryInfo(ByRef CONFIG As CLS_Config99, ByVal ProjectId As String _
                                             , ByVal LibCategory As String, ByVal ProjectDescription As String _
                                             , ByVal LibPrice As String, ByVal LicenseId As String _
                                             , ByVal LibName As String, ByVal LibDescription As String) As Boolean

        Try
            CONFIG.Read()

            CONFIG.CONN_STRING_SIST = CONFIG.WelraviaConnectionString
            CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
            CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString

            If Trim(CONFIG.LicenseServer) = String.Empty Or Trim(CONFIG.LicenseUsername) = String.Empty Or Trim(CONFIG.LicensePassword) = String.Empty Or Trim(CONFIG.DbLicense) = String.Empty Then
                CONFIG.CONN_STRING_LICENSE = claveWelravia
            Else
                CONFIG.CONN_STRING_LICENSE = CONFIG.LicenseConnectionString
            End If
            ' Insert the category, description and price of the library
            ExecuteWithParameters("UPDATE Proyecto SET Price = @Price, CategoriaId = @CategoriaId, tComment = @Comment" _
                                  & " WHERE Id = @Id and Activo = 'A'", CONFIG.CONN_STRING_LICENSE _
                                  , New SqlClient.SqlParameter("@Price", If(LibPrice, String.Empty)) _
                                  , New SqlClient.SqlParameter("@CategoriaId", If(LibCategory, String.Empty)) _
                                  , New SqlClient.SqlParameter("@Comment", If(ProjectDescription, String.Empty)) _
                                  , New SqlClient.SqlParameter("@Id", If(ProjectId, String.Empty)))

            ' Re-reads CONFIG and recomputes the license connection string before its own update.
            ' Its Boolean result is not used, so True here only reflects the Proyecto update
            ' raising no exception.
            UpdateLibraryData(CONFIG, LicenseId, LibName, LibDescription)

            Return True

        Catch ex As Exception
            MessageBox.Show("Problema al actualizar datos de libreria: " & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Sets the name and comment of the server license with LicenseId. There is no Activo filter,
    ''' so inactive licenses are updated too.
    ''' </summary>
    Public Shared Function UpdateLibraryData(ByRef CONFIG As CLS_Config99, ByVal LicenseId As String _
                                             , ByVal LibName As String, ByVal LibDescription As String) As Boolean

        Try
            CONFIG.Read()

            CONFIG.CONN_STRING_SIST = CONFIG.WelraviaConnectionString
            CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
            CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString

            If Trim(CONFIG.LicenseServer) = String.Empty Or Trim(CONFIG.LicenseUsername) = String.Empty Or Trim(CONFIG.LicensePassword) = String.Empty Or Trim(CONFIG.DbLicense) = String.Empty Then
                CONFIG.CONN_STRING_LICENSE = claveWelravia
            Else
                CONFIG.CONN_STRING_LICENSE = CONFIG.LicenseConnectionString
            End If
            ' Nothing values become empty strings, so a missing name clears tNombreProyecto rather
            ' than leaving it unchanged.
            ExecuteWithParameters("UPDATE Licencia SET tNombreProyecto = @Name, tComment = @Comment WHERE Id = @Id", CONFIG.CONN_STRING_LICENSE _
                                  , New SqlClient.SqlParameter("@Name", If(LibName, String.Empty)) _
                                  , New SqlClient.SqlParameter("@Comment", If(LibDescription, String.Empty)) _
                                  , New SqlClient.SqlParameter("@Id", If(LicenseId, String.Empty)))

            Return True

        Catch ex As Exception
            MessageBox.Show("Problema al registrar actualizar referencias de libreria: " & ex.Message)
            Return False
        End Try

    End Function
#End Region

End Class
End Namespace
