' Holds the stored settings of one form field on a WinForms UserControl and saves them to the book
' database. The settings cover caption, flags, layout, GARRIREX mapping, formula, validation and
' function hooks. Many string setters cut the value to a fixed length with Mid, and most getters
' trim. Insert builds one guarded INSERT into eb_Propiedades_forma, with a value list shaped by
' TipoCampo. Update_ builds two UPDATE statements, one for eb_Propiedades_forma and one for
' eb_Propiedades. Both methods read the control's live Location, TabIndex and Width, send the SQL
' string to SqlHelper.ExecuteScalar on CONN_STRING_BOOK, and report failures in a MessageBox
' instead of throwing.
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBook
Partial Public Class CLS_ControlBase
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Caption text. The setter keeps at most the first 50 characters and the getter trims. Insert
    ''' writes the raw field, so surrounding spaces inside the first 50 characters reach the
    ''' database. Update_ writes this value into the column named Nombre.
    ''' </summary>
    Private _Descripcion As String = String.Empty

    Property ID As Integer

    Public Property Descripcion() As String
        Get
            Return _Descripcion.Trim
        End Get
        Set(ByVal Value As String)
            ' Mid keeps the first 50 characters, so a 60-character caption is stored as characters
            ' 1 to 50. A shorter value is kept whole.
            _Descripcion = Mid(Value, 1, 50)
        End Set
    End Property
    ''' <summary>
    ''' Required flag, kept as a one-character string. It defaults to "0".
    ''' </summary>
    Dim _Obligatorio As String = "0"

    Public Property Obligatorio() As String
        Get
            Return _Obligatorio
        End Get
        Set(ByVal Value As String)
            ' Only the first character survives. For example, assigning "10" stores "1".
            _Obligatorio = Mid(Value, 1, 1)
        End Set
    End Property
    ''' <summary>
    ''' Numeric setting. It is concatenated without quotes, and its position in the INSERT value
    ''' list differs by field type.
    ''' </summary>
    Dim _Configuracion As Integer = 0

    Public Property Configuracion() As Integer
        Get
            Return _Configuracion
        End Get
        Set(ByVal Value As Integer)
            _Configuracion = Value
        End Set
    End Property
    Dim _esCampoBase As String = "0"

    Public Property esCampoBase() As String
        Get
            Return _esCampoBase.Trim
        End Get
        Set(ByVal Value As String)
            _esCampoBase = Mid(Value, 1, 1)
        End Set
    End Property
    Dim _Campo_Padre As String = String.Empty

    Public Property Campo_Padre() As String
        Get
            Return _Campo_Padre.Trim
        End Get
        Set(ByVal Value As String)
            _Campo_Padre = Mid(Value, 1, 50)
        End Set
    End Property
    Dim _Campo_Filtro As String = String.Empty

    Public Property Campo_Filtro() As String
        Get
            Return _Campo_Filtro.Trim
        End Get
        Set(ByVal Value As String)
            _Campo_Filtro = Mid(Value, 1, 50)
        End Set
    End Property
    ''' <summary>
    ''' Integer table reference for the GARRIREX mapping. It is written unquoted in every insert and
    ''' update branch.
    ''' </summary>
    Dim _Tabla_GARRIREX As Integer

    Public Property Tabla_GARRIREX() As Integer
        Get
            Return _Tabla_GARRIREX
        End Get
        Set(ByVal Value As Integer)
            _Tabla_GARRIREX = Value
        End Set
    End Property
    Dim _Nombre_Campo_GARRIREX As String = String.Empty

    Public Property Nombre_Campo_GARRIREX() As String
        Get
            Return _Nombre_Campo_GARRIREX.Trim
        End Get
        Set(ByVal Value As String)
            _Nombre_Campo_GARRIREX = Mid(Value, 1, 50)
        End Set
    End Property
    ''' <summary>
    ''' Defaults to "1". The setter keeps up to two characters.
    ''' </summary>
    Dim _Es_Campo_Llave_GARRIREX As String = "1"

    Public Property Es_Campo_Llave_GARRIREX() As String
        Get
            Return _Es_Campo_Llave_GARRIREX.Trim
        End Get
        Set(ByVal Value As String)
            _Es_Campo_Llave_GARRIREX = Mid(Value, 1, 2)
        End Set
    End Property
    ''' <summary>
    ''' Template key. Insert uses it in the existence guard and writes it twice into each row.
    ''' </summary>
    Dim _ID_Plantilla As Integer

    Public Property ID_Plantilla() As Integer
        Get
            Return _ID_Plantilla
        End Get
        Set(ByVal Value As Integer)
            _ID_Plantilla = Value
        End Set
    End Property
    ''' <summary>
    ''' Field type. Insert and Update_ compare it after Trim and ToUpper against the STR_ constants,
    ''' so case and outer spaces do not matter. A value that matches no constant produces no SQL.
    ''' </summary>
    Dim _TipoCampo As String = String.Empty

    Public Property TipoCampo() As String
        Get
            Return _TipoCampo.Trim
        End Get
        Set(ByVal Value As String)
            _TipoCampo = Value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to "1". The setter keeps up to two characters.
    ''' </summary>
    Dim _Oculto As String = "1"

    Public Property Oculto() As String
        Get
            Return _Oculto.Trim
        End Get
        Set(ByVal Value As String)
            _Oculto = Mid(Value, 1, 2)
        End Set
    End Property
    ''' <summary>
    ''' Has no initial value. The getter calls Trim on the field, so it needs the setter to have run
    ''' first.
    ''' </summary>
    Dim _ActualizaChecka As String

    Public Property ActualizaChecka() As String
        Get
            Return _ActualizaChecka.Trim
        End Get
        Set(ByVal Value As String)
            _ActualizaChecka = Mid(Value, 1, 2)
        End Set
    End Property
    ''' <summary>
    ''' Up to two characters are kept. Only the TEXTBOX branches write it, together with
    ''' TablaPassword.
    ''' </summary>
    Dim _Password As String = String.Empty

    Public Property Password() As String
        Get
            Return _Password.Trim
        End Get
        Set(ByVal Value As String)
            _Password = Mid(Value, 1, 2)
        End Set
    End Property
    Dim _TablaPassword As Integer

    Public Property TablaPassword() As Integer
        Get
            Return _TablaPassword
        End Get
        Set(ByVal Value As Integer)
            _TablaPassword = Value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 50. Only the control, label, photo and grid branches store it.
    ''' </summary>
    Dim _Longitud As Integer = 50

    Public Property Longitud() As Integer
        Get
            Return _Longitud
        End Get
        Set(ByVal Value As Integer)
            _Longitud = Value
        End Set
    End Property
    ''' <summary>
    ''' Written only by the COTIZAR branches of Insert and Update_.
    ''' </summary>
    Dim _Validacion As String = String.Empty

    Public Property Validacion() As String
        Get
            Return _Validacion.Trim
        End Get
        Set(ByVal Value As String)
            _Validacion = Value
        End Set
    End Property

    ''' <summary>
    ''' Row key. Both UPDATE statements filter on ID_Propiedades equal to this value, and Insert
    ''' never sets it.
    ''' </summary>
    Dim _ID_Datos As Integer

    Public Property ID_Datos() As Integer
        Get
            Return _ID_Datos
        End Get
        Set(ByVal Value As Integer)
            _ID_Datos = Value
        End Set
    End Property
    ''' <summary>
    ''' Written only by Insert. Update_ never changes the stored column name.
    ''' </summary>
    Dim _NombreColumna As String = String.Empty

    Public Property NombreColumna() As String
        Get
            Return _NombreColumna.Trim
        End Get
        Set(ByVal Value As String)
            _NombreColumna = Mid(Value, 1, 50)
        End Set
    End Property

    ''' <summary>
    ''' Stored in the Web_Service column by the TEXTBOX branches only.
    ''' </summary>
    Dim _WebService As String = String.Empty
    Public Property WebService() As String
        Get
            Return _WebService.Trim
        End Get
        Set(ByVal Value As String)
            _WebService = Value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to "0". It is written by every branch.
    ''' </summary>
    Dim _Duplicado As String = "0"

    Public Property Duplicado() As String
        Get
            Return _Duplicado.Trim
        End Get
        Set(ByVal Value As String)
            _Duplicado = Value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to "0". Only the control, label, photo and grid branches store it.
    ''' </summary>
    Dim _Multiple As String = "0"

    Public Property Multiple() As String
        Get
            Return _Multiple.Trim
        End Get
        Set(ByVal Value As String)
            _Multiple = Value
        End Set
    End Property
    ''' <summary>
    ''' Written only by the COTIZAR branches, together with OrdenCalculo.
    ''' </summary>
    Dim _Formula As String = String.Empty

    Public Property Formula() As String
        Get
            Return _Formula.Trim
        End Get
        Set(ByVal Value As String)
            _Formula = Value
        End Set
    End Property
    ''' <summary>
    ''' Column letter for COTIZAR fields. Insert requires its first raw character to be a letter.
    ''' Update_ never writes it.
    ''' </summary>
    Dim _Letra As String = String.Empty

    Public Property Letra() As String
        Get
            Return _Letra.Trim
        End Get
        Set(ByVal Value As String)
            _Letra = Value
        End Set
    End Property
    Dim _OrdenCalculo As Integer = 0

    Public Property OrdenCalculo() As Integer
        Get
            Return _OrdenCalculo
        End Get
        Set(ByVal Value As Integer)
            _OrdenCalculo = Value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to "1". The setter stores the value as given, without truncation.
    ''' </summary>
    Dim _SoloLectura As String = "1"

    Public Property SoloLectura() As String
        Get
            Return _SoloLectura.Trim
        End Get
        Set(ByVal Value As String)
            _SoloLectura = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored as 1 or 0, and only by the control, label, photo and grid branches.
    ''' </summary>
    Dim _bMultilinea As Boolean = False

    Property Multilinea() As Boolean
        Get
            Return _bMultilinea
        End Get
        Set(value As Boolean)
            _bMultilinea = value
        End Set
    End Property
    Dim _Relacional As String = "0"

    Public Property Relacional() As String
        Get
            Return _Relacional.Trim
        End Get
        Set(ByVal Value As String)
            _Relacional = Value
        End Set
    End Property
    ''' <summary>
    ''' Field name. The setter keeps at most 50 characters. Insert checks it against reserved names
    ''' and uses it in the existence guard. Update_ uses it only to match rows in eb_Propiedades.
    ''' </summary>
    Dim _Nombre As String = String.Empty

    Public Property Nombre() As String
        Get
            Return _Nombre.Trim
        End Get
        Set(ByVal Value As String)
            _Nombre = Mid(Value, 1, 50)
        End Set
    End Property
    ''' <summary>
    ''' The only setter here that keeps up to 200 characters.
    ''' </summary>
    Dim _Documentacion As String = String.Empty

    Public Property Documentacion() As String
        Get
            Return _Documentacion.Trim
        End Get
        Set(ByVal Value As String)
            _Documentacion = Mid(Value, 1, 200)
        End Set
    End Property
    Dim _ValidacionEspecial As String = String.Empty

    Public Property ValidacionEspecial() As String
        Get
            Return _ValidacionEspecial.Trim
        End Get
        Set(ByVal Value As String)
            _ValidacionEspecial = Value
        End Set
    End Property
    Dim _FuncionEspecial As String = String.Empty

    Public Property FuncionEspecial() As String
        Get
            Return _FuncionEspecial.Trim
        End Get
        Set(ByVal Value As String)
            _FuncionEspecial = Value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to "1". It is written by every branch.
    ''' </summary>
    Dim _FuncionAutomatica As String = "1"

    Public Property FuncionAutomatica() As String
        Get
            Return _FuncionAutomatica.Trim
        End Get
        Set(ByVal Value As String)
            _FuncionAutomatica = Value
        End Set
    End Property
    ''' <summary>
    ''' Book link, written unquoted and only by the COTIZAR branches, as is LinkaVista.
    ''' </summary>
    Dim _LinkToBook As Integer

    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1044:PropertiesShouldNotBeWriteOnly")> _
    Public Property LinkToBook() As Integer
        Get
            Return _LinkToBook
        End Get
        Set(ByVal Value As Integer)
            _LinkToBook = Value
        End Set
    End Property
    Dim _Linkavista As Integer = 0

    Public Property LinkaVista() As Integer
        Get
            Return _Linkavista
        End Get
        Set(ByVal Value As Integer)
            _Linkavista = Value
        End Set
    End Property
    Dim _DefValue As String = String.Empty

    Public Property DefValue() As String
        Get
            Return _DefValue.Trim
        End Get
        Set(ByVal Value As String)
            _DefValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored as 1 or 0, and only by the control, label, photo and grid branches.
    ''' </summary>
    Dim _HourType As Boolean = False

    Public Property HourType() As Boolean
        Get
            Return _HourType
        End Get
        Set(ByVal Value As Boolean)
            _HourType = Value
        End Set
    End Property

    ''' <summary>
    ''' The SQL builders read this auto-property through its backing field _PAGEINDEX.
    ''' </summary>
    <System.ComponentModel.Description("Indicates the page number that contains the control.")> _
    <System.ComponentModel.Category("Design")> _
    Public Property PAGEINDEX As Integer

    ''' <summary>
    ''' Integer flag, stored only by the control, label, photo and grid branches.
    ''' </summary>
    Private _FieldIsEmail As Integer = 0
    Public Property FieldIsEmail() As Integer
        Get
            Return _FieldIsEmail
        End Get
        Set(ByVal Value As Integer)
            _FieldIsEmail = Value
        End Set
    End Property

    ''' <summary>
    ''' The enum is concatenated into the SQL, so it is stored as its underlying number.
    ''' DisplayFormat starts empty, while the two parameter properties start as Nothing.
    ''' </summary>
    Property EnvironmentVariable As CoreFoundation.Common.EntityObjects.CLS_EnvironmentVariables.eVariable
    Property DisplayFormat As String = String.Empty
    Property FunctionInParameters As String
    Property FunctionOutParameters As String

    ''' <summary>
    ''' Starting width. The control, photo, grid and COTIZAR branches save Width as the field's
    ''' width, but Insert stores a fixed 112 for labels.
    ''' </summary>
    Sub New()
        Width = 110
    End Sub

    ''' <summary>
    ''' Returns the scalar from the executed batch as an Integer. It returns 0 when the name is
    ''' reserved, the type is unknown, the letter check fails, the scalar is Nothing or DBNull, or
    ''' an exception is caught. In the last case the function falls through to the default 0.
    ''' </summary>
    Public Function Insert() As Integer
        Dim sSql As String
        Dim iResult As Integer = 0
        Dim operationResult As Object
        sSql = String.Empty
        Try

            ' Runs on the trimmed name. A reserved name skips all SQL and only shows a message.
            If eBOOK.DataLayer.CLS_Book.isReservedName(_Nombre.Trim) = False Then

                ' The case chosen here decides which value list is built. Each INSERT has no
                ' column list, so every list must match the table's column order exactly.
                Select Case _TipoCampo.Trim.ToUpper
                    Case STR_CONTROL, STR_LABEL, STR_FOTO, STR_GRID
                        Dim Tipo As String = String.Empty

                        ' Numeric kind code written unquoted as the third value: label 1, photo 2,
                        ' grid 3, and 0 for a plain control.
                        If _TipoCampo.Trim.ToUpper = STR_LABEL Then
                            Tipo = "1"
                        ElseIf _TipoCampo.Trim.ToUpper = STR_FOTO Then
                            Tipo = "2"
                        ElseIf _TipoCampo.Trim.ToUpper = STR_GRID Then
                            Tipo = "3"
                        Else
                            Tipo = "0"
                        End If

                        ' The guard makes a second Insert with the same Nombre and ID_Plantilla
                        ' add nothing.
                        sSql = "IF NOT EXISTS (SELECT * FROM [dbo].eb_Propiedades_forma WHERE Nombre = '" & sqlEscape(_Nombre.Trim) & "' AND ID_Plantilla = " & _ID_Plantilla & ") "
                        ' X and Y are clamped at zero, so Location (-5, 30) is stored as 0 and 30.
                        ' Multiple and SoloLectura go through their getters and are trimmed; the
                        ' other fields are written raw.
                        sSql &= "INSERT INTO [dbo].eb_Propiedades_forma VALUES (" & _ID_Plantilla & ",'" & sqlEscape(_Descripcion) & "', " & Tipo & ", " & _Configuracion & ", '" & sqlEscape(_Obligatorio) & "'," & IIf(Me.Location.X < 0, 0, Me.Location.X) & "," & IIf(Me.Location.Y < 0, 0, Me.Location.Y) & "," &
                            " " & _Longitud & "," & Me.TabIndex & "," & IIf(_TipoCampo.Trim.ToUpper = STR_CONTROL OrElse _TipoCampo.Trim.ToUpper = STR_FOTO OrElse _TipoCampo.Trim.ToUpper = STR_GRID, Me.Width, 112) & ", '" & sqlEscape(_NombreColumna) & "','" & sqlEscape(_Campo_Padre) & "'," &
                            "'" & sqlEscape(_Campo_Filtro) & "'," & ID_Plantilla & ", '" & sqlEscape(_Nombre_Campo_GARRIREX) & "','" & sqlEscape(_Es_Campo_Llave_GARRIREX) & "'," & _Tabla_GARRIREX & ", '" & sqlEscape(_Oculto) & "', '" & sqlEscape(_ActualizaChecka) & "'," &
                            "'" & sqlEscape(_Duplicado) & "','" & sqlEscape(Multiple) & "','" & sqlEscape(SoloLectura) & "', '" & sqlEscape(_esCampoBase) & "', '" & sqlEscape(_Relacional) & "','" & sqlEscape(_Nombre) & "'," &
                            "'" & sqlEscape(_Documentacion) & "','" & sqlEscape(_ValidacionEspecial) & "','" & sqlEscape(_FuncionEspecial) & "','" & sqlEscape(_FuncionAutomatica) & "','" & sqlEscape(_DefValue) & "', " & IIf(_HourType, 1, 0) & ", " & _PAGEINDEX & ", " & IIf(_bMultilinea, "1", "0") & ", " & _FieldIsEmail & ", " & sqlEscape(CStr(_EnvironmentVariable)) & ",'" & sqlEscape(_DisplayFormat) & "', '" & sqlEscape(FunctionInParameters) & "', '" & sqlEscape(FunctionOutParameters) & "')"
                        sSql &= ",GO"   'Sentencia para que ejecute cada instruccion en forma independiente

                    ' This value list has no kind code, Longitud or width. It puts Configuracion
                    ' before Obligatorio and adds Password, TablaPassword and WebService.
                    Case STR_TEXTBOX
                        sSql = "IF NOT EXISTS (SELECT * FROM [dbo].eb_Propiedades_forma WHERE Nombre='" & sqlEscape(_Nombre.Trim) & "' AND ID_Plantilla = " & _ID_Plantilla & ") "
                        sSql &= "INSERT INTO [dbo].eb_Propiedades_forma VALUES (" & _ID_Plantilla & ",'" & sqlEscape(_Descripcion) & "', " & _Configuracion & ",'" & sqlEscape(Obligatorio) & "'," & IIf(Me.Location.X < 0, 0, Me.Location.X) & "," & IIf(Me.Location.Y < 0, 0, Me.Location.Y) & "," &
                            " " & Me.TabIndex & ", " &
                            "'" & sqlEscape(_NombreColumna) & "','" & sqlEscape(_Campo_Padre) & "','" & sqlEscape(_Campo_Filtro) & "'," & _ID_Plantilla & ",'" & sqlEscape(_Nombre_Campo_GARRIREX) & "', '" & sqlEscape(_Es_Campo_Llave_GARRIREX) & "', " & _Tabla_GARRIREX & ",'" & sqlEscape(_Password) & "', '" & sqlEscape(_Oculto) & "','" & sqlEscape(_ActualizaChecka) & "'," & _TablaPassword & ",'" & sqlEscape(_WebService) & "','" & sqlEscape(_Duplicado) & "','" & sqlEscape(_SoloLectura) & "','" & sqlEscape(_esCampoBase) & "','" & sqlEscape(_Relacional) & "'," &
                            "'" & sqlEscape(_Nombre) & "','" & sqlEscape(_Documentacion) & "','" & sqlEscape(_ValidacionEspecial) & "','" & sqlEscape(_FuncionEspecial) & "'," &
                            "'" & sqlEscape(_FuncionAutomatica) & "','" & sqlEscape(_DefValue) & "', " & _PAGEINDEX & ", " & _EnvironmentVariable & ",'" & sqlEscape(_DisplayFormat) & "', '" & sqlEscape(FunctionInParameters) & "', '" & sqlEscape(FunctionOutParameters) & "')"
                        sSql &= ",GO"

                    Case STR_COTIZAR
                        ' The check reads the raw first character. For example, " A" passes the
                        ' Trim test but fails IsLetter because its first character is a space, so
                        ' the message is shown instead.
                        If _Letra.Trim <> String.Empty AndAlso Char.IsLetter(_Letra(0)) Then
                            sSql = "IF NOT EXISTS (SELECT * FROM [dbo].eb_Propiedades_forma WHERE  Nombre = '" & sqlEscape(_Nombre.Trim) & "' AND ID_Plantilla = " & _ID_Plantilla & ") "
                            ' This list puts Obligatorio before Configuracion and adds Validacion,
                            ' Formula, Letra, OrdenCalculo, LinkToBook and LinkaVista.
                            sSql &= "INSERT INTO [dbo].eb_Propiedades_forma VALUES (" & _ID_Plantilla & ",'" & sqlEscape(_Descripcion) & "', '" & sqlEscape(Obligatorio) & "', " & _Configuracion & "," & IIf(Me.Location.X < 0, 0, Me.Location.X) & "," & IIf(Me.Location.Y < 0, 0, Me.Location.Y) & "," & Me.TabIndex & "," & Me.Width & ",'" & sqlEscape(_NombreColumna) & "', '" & sqlEscape(_Validacion) & "', '" & sqlEscape(_Campo_Padre) & "','" & sqlEscape(_Campo_Filtro) & "'," & _ID_Plantilla & ", '" & sqlEscape(_Nombre_Campo_GARRIREX) & "','" & sqlEscape(_Es_Campo_Llave_GARRIREX) & "'," & _Tabla_GARRIREX & ", '" & sqlEscape(_Oculto) & "', '" & sqlEscape(_ActualizaChecka) & "', '" & sqlEscape(_Formula) & "'," &
                                "'" & sqlEscape(_Letra) & "'," & _OrdenCalculo & ", '" & sqlEscape(_Duplicado) & "','" & sqlEscape(_SoloLectura) & "','" & sqlEscape(_esCampoBase) & "','" & sqlEscape(_Relacional) & "','" & sqlEscape(_Nombre) & "'," &
                                "'" & sqlEscape(_Documentacion) & "','" & sqlEscape(_ValidacionEspecial) & "','" & sqlEscape(_FuncionEspecial) & "','" & sqlEscape(_FuncionAutomatica) & "'," & LinkToBook & ", " & _Linkavista & ", '" & sqlEscape(_DefValue) & "', " & _PAGEINDEX & ", " & _EnvironmentVariable & ",'" & sqlEscape(_DisplayFormat) & "', '" & sqlEscape(FunctionInParameters) & "', '" & sqlEscape(FunctionOutParameters) & "')"
                            sSql &= ",GO"
                        Else
                            ' sSql stays empty here, so nothing runs and Insert returns 0.
                            MessageBox.Show("El campo " + _Descripcion + " requiere una letra de columna valida.", "Crear", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                End Select

                ' Skips the database call when no branch built SQL, for example for an unmatched
                ' type or a failed letter check.
                If sSql.Trim <> String.Empty Then
                    operationResult = SqlHelper.ExecuteScalar(sSql, LORVAVEX.EVRERA.[GLOBAL].CONFIG.CONN_STRING_BOOK)
                    If Not operationResult Is Nothing AndAlso Not IsDBNull(operationResult) Then
                        ' Implicit conversion from Object. A non-numeric scalar throws, the Catch
                        ' handles it, and the function returns 0.
                        iResult = operationResult
                    End If
                End If
            Else
                MessageBox.Show(String.Format("No es posible crear la forma, el campo {0} es un nombre reservado.", _Descripcion), "Crear", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            Return iResult

        Catch ex As Exception
            ' After this message, Insert ends without a Return and yields 0.
            MessageBox.Show(String.Format("ERROR:{0}" + vbCr + "{1}", ex.TargetSite.Name, ex.Message), "Insertar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Builds two UPDATE statements, for eb_Propiedades_forma and then eb_Propiedades, sends them
    ''' together as one string, and returns the scalar. It does not check reserved names or whether
    ''' the rows exist.
    ''' </summary>
    Public Function Update_() As Integer    'Modificar Campo, de acuerdo a TIPO DE DATO
        Dim sSql As String
        ' Holds whatever ExecuteScalar returns, converted to Integer. It is not a row count
        ' computed here.
        Dim RowsAfected As Integer = 0
        sSql = String.Empty
        Try
            Select Case _TipoCampo.Trim.ToUpper
                Case STR_CONTROL, STR_LABEL, STR_FOTO, STR_GRID
                    ' Matched by ID_Propiedades only. The Nombre column receives Descripcion, not
                    ' the field name. Layout values such as X, Y, TabIndex, Oculto, SoloLectura,
                    ' PAGEINDEX and DefValue exist only in this table.
                    sSql = "UPDATE [dbo].eb_Propiedades_forma SET Nombre = '" & sqlEscape(_Descripcion) & "',X=" & IIf(Me.Location.X < 0, 0, Me.Location.X) & ",Y=" & IIf(Me.Location.Y < 0, 0, Me.Location.Y) & ",Longitud=" & Longitud & ",Obligatorio='" & sqlEscape(Obligatorio) & "',Configuracion=" & Configuracion & ",TabIndex=" & Me.TabIndex & ",Ancho=" & Me.Width & ",Campo_Padre='" & sqlEscape(Campo_Padre) & "',Campo_Filtro='" & sqlEscape(Campo_Filtro) & "',Nombre_Campo_GARRIREX='" & sqlEscape(Nombre_Campo_GARRIREX) & "',Es_Campo_Llave_GARRIREX='" & sqlEscape(Es_Campo_Llave_GARRIREX) & "',Tabla_GARRIREX=" & Tabla_GARRIREX & ",Oculto='" & sqlEscape(Oculto) & "'," &
                        "ActualizaChecka='" & sqlEscape(_ActualizaChecka) & "'," &
                        "SoloLectura='" & sqlEscape(SoloLectura) & "',Duplicado='" & sqlEscape(Duplicado) & "',Multiple='" & sqlEscape(Multiple) & "',esCampoBase='" & sqlEscape(esCampoBase) & "',Relacional='" & sqlEscape(Relacional) & "',Documentacion='" & sqlEscape(Documentacion) & "',ValidacionEspecial='" & sqlEscape(ValidacionEspecial) & "',FuncionEspecial='" & sqlEscape(FuncionEspecial) & "',FuncionAutomatica='" & sqlEscape(FuncionAutomatica) & "',DefValue='" & sqlEscape(DefValue.Trim) & "',HourType=" & IIf(_HourType, 1, 0) & ",PAGEINDEX=" & _PAGEINDEX & ",Multilinea=" & IIf(_bMultilinea, "1", "0") & ",FieldIsEmail=" & _FieldIsEmail & ",EnvironmentVariable=" & _EnvironmentVariable & ",DisplayFormat='" & sqlEscape(_DisplayFormat) & "',FunctionInParameters='" & sqlEscape(FunctionInParameters) & "',FunctionOutParameters='" & sqlEscape(FunctionOutParameters) & "' WHERE ID_Propiedades = " & ID_Datos & " " &
                        ",GO"
                    ' Matched by both Nombre and ID_Datos. If the name stored in the row differs
                    ' from _Nombre, this statement changes no rows while the first still does.
                    sSql &= "UPDATE [dbo].eb_Propiedades SET Nombre = '" & sqlEscape(_Descripcion) & "',Longitud=" & Longitud & ",Configuracion=" & Configuracion & ",Campo_Padre='" & sqlEscape(Campo_Padre) & "',Campo_Filtro='" & sqlEscape(Campo_Filtro) & "',Nombre_Campo_GARRIREX='" & sqlEscape(Nombre_Campo_GARRIREX) & "',Es_Campo_Llave_GARRIREX='" & sqlEscape(Es_Campo_Llave_GARRIREX) & "',Tabla_GARRIREX=" & Tabla_GARRIREX & ",Duplicado='" & sqlEscape(Duplicado) & "',Multiple='" & sqlEscape(Multiple) & "',Relacional='" & sqlEscape(Relacional) & "',Documentacion='" & sqlEscape(Documentacion) & "',ValidacionEspecial='" & sqlEscape(ValidacionEspecial) & "',FuncionEspecial='" & sqlEscape(FuncionEspecial) & "',FuncionAutomatica='" & sqlEscape(FuncionAutomatica) & "',HourType=" & IIf(_HourType, 1, 0) & ",Multilinea=" & IIf(_bMultilinea, "1", "0") & ",FieldIsEmail=" & _FieldIsEmail & ",FunctionInParameters='" & sqlEscape(FunctionInParameters) & "'" &
                        ",FunctionOutParameters='" & sqlEscape(FunctionOutParameters) & "'" &
                        " WHERE Nombre = '" & sqlEscape(_Nombre.Trim) & "' AND ID_Propiedades = " & ID_Datos & " " &
                        ",GO"

                ' Updates Password, TablaPassword and Web_Service, and leaves Longitud, width,
                ' Multiple and HourType untouched.
                Case STR_TEXTBOX
                    sSql = "UPDATE [dbo].eb_Propiedades_forma SET Nombre='" & sqlEscape(Descripcion) & "',X=" & IIf(Me.Location.X < 0, 0, Me.Location.X) & ",Y=" & IIf(Me.Location.Y < 0, 0, Me.Location.Y) & ",Obligatorio='" & sqlEscape(Obligatorio) & "',Configuracion=" & Configuracion & ",TabIndex=" & Me.TabIndex & ",Campo_Padre='" & sqlEscape(Campo_Padre) & "',Campo_Filtro='" & sqlEscape(Campo_Filtro) & "',Nombre_Campo_GARRIREX='" & sqlEscape(Nombre_Campo_GARRIREX) & "',Es_Campo_Llave_GARRIREX='" & sqlEscape(Es_Campo_Llave_GARRIREX) & "',Tabla_GARRIREX=" & Tabla_GARRIREX & ",Oculto='" & sqlEscape(Oculto) & "'," &
                        "ActualizaChecka='" & sqlEscape(_ActualizaChecka) & "'," &
                        "SoloLectura='" & sqlEscape(SoloLectura) & "',Password='" & sqlEscape(Password) & "',TablaPassword=" & TablaPassword & ",Web_Service='" & sqlEscape(WebService.Trim) & "',Duplicado='" & sqlEscape(Duplicado) & "',esCampoBase='" & sqlEscape(esCampoBase) & "',Relacional='" & sqlEscape(Relacional) & "',Documentacion='" & sqlEscape(Documentacion) & "',DefValue='" & sqlEscape(DefValue) & "',ValidacionEspecial='" & sqlEscape(ValidacionEspecial) & "',FuncionEspecial='" & sqlEscape(FuncionEspecial) & "',FuncionAutomatica='" & sqlEscape(FuncionAutomatica) & "',PAGEINDEX=" & _PAGEINDEX & ",EnvironmentVariable=" & _EnvironmentVariable & ",DisplayFormat='" & sqlEscape(_DisplayFormat) & "',FunctionInParameters='" & sqlEscape(FunctionInParameters) & "',FunctionOutParameters='" & sqlEscape(FunctionOutParameters) & "' WHERE ID_Propiedades = " & ID_Datos & " " &
                        ",GO"
                    ' Mirrors the form-table update minus the layout columns, and uses the same
                    ' Nombre plus ID_Datos match.
                    sSql &= "UPDATE [dbo].eb_Propiedades SET Nombre='" & sqlEscape(Descripcion) & "',Configuracion=" & Configuracion & ",Campo_Padre='" & sqlEscape(Campo_Padre) & "',Campo_Filtro='" & sqlEscape(Campo_Filtro) & "',Nombre_Campo_GARRIREX='" & sqlEscape(Nombre_Campo_GARRIREX) & "',Es_Campo_Llave_GARRIREX='" & sqlEscape(Es_Campo_Llave_GARRIREX) & "',Tabla_GARRIREX=" & Tabla_GARRIREX & ",Password='" & sqlEscape(Password) & "',TablaPassword=" & TablaPassword & ",Web_Service='" & sqlEscape(WebService.Trim) & "',Duplicado='" & sqlEscape(Duplicado) & "',Relacional='" & sqlEscape(Relacional) & "',Documentacion='" & sqlEscape(Documentacion) & "',ValidacionEspecial='" & sqlEscape(ValidacionEspecial) & "',FuncionEspecial='" & sqlEscape(FuncionEspecial) & "',FuncionAutomatica='" & sqlEscape(FuncionAutomatica) & "',FunctionInParameters='" & sqlEscape(FunctionInParameters) & "',FunctionOutParameters='" & sqlEscape(FunctionOutParameters) & "' WHERE Nombre='" & sqlEscape(_Nombre.Trim) & "' AND ID_Propiedades=" & ID_Datos & ",GO"

                ' The COTIZAR path updates Validacion, Formula, OrdenCalculo, LinkToBook,
                ' LinkaVista and width in both tables.
                Case STR_COTIZAR
                    sSql = "UPDATE [dbo].eb_Propiedades_forma SET  Nombre = '" & sqlEscape(Descripcion) & "',X=" & IIf(Me.Location.X < 0, 0, Me.Location.X) & ",Y=" & IIf(Me.Location.Y < 0, 0, Me.Location.Y) & ",Obligatorio = '" & sqlEscape(Obligatorio) & "',Configuracion=" & Configuracion & ",TabIndex=" & Me.TabIndex & ",Validacion='" & sqlEscape(Validacion) & "',Campo_Padre='" & sqlEscape(Campo_Padre) & "',Campo_Filtro='" & sqlEscape(Campo_Filtro) & "',Nombre_Campo_GARRIREX='" & sqlEscape(Nombre_Campo_GARRIREX) & "',Es_Campo_Llave_GARRIREX='" & sqlEscape(Es_Campo_Llave_GARRIREX) & "',Tabla_GARRIREX=" & Tabla_GARRIREX & ",Oculto='" & sqlEscape(Oculto) & "'," &
                        "ActualizaChecka='" & sqlEscape(_ActualizaChecka) & "'," &
                        "Duplicado='" & sqlEscape(Duplicado) & "',SoloLectura='" & sqlEscape(SoloLectura) & "',Formula='" & sqlEscape(Formula) & "',OrdenCalculo=" & OrdenCalculo & ",esCampoBase='" & sqlEscape(esCampoBase) & "',Relacional='" & sqlEscape(Relacional) & "',Documentacion='" & sqlEscape(Documentacion) & "',ValidacionEspecial='" & sqlEscape(ValidacionEspecial) & "',FuncionEspecial='" & sqlEscape(FuncionEspecial) & "',FuncionAutomatica='" & sqlEscape(FuncionAutomatica) & "',LinkToBook=" & LinkToBook & ",LinkaVista=" & LinkaVista & ",DefValue='" & sqlEscape(DefValue.Trim) & "',PAGEINDEX=" & _PAGEINDEX & ",EnvironmentVariable=" & _EnvironmentVariable & ",DisplayFormat='" & sqlEscape(_DisplayFormat) & "',FunctionInParameters='" & sqlEscape(FunctionInParameters) & "',FunctionOutParameters='" & sqlEscape(FunctionOutParameters) & "',Ancho=" & Me.Width & " WHERE ID_Propiedades = " & ID_Datos & " " &
                        ",GO"
                    sSql &= "UPDATE [dbo].eb_Propiedades SET Nombre = '" & sqlEscape(Descripcion) & "',Configuracion=" & Configuracion & ",Validacion='" & sqlEscape(Validacion) & "',Campo_Padre='" & sqlEscape(Campo_Padre) & "',Campo_Filtro='" & sqlEscape(Campo_Filtro) & "',Nombre_Campo_GARRIREX='" & sqlEscape(Nombre_Campo_GARRIREX) & "',Es_Campo_Llave_GARRIREX='" & sqlEscape(Es_Campo_Llave_GARRIREX) & "',Tabla_GARRIREX=" & Tabla_GARRIREX & ",Formula='" & sqlEscape(Formula) & "',OrdenCalculo=" & OrdenCalculo & ",Relacional='" & sqlEscape(Relacional) & "',Duplicado='" & sqlEscape(Duplicado) & "',Documentacion='" & sqlEscape(Documentacion) & "',ValidacionEspecial='" & sqlEscape(ValidacionEspecial) & "',FuncionEspecial='" & sqlEscape(FuncionEspecial) & "',FuncionAutomatica='" & sqlEscape(FuncionAutomatica) & "',LinkToBook=" & LinkToBook & ",LinkaVista=" & LinkaVista & ",FunctionInParameters='" & sqlEscape(FunctionInParameters) & "',FunctionOutParameters='" & sqlEscape(FunctionOutParameters) & "',Ancho=" & Me.Width & " WHERE Nombre = '" & sqlEscape(_Nombre.Trim) & "' AND ID_Propiedades = " & ID_Datos & ",GO"
            End Select
            ' With an unmatched TipoCampo the string stays empty and the method returns 0 without
            ' touching the database.
            If sSql.Trim <> String.Empty Then
                ' A Nothing scalar converts to 0. A DBNull or non-numeric result throws and is
                ' caught below.
                RowsAfected = SqlHelper.ExecuteScalar(sSql, LORVAVEX.EVRERA.[GLOBAL].CONFIG.CONN_STRING_BOOK)
            End If
            Return RowsAfected
        Catch ee As Exception
            ' After this message the function ends without a Return, so it yields 0.
            MessageBox.Show(String.Format("ERROR: {0}", ee.Message))
        End Try


    End Function
End Class
End Namespace
