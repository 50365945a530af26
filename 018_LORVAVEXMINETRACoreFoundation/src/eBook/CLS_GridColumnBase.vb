' Holds the definition of one field of a book template on a Windows Forms grid text-box column,
' and writes that definition to the tbc_book_grid table. Callers fill the properties, then call
' Insert_ to add a row or Update_ to rewrite one. Both methods pick their SQL from the trimmed,
' upper-cased TipoCampo: the list and link kinds, TEXTBOX or CHECKBOX. Each builds one text batch
' by concatenation, passing free-text values through sqlEscape, and runs it once through
' SqlHelper.ExecuteScalar on CONFIG.CONN_STRING_BOOK. Insert_ ties the new row to its template
' through ID_Plantilla, while Update_ finds the row through ID_Datos. Exceptions inside either
' method are shown in a message box and the method returns 0.
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.[GLOBAL]

Namespace eBook
Public Class CLS_GridColumnBase
    Inherits DataGridTextBoxColumn

    ''' <summary>
    ''' Every string backing field below is stored exactly as set, and only its property getter
    ''' trims it. Code that reads the field directly, as most of Insert_ does, sees the untrimmed
    ''' text, while code that goes through the property sees the trimmed one.
    ''' </summary>
    Private _Descripcion As String = String.Empty
    ''' <summary>
    ''' Campo_Padre and Campo_Filtro are free text. Every INSERT and every UPDATE passes them
    ''' through sqlEscape and places them between quotes.
    ''' </summary>
    Private _Campo_Padre As String = String.Empty
    Private _Campo_Filtro As String = String.Empty
    ''' <summary>
    ''' Nombre_Campo_BNG, Es_Campo_Llave_BNG and Tabla_BNG travel together: each statement that
    ''' writes one of them writes all three.
    ''' </summary>
    Private _Nombre_Campo_BNG As String = String.Empty
    Private _Es_Campo_Llave_BNG As String = "'N'"
    Private _TipoCampo As String = String.Empty
    ''' <summary>
    ''' Oculto is concatenated into every statement without surrounding quotes, so the stored text
    ''' must itself be a SQL literal. The default includes its own quotes so that it reaches SQL as
    ''' 'N'. A bare N would be read as a column name.
    ''' </summary>
    Private _Oculto As String = "'N'"
    ''' <summary>
    ''' ActualizaCheca defaults to the bare digit 0. Insert_ writes it between quotes, as '0', while
    ''' Update_ writes it without quotes, as 0. The value therefore has to read correctly in both
    ''' positions.
    ''' </summary>
    Private _ActualizaCheca As String = "0"
    ''' <summary>
    ''' Password, TablaPassword and WebService are written only by the TEXTBOX branches of Insert_
    ''' and Update_.
    ''' </summary>
    Private _Password As String = String.Empty
    Private _Validacion As String = String.Empty
    ''' <summary>
    ''' NombreColumna is written to the nombre_campo column.
    ''' </summary>
    Private _NombreColumna As String = String.Empty
    Private _WebService As String = String.Empty
    Private _Duplicado As String = "'N'"
    Private _Multiple As String = "'N'"
    ''' <summary>
    ''' Formula, Letra and OrdenCalculo are written only by the CHECKBOX branches. Update_ never
    ''' rewrites Letra once the row exists.
    ''' </summary>
    Private _Formula As String = String.Empty
    Private _Letra As String = String.Empty
    Private _SoloLectura As String = "'N'"
    ''' <summary>
    ''' Relacional is concatenated without quotes in every statement, just like Oculto, so it relies
    ''' on the quotes stored in its value. The default 'N' reaches SQL as a string literal.
    ''' </summary>
    Private _Relacional As String = "'N'"
    ''' <summary>
    ''' Nombre is written to the NombreCampoBDD column. Its trimmed value is what isReservedName
    ''' checks in Insert_, and what the second UPDATE of each Update_ branch matches on.
    ''' </summary>
    Private _Nombre As String = String.Empty
    Private _Documentacion As String = String.Empty
    Private _ValidacionEspecial As String = String.Empty
    Private _FuncionEspecial As String = String.Empty
    Private _FuncionAutomatica As String = "'N'"
    Private _DefValue As String = String.Empty

    Public Property ID As Integer

    Public Property Descripcion As String
        Get
            Return _Descripcion.Trim
        End Get
        Set(value As String)
            _Descripcion = value
        End Set
    End Property

    ''' <summary>
    ''' Auto-implemented properties such as this one get a hidden backing field named with a leading
    ''' underscore, for example _Obligatorio, _ID_Plantilla or _Configuracion. Insert_ and Update_
    ''' read those fields directly, so renaming one of these properties also renames the field they
    ''' rely on.
    ''' </summary>
    Public Property Obligatorio As String = "'N'"
    ''' <summary>
    ''' Configuracion is written as a bare number by every INSERT and by every UPDATE.
    ''' </summary>
    Public Property Configuracion As Integer

    Public Property Campo_Padre As String
        Get
            Return _Campo_Padre.Trim
        End Get
        Set(value As String)
            _Campo_Padre = value
        End Set
    End Property

    Public Property Campo_Filtro As String
        Get
            Return _Campo_Filtro.Trim
        End Get
        Set(value As String)
            _Campo_Filtro = value
        End Set
    End Property

    Public Property Tabla_BNG As Integer

    Public Property Nombre_Campo_BNG As String
        Get
            Return _Nombre_Campo_BNG.Trim
        End Get
        Set(value As String)
            _Nombre_Campo_BNG = value
        End Set
    End Property

    Public Property Es_Campo_Llave_BNG As String
        Get
            Return _Es_Campo_Llave_BNG.Trim
        End Get
        Set(value As String)
            _Es_Campo_Llave_BNG = value
        End Set
    End Property

    ''' <summary>
    ''' ID_Plantilla is the template key. Insert_ writes it twice: once into bitkey and once into
    ''' the ID_Plantilla column.
    ''' </summary>
    Public Property ID_Plantilla As Integer

    Public Property TipoCampo As String
        Get
            Return _TipoCampo.Trim
        End Get
        Set(value As String)
            _TipoCampo = value
        End Set
    End Property

    Public Property Oculto As String
        Get
            Return _Oculto.Trim
        End Get
        Set(value As String)
            _Oculto = value
        End Set
    End Property

    Public Property ActualizaCheca As String
        Get
            Return _ActualizaCheca.Trim
        End Get
        Set(value As String)
            _ActualizaCheca = value
        End Set
    End Property

    Public Property Password As String
        Get
            Return _Password.Trim
        End Get
        Set(value As String)
            _Password = value
        End Set
    End Property

    Public Property TablaPassword As Integer
    ''' <summary>
    ''' Longitud defaults to 50. Only the list and link branches of Insert_ and Update_ write it.
    ''' TEXTBOX and CHECKBOX rows leave the Longitud column out.
    ''' </summary>
    Public Property Longitud As Integer = 50

    Public Property Validacion As String
        Get
            Return _Validacion.Trim
        End Get
        Set(value As String)
            _Validacion = value
        End Set
    End Property

    ''' <summary>
    ''' TabIndex is written by every INSERT and by the first UPDATE of each Update_ branch. It is
    ''' never written by a second UPDATE.
    ''' </summary>
    Public Property TabIndex As Integer
    ''' <summary>
    ''' ID_Datos is the key of the existing tbc_book_grid row. Every UPDATE filters on ID =
    ''' ID_Datos, so it must be set before Update_ is called. Left at 0, it only matches a row whose
    ''' ID is 0.
    ''' </summary>
    Public Property ID_Datos As Integer

    Public Property NombreColumna As String
        Get
            Return _NombreColumna.Trim
        End Get
        Set(value As String)
            _NombreColumna = value
        End Set
    End Property

    Public Property WebService As String
        Get
            Return _WebService.Trim
        End Get
        Set(value As String)
            _WebService = value
        End Set
    End Property

    Public Property Duplicado As String
        Get
            Return _Duplicado.Trim
        End Get
        Set(value As String)
            _Duplicado = value
        End Set
    End Property

    Public Property Multiple As String
        Get
            Return _Multiple.Trim
        End Get
        Set(value As String)
            _Multiple = value
        End Set
    End Property

    Public Property Formula As String
        Get
            Return _Formula.Trim
        End Get
        Set(value As String)
            _Formula = value
        End Set
    End Property

    Public Property Letra As String
        Get
            Return _Letra.Trim
        End Get
        Set(value As String)
            _Letra = value
        End Set
    End Property

    Public Property OrdenCalculo As Integer

    Public Property SoloLectura As String
        Get
            Return _SoloLectura.Trim
        End Get
        Set(value As String)
            _SoloLectura = value
        End Set
    End Property

    Public Property Relacional As String
        Get
            Return _Relacional.Trim
        End Get
        Set(value As String)
            _Relacional = value
        End Set
    End Property

    Public Property Nombre As String
        Get
            Return _Nombre.Trim
        End Get
        Set(value As String)
            _Nombre = value
        End Set
    End Property

    Public Property Documentacion As String
        Get
            Return _Documentacion.Trim
        End Get
        Set(value As String)
            _Documentacion = value
        End Set
    End Property

    Public Property ValidacionEspecial As String
        Get
            Return _ValidacionEspecial.Trim
        End Get
        Set(value As String)
            _ValidacionEspecial = value
        End Set
    End Property

    Public Property FuncionEspecial As String
        Get
            Return _FuncionEspecial.Trim
        End Get
        Set(value As String)
            _FuncionEspecial = value
        End Set
    End Property

    Public Property FuncionAutomatica As String
        Get
            Return _FuncionAutomatica.Trim
        End Get
        Set(value As String)
            _FuncionAutomatica = value
        End Set
    End Property

    ''' <summary>
    ''' LinkToBook and LinkaVista appear only in the CHECKBOX statements. The second CHECKBOX UPDATE
    ''' rewrites LinkaVista but not LinkToBook.
    ''' </summary>
    Public Property LinkToBook As Integer
    Public Property LinkaVista As Integer

    Public Property DefValue As String
        Get
            Return _DefValue.Trim
        End Get
        Set(value As String)
            _DefValue = value
        End Set
    End Property

    ''' <summary>
    ''' Totalizable is sent as 1 or 0 by the TEXTBOX and CHECKBOX branches.
    ''' </summary>
    Public Property Totalizable As Boolean
    Public Property HourType As Boolean
    ''' <summary>
    ''' EnvironmentVariable enters the SQL as the digits of its underlying integer. Visual Basic
    ''' converts an enum to its number, not its name, when the enum is joined with text. The TEXTBOX
    ''' update gets the same result with an explicit CInt.
    ''' </summary>
    Public Property EnvironmentVariable As CLS_EnvironmentVariables.eVariable

    Public Property DisplayFormat As String = String.Empty
    Public Property FunctionInParameters As String
    Public Property FunctionOutParameters As String
    Public Property IsCheckBoxField As Boolean

    ''' <summary>
    ''' Sets the DataGridColumnStyle width to 110 pixels. For DELLISTBOX, LINKTABLE1 and LINKTABLE2,
    ''' Insert_ saves this width, so a new column of those kinds left at its default width is stored
    ''' with 110.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.Width = 110
    End Sub

    ''' <summary>
    ''' Adds this definition as a new tbc_book_grid row and returns the count read back by the
    ''' batch, which is 1 when the INSERT writes its row. It returns 0 without touching the database
    ''' in three cases: Nombre is reserved, TipoCampo matches no handled kind, or a CHECKBOX has no
    ''' valid Letra. The first and third cases show a message; an unmatched kind is silent.
    ''' </summary>
    Public Function Insert_() As Integer
        ' RowsAffected is only replaced when SQL actually runs, so every path that builds no SQL
        ' returns 0.
        Dim RowsAffected As Integer = 0
        Dim sql As String = String.Empty
        Try
            ' The reserved-name test runs on the trimmed Nombre, so surrounding spaces do not
            ' change its outcome. A reserved name skips the Select Case completely, and no SQL is
            ' built for it.
            If Not eBOOK.DataLayer.CLS_Book.isReservedName(_Nombre.Trim) Then
                ' The kind is compared trimmed and upper-cased, so " textbox " selects the TEXTBOX
                ' branch. A kind matching none of the cases leaves sql empty.
                Select Case _TipoCampo.Trim.ToUpper
                    ' All four list and link kinds share one INSERT. They differ only in the flag
                    ' written to TipoCampo and in the value sent to the Nombre column.
                    Case "DELLISTBOX", "LISTBOX", "LINKTABLE1", "LINKTABLE2"
                        Dim caption As String = String.Empty
                        ' LISTBOX and LINKTABLE1 produce 'Y'; LINKTABLE2 and DELLISTBOX produce
                        ' 'N'. The quotes belong to the value because it is concatenated bare into
                        ' the VALUES list.
                        If _TipoCampo.Trim.ToUpper = "LISTBOX" Then
                            caption = "'Y'"
                        ElseIf _TipoCampo.Trim.ToUpper = "LINKTABLE1" Then
                            caption = "'Y'"
                        ElseIf _TipoCampo.Trim.ToUpper = "LINKTABLE2" Then
                            caption = "'N'"
                        Else
                            caption = "'N'"
                        End If

                        ' The column list and the VALUES list must keep the same order and count.
                        ' ID_Plantilla fills bitkey, the caption flag fills TipoCampo, and the IIf
                        ' result fills Nombre. That IIf gives Width for DELLISTBOX, LINKTABLE1 and
                        ' LINKTABLE2, and the fixed 112 for LISTBOX. For example, an untouched
                        ' LINKTABLE2 writes 'N' and 110.
                        sql = "INSERT INTO tbc_book_grid (bitkey," &
                               "Descripcion," &
                               "TipoCampo," &
                               "Configuracion," &
                               "Obligatorio," &
                               "Longitud," &
                               "tabIndex," &
                               "Nombre," &
                               "nombre_campo," &
                               "Campo_Padre," &
                               "Campo_Filtro," &
                               "ID_Plantilla," &
                               "Nombre_Campo_BNG," &
                               "Es_Campo_Llave_BNG," &
                               "Tabla_BNG," &
                               "Oculto," &
                               "ActualizaCheca," &
                               "Duplicado," &
                               "Multiple," &
                               "SoloLecturaSiExiste," &
                               "SoloLectura," &
                               "Relacional," &
                               "NombreCampoBDD," &
                               "Documentacion," &
                               "ValidacionEspecial," &
                               "FuncionEspecial," &
                               "FuncionAutomatica," &
                               "DefValue, Totalizable, EnvironmentVariable," &
                               "DisplayFormat, " &
                               "FunctionInParameters, " &
                               "FunctionOutParameters) " &
                               "VALUES ( " & _ID_Plantilla & ", '" &
                               sqlEscape(_Descripcion) & "', " &
                               caption & ", " &
                               _Configuracion & ", '" &
                               _Obligatorio & "', " &
                               _Longitud & ", " &
                               Me.TabIndex & ", " &
                               IIf(_TipoCampo.Trim.ToUpper = "DELLISTBOX" OrElse _TipoCampo.Trim.ToUpper = "LINKTABLE1" OrElse _TipoCampo.Trim.ToUpper = "LINKTABLE2", Me.Width, 112) & ", '" &
                               sqlEscape(_NombreColumna) & "', '" &
                               sqlEscape(_Campo_Padre) & "', " & "'" &
                               sqlEscape(_Campo_Filtro) & "', " &
                               Me.ID_Plantilla & ", '" &
                               sqlEscape(_Nombre_Campo_BNG) & "', '" &
                               _Es_Campo_Llave_BNG & "', " &
                               _Tabla_BNG & ", " &
                               _Oculto & ", " & "'" &
                               _ActualizaCheca & "', " & "'" &
                               _Duplicado & "', '" &
                               Me.Multiple & "', '" &
                               Me.SoloLectura & "', '" &
                               Me.SoloLectura & "', " &
                               _Relacional & ", '" &
                               sqlEscape(_Nombre) & "', " & "'" &
                               sqlEscape(_Documentacion) & "', '" &
                               sqlEscape(_ValidacionEspecial) & "', '" &
                               sqlEscape(_FuncionEspecial) & "', '" &
                               _FuncionAutomatica & "', '" &
                               sqlEscape(_DefValue) & "', " & IIf(_HourType, 1, 0) & ", " &
                               _EnvironmentVariable & ", '" &
                               sqlEscape(_DisplayFormat) & "', '" &
                               sqlEscape(Me.FunctionInParameters) & "', '" &
                               sqlEscape(Me.FunctionOutParameters) & "');"
                        ' Putting SELECT @@ROWCOUNT in the same batch makes the scalar value
                        ' returned the number of rows the INSERT just added.
                        sql += "SELECT @@ROWCOUNT;"
                    Case "TEXTBOX"

                        ' The TEXTBOX row has no TipoCampo, Longitud or Nombre column. Instead it
                        ' carries Password, tablaPassword and webservice, and it takes Totalizable
                        ' from the Totalizable property as 1 or 0.
                        sql = "INSERT INTO tbc_book_grid(bitKey," &
                               "Descripcion," &
                               "Configuracion," &
                               "Obligatorio," &
                               "tabIndex," &
                               "nombre_campo," &
                               "Campo_Padre," &
                               "Campo_Filtro," &
                               "ID_Plantilla," &
                               "Nombre_Campo_BNG," &
                               "Es_Campo_Llave_BNG," &
                               "Tabla_BNG," &
                               "Password," &
                               "Oculto," &
                               "ActualizaCheca," &
                               "tablaPassword," &
                               "webservice," &
                               "Duplicado," &
                               "Multiple," &
                               "SoloLecturaSiExiste," &
                               "SoloLectura," &
                               "Relacional," &
                               "NombreCampoBDD," &
                               "Documentacion," &
                               "ValidacionEspecial," &
                               "FuncionEspecial," &
                               "FuncionAutomatica," &
                               "DefValue,Totalizable,EnvironmentVariable," &
                               "DisplayFormat, " &
                               "FunctionInParameters, " &
                               "FunctionOutParameters) " &
                               "VALUES  (" & _ID_Plantilla & ", '" &
                                sqlEscape(_Descripcion) & "', " &
                                _Configuracion & ", '" &
                                Me.Obligatorio & "', " &
                                Me.TabIndex & ", '" &
                                sqlEscape(_NombreColumna) & "', '" &
                                sqlEscape(_Campo_Padre) & "', '" &
                                sqlEscape(_Campo_Filtro) & "', " &
                                _ID_Plantilla & ", '" &
                                sqlEscape(_Nombre_Campo_BNG) & "', '" &
                                _Es_Campo_Llave_BNG & "', " &
                                _Tabla_BNG & ", '" &
                                sqlEscape(_Password) & "', " &
                                _Oculto & ", '" &
                                _ActualizaCheca & "', " &
                                _TablaPassword & ", '" &
                                sqlEscape(_WebService) & "', '" &
                                _Duplicado & "', '" &
                                _Multiple & "', '" &
                                _SoloLectura & "', '" &
                                _SoloLectura & "', " &
                                _Relacional & ", '" &
                                sqlEscape(_Nombre) & "', '" &
                                sqlEscape(_Documentacion) & "', '" &
                                sqlEscape(_ValidacionEspecial) & "', '" &
                                sqlEscape(_FuncionEspecial) & "', '" &
                                _FuncionAutomatica & "', '" &
                                sqlEscape(_DefValue) & "', " & IIf(_Totalizable, 1, 0) & ", " &
                                _EnvironmentVariable & ", '" &
                                sqlEscape(_DisplayFormat) & "', '" &
                                sqlEscape(Me.FunctionInParameters) & "', '" &
                                sqlEscape(Me.FunctionOutParameters) & "');"
                        sql += "SELECT @@ROWCOUNT;"

                    Case "CHECKBOX"

                        ' A CHECKBOX needs a Letra whose first character is a letter. The
                        ' emptiness test trims, but Chars(0) reads the untrimmed field. So "B"
                        ' passes, while " B", "7" and an empty value are refused with a message
                        ' and nothing is written.
                        If Not _Letra.Trim = String.Empty AndAlso Char.IsLetter(_Letra.Chars(0)) Then
                            sql = "DECLARE @Existentes INT; SELECT @Existentes = COUNT(*) FROM tbc_book_grid WHERE Letra = '" & sqlEscape(_Nombre.Trim) & "' AND bitKey = " & _ID_Plantilla & ";"
                            ' This INSERT adds Validacion, Formula, Letra, OrdenCalculo,
                            ' LinkToBook and LinkaVista. It writes SoloLectura only to
                            ' SoloLecturaSiExiste, and it has no Password, webservice, TipoCampo
                            ' or Longitud column.
                            sql &= "INSERT INTO tbc_book_grid(bitkey," &
                                "Descripcion," &
                                "Obligatorio," &
                                "Configuracion," &
                                "tabIndex," &
                                "nombre_campo," &
                                "Validacion," &
                                "Campo_Padre," &
                                "Campo_Filtro," &
                                "ID_Plantilla," &
                                "Nombre_Campo_BNG," &
                                "Es_Campo_Llave_BNG," &
                                "Tabla_BNG," &
                                "Oculto," &
                                "ActualizaCheca," &
                                "Multiple," &
                                "Formula," &
                                "Letra," &
                                "OrdenCalculo," &
                                "Duplicado," &
                                "SoloLecturaSiExiste," &
                                "Relacional," &
                                "NombreCampoBDD," &
                                "Documentacion," &
                                "ValidacionEspecial," &
                                "FuncionEspecial," &
                                "FuncionAutomatica," &
                                "LinkToBook," &
                                "LinkaVista," &
                                "DefValue," &
                                "Totalizable, " &
                                "EnvironmentVariable, " &
                                "DisplayFormat, " &
                                "FunctionInParameters, " &
                                "FunctionOutParameters) " &
                                "VALUES (" & _ID_Plantilla & ", '" &
                                sqlEscape(_Descripcion) & "', '" &
                                Me.Obligatorio & "', " &
                                _Configuracion & ", " &
                                Me.TabIndex & ", '" &
                                sqlEscape(_NombreColumna) & "', '" &
                                sqlEscape(_Validacion) & "', '" &
                                sqlEscape(_Campo_Padre) & "', '" &
                                sqlEscape(_Campo_Filtro) & "', " &
                                _ID_Plantilla & ", '" &
                                sqlEscape(_Nombre_Campo_BNG) & "', '" & sqlEscape(_Es_Campo_Llave_BNG) & "', " & _Tabla_BNG & ", " &
                                _Oculto & ", '" &
                                _ActualizaCheca & "', '" &
                                _Multiple & "', '" &
                                sqlEscape(_Formula) & "', '" &
                                sqlEscape(_Letra) & "', " &
                                _OrdenCalculo & ", '" &
                                _Duplicado & "', '" &
                                _SoloLectura & "', " &
                                _Relacional & ", '" &
                                sqlEscape(_Nombre) & "', '" &
                                sqlEscape(_Documentacion) & "', '" &
                                sqlEscape(_ValidacionEspecial) & "', '" &
                                sqlEscape(_FuncionEspecial) & "', '" &
                                _FuncionAutomatica & "', " &
                                Me.LinkToBook & ", " &
                                _LinkaVista & ", '" &
                                sqlEscape(_DefValue) & "', " & IIf(_Totalizable, 1, 0) & ", " &
                                _EnvironmentVariable & ", '" &
                                sqlEscape(_DisplayFormat) & "', '" &
                                sqlEscape(Me.FunctionInParameters) & "', '" &
                                sqlEscape(Me.FunctionOutParameters) & "');"
                            sql += "SELECT @@ROWCOUNT;"
                        Else
                            ' In this case sql stays empty, so the execution step below is skipped
                            ' and 0 is returned.
                            MessageBox.Show(String.Format("La columna {0} no tiene asignada la letra de su campo respectivo. Fila No actualizada", _Descripcion), "Agregar Columna", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                End Select

                ' This is the single execution point. Any branch or refusal that left sql empty
                ' never reaches the database.
                If sql.Trim <> String.Empty Then
                    ' The scalar result is converted implicitly to the Integer that Insert_
                    ' returns.
                    RowsAffected = SqlHelper.ExecuteScalar(sql, CONFIG.CONN_STRING_BOOK)
                End If
            Else
                MessageBox.Show(String.Format("La columna '{0}' tiene una descripción que esta dentro de las reservadas, solo lectura o no permitidas para este tipo de campo.{1}Por favor seleccione una diferente.", _Descripcion.Trim, vbCrLf), "Importante", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Return RowsAffected
        Catch ex As Exception
            ' After the message, the function reaches End Function without a Return, so Visual
            ' Basic hands back the Integer default of 0.
            MessageBox.Show(String.Format("Error:{0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Rewrites the existing tbc_book_grid row identified by ID_Datos, reading values mostly
    ''' through the trimming property getters. Each handled kind sends two UPDATE statements in one
    ''' batch: the first sets the full field list where ID matches, and the second rewrites a
    ''' smaller subset where both ID and the trimmed Nombre match. Unlike Insert_, it makes no
    ''' reserved-name or Letra check. LINKTABLE2, or any kind not listed, builds no SQL and returns
    ''' 0.
    ''' </summary>
    Public Function Update_() As Integer
        Dim RowsAffected As Integer = 0
        Dim sql As String = String.Empty
        Try
            Select Case _TipoCampo.Trim.ToUpper
                Case "DELLISTBOX", "LISTBOX", "LINKTABLE1"
                    ' TipoCampo is recomputed with the same mapping as Insert_: 'Y' for LISTBOX
                    ' and LINKTABLE1, 'N' for DELLISTBOX. Oculto, ActualizaCheca and Relacional
                    ' are concatenated bare, so each must already read as SQL, for example Oculto
                    ' as 'N' with its quotes and ActualizaCheca as 0.
                    sql = "UPDATE tbc_book_grid SET" &
                           " Descripcion = '" & sqlEscape(Me.Descripcion) & "'," &
                           " Longitud = " & Me.Longitud & "," &
                           " TipoCampo = " & IIf(_TipoCampo.Trim.ToUpper = "LISTBOX" OrElse _TipoCampo.Trim.ToUpper = "LINKTABLE1", "'Y'", "'N'") & "," &
                           " Obligatorio = '" & Me.Obligatorio & "'," &
                           " Configuracion = " & Me.Configuracion & "," &
                           " tabIndex = " & Me.TabIndex & "," &
                           " Campo_Padre = '" & sqlEscape(Me.Campo_Padre) & "'," &
                           " Campo_Filtro = '" & sqlEscape(Me.Campo_Filtro) & "'," &
                           " Nombre_Campo_BNG = '" & sqlEscape(Me.Nombre_Campo_BNG) & "'," &
                           " Es_Campo_Llave_BNG = '" & sqlEscape(Me.Es_Campo_Llave_BNG) & "'," &
                           " Tabla_BNG = " & Me.Tabla_BNG & "," &
                           " Oculto = " & Me.Oculto & "," &
                           " ActualizaCheca = " & _ActualizaCheca & "," &
                           "SoloLecturaSiExiste = '" & Me.SoloLectura & "'," &
                           "Duplicado = '" & Me.Duplicado & "'," &
                           "Multiple = '" & Me.Multiple & "'," &
                           "Relacional = " & Me.Relacional & "," &
                           "Documentacion = '" & sqlEscape(Me.Documentacion) & "', " &
                           "ValidacionEspecial = '" & sqlEscape(Me.ValidacionEspecial) & "', " &
                           "FuncionEspecial = '" & sqlEscape(Me.FuncionEspecial) & "', " &
                           "FuncionAutomatica = '" & sqlEscape(Me.FuncionAutomatica) & "', " &
                           "DefValue =  '" & sqlEscape(Me.DefValue.Trim()) & "', " &
                           "Totalizable = " & IIf(_HourType, 1, 0) & ", " &
                           "EnvironmentVariable = " & _EnvironmentVariable & ", " &
                           "DisplayFormat = '" & sqlEscape(_DisplayFormat) & "', " &
                           "FunctionInParameters = '" & sqlEscape(Me.FunctionInParameters) & "', " &
                           "FunctionOutParameters = '" & sqlEscape(Me.FunctionOutParameters) & "' " &
                           "WHERE ID = " & Me.ID_Datos & ";" & vbCrLf
                    ' This second statement only reaches the row if its stored Nombre equals the
                    ' trimmed Nombre. If the stored name differs, it updates nothing, while the
                    ' first statement still applies.
                    sql &= "UPDATE tbc_book_grid SET" &
                           " Descripcion = '" & sqlEscape(_Descripcion) & "'," &
                           " Longitud = " & Me.Longitud & "," &
                           " Configuracion = " & Me.Configuracion & "," &
                           " Campo_Padre = '" & sqlEscape(Me.Campo_Padre) & "'," &
                           " Campo_Filtro = '" & sqlEscape(Me.Campo_Filtro) & "'," &
                           " Nombre_Campo_BNG = '" & sqlEscape(Me.Nombre_Campo_BNG) & "'," &
                           " Es_Campo_Llave_BNG = '" & Me.Es_Campo_Llave_BNG & "'," &
                           " Tabla_BNG = " & Me.Tabla_BNG & "," &
                           "Duplicado = '" & Me.Duplicado & "'," &
                           "Multiple = '" & Me.Multiple & "'," &
                           "Relacional = " & Me.Relacional & "," &
                           "Documentacion = '" & sqlEscape(Me.Documentacion) & "', " &
                           "ValidacionEspecial = '" & sqlEscape(Me.ValidacionEspecial) & "', " &
                           "FuncionEspecial = '" & sqlEscape(Me.FuncionEspecial) & "', " &
                           "FuncionAutomatica = '" & Me.FuncionAutomatica & "', " &
                           "Totalizable = " & IIf(_HourType, 1, 0) & ", " &
                           "FunctionInParameters = '" & sqlEscape(Me.FunctionInParameters) & "', " &
                           "FunctionOutParameters = '" & sqlEscape(Me.FunctionOutParameters) & "' " &
                           "WHERE Nombre = '" & sqlEscape(_Nombre.Trim) & "' AND ID = " & Me.ID_Datos & ";" & vbCrLf

                Case "TEXTBOX"
                    ' The TEXTBOX update writes Password, tablaPassword and Webservice in place of
                    ' Longitud and TipoCampo. It sets neither Multiple nor Totalizable.
                    sql = "UPDATE tbc_book_grid SET" &
                           " Descripcion = '" & sqlEscape(Me.Descripcion) & "'," &
                           " Obligatorio = '" & Me.Obligatorio & "'," &
                           " Configuracion = " & Me.Configuracion & "," &
                           " tabIndex = " & Me.TabIndex & "," &
                           " Campo_Padre = '" & sqlEscape(Me.Campo_Padre) & "'," &
                           " Campo_Filtro = '" & sqlEscape(Me.Campo_Filtro) & "'," &
                           " Nombre_Campo_BNG = '" & sqlEscape(Me.Nombre_Campo_BNG) & "'," &
                           " Es_Campo_Llave_BNG = '" & Me.Es_Campo_Llave_BNG & "'," &
                           " Tabla_BNG = " & Me.Tabla_BNG & "," &
                           " Oculto = " & Me.Oculto & "," &
                           " ActualizaCheca = " & _ActualizaCheca & "," &
                           "SoloLecturaSiExiste = '" & Me.SoloLectura & "'," &
                           "Password = '" & sqlEscape(Me.Password) & "', " &
                           "tablaPassword = " & Me.TablaPassword & ", " &
                           "Webservice = '" & sqlEscape(Me.WebService.Trim) & "', " &
                           "Duplicado = '" & Me.Duplicado & "'," &
                           "Relacional = " & Me.Relacional & "," &
                           "Documentacion = '" & sqlEscape(Me.Documentacion) & "', " &
                           "ValidacionEspecial = '" & sqlEscape(Me.ValidacionEspecial) & "', " &
                           "FuncionEspecial = '" & sqlEscape(Me.FuncionEspecial) & "', " &
                           "FuncionAutomatica = '" & Me.FuncionAutomatica & "', " &
                           "DefValue =  '" & sqlEscape(Me.DefValue.Trim()) & "', " &
                           "EnvironmentVariable = " & sqlEscape(CInt(_EnvironmentVariable)) & ", " &
                           "DisplayFormat = '" & sqlEscape(_DisplayFormat) & "', " &
                           "FunctionInParameters = '" & sqlEscape(Me.FunctionInParameters) & "', " &
                           "FunctionOutParameters = '" & sqlEscape(Me.FunctionOutParameters) & "' " &
                           "WHERE ID = " & Me.ID_Datos & ";"
                    ' This statement is appended straight after the first one's semicolon, which
                    ' alone keeps the two statements apart in the batch. It uses the same
                    ' Nombre-and-ID filter as the list kinds.
                    sql &= "UPDATE tbc_book_grid SET" &
                           " Descripcion = '" & sqlEscape(Me.Descripcion) & "'," &
                           " Configuracion = " & Me.Configuracion & "," &
                           " Campo_Padre = '" & sqlEscape(Me.Campo_Padre) & "'," &
                           " Campo_Filtro = '" & sqlEscape(Me.Campo_Filtro) & "'," &
                           " Nombre_Campo_BNG = '" & sqlEscape(Me.Nombre_Campo_BNG) & "'," &
                           " Es_Campo_Llave_BNG = '" & Me.Es_Campo_Llave_BNG & "'," &
                           " Tabla_BNG = " & Me.Tabla_BNG & "," &
                           "Password = '" & sqlEscape(Me.Password) & "', " &
                           "tablaPassword = " & Me.TablaPassword & ", " &
                           "Webservice = '" & sqlEscape(Me.WebService.Trim) & "', " &
                           "Duplicado = '" & Me.Duplicado & "'," &
                           "Relacional = " & Me.Relacional & "," &
                           "Documentacion = '" & sqlEscape(Me.Documentacion) & "', " &
                           "ValidacionEspecial = '" & sqlEscape(Me.ValidacionEspecial) & "', " &
                           "FuncionEspecial = '" & sqlEscape(Me.FuncionEspecial) & "', " &
                           "FuncionAutomatica = '" & Me.FuncionAutomatica & "', " &
                           "FunctionInParameters = '" & sqlEscape(Me.FunctionInParameters) & "', " &
                           "FunctionOutParameters = '" & sqlEscape(Me.FunctionOutParameters) & "' " &
                           "WHERE Nombre = '" & sqlEscape(_Nombre.Trim) & "' AND ID = " & Me.ID_Datos & ";"

                Case "CHECKBOX"
                    ' The CHECKBOX update writes Validacion, Formula, OrdenCalculo, LinkToBook and
                    ' LinkaVista, but not Letra, so the letter stored at insertion is kept.
                    sql = "UPDATE tbc_book_grid SET" &
                           " Descripcion = '" & sqlEscape(Me.Descripcion) & "'," &
                           " Obligatorio = '" & Me.Obligatorio & "'," &
                           " Configuracion = " & Me.Configuracion & "," &
                           " tabIndex = " & Me.TabIndex & "," &
                           " Validacion = '" & sqlEscape(Me.Validacion) & "'," &
                           " Campo_Padre = '" & sqlEscape(Me.Campo_Padre) & "'," &
                           " Campo_Filtro = '" & sqlEscape(Me.Campo_Filtro) & "'," &
                           " Nombre_Campo_BNG = '" & sqlEscape(Me.Nombre_Campo_BNG) & "'," &
                           " Es_Campo_Llave_BNG = '" & Me.Es_Campo_Llave_BNG & "'," &
                           " Tabla_BNG = " & Me.Tabla_BNG & "," &
                           " Oculto = " & Me.Oculto & "," &
                           " ActualizaCheca = " & _ActualizaCheca & "," &
                           "Duplicado = '" & Me.Duplicado & "'," &
                           "SoloLecturaSiExiste = '" & Me.SoloLectura & "'," &
                           "Formula = '" & sqlEscape(Me.Formula) & "'," &
                           "OrdenCalculo = " & Me.OrdenCalculo & "," &
                           "Relacional = " & Me.Relacional & "," &
                           "Documentacion = '" & sqlEscape(Me.Documentacion) & "', " &
                           "ValidacionEspecial = '" & sqlEscape(Me.ValidacionEspecial) & "', " &
                           "FuncionEspecial = '" & sqlEscape(Me.FuncionEspecial) & "', " &
                           "FuncionAutomatica = '" & Me.FuncionAutomatica & "', " &
                           "LinkToBook = " & Me.LinkToBook & ", " &
                           "LinkaVista = " & Me.LinkaVista & ", " &
                           "DefValue =  '" & sqlEscape(Me.DefValue.Trim()) & "', " &
                           "Totalizable = " & IIf(_Totalizable, 1, 0) & ", " &
                           "EnvironmentVariable = " & _EnvironmentVariable & ", " &
                           "DisplayFormat = '" & sqlEscape(_DisplayFormat) & "', " &
                           "FunctionInParameters = '" & sqlEscape(Me.FunctionInParameters) & "', " &
                           "FunctionOutParameters = '" & sqlEscape(Me.FunctionOutParameters) & "' " &
                           "WHERE ID = " & Me.ID_Datos & ";" & vbCrLf
                    ' Repeats Validacion, Formula, OrdenCalculo and LinkaVista, but not
                    ' LinkToBook, for the row whose ID and Nombre both match.
                    sql &= "UPDATE tbc_book_grid SET" &
                           " Descripcion = '" & sqlEscape(Me.Descripcion) & "'," &
                           " Configuracion = " & Me.Configuracion & "," &
                           " Validacion = '" & sqlEscape(Me.Validacion) & "'," &
                           " Campo_Padre = '" & sqlEscape(Me.Campo_Padre) & "'," &
                           " Campo_Filtro = '" & sqlEscape(Me.Campo_Filtro) & "'," &
                           " Nombre_Campo_BNG = '" & sqlEscape(Me.Nombre_Campo_BNG) & "'," &
                           " Es_Campo_Llave_BNG = '" & Me.Es_Campo_Llave_BNG & "'," &
                           " Tabla_BNG = " & Me.Tabla_BNG & "," &
                           "Formula = '" & sqlEscape(Me.Formula) & "'," &
                           "OrdenCalculo = " & Me.OrdenCalculo & "," &
                           "Duplicado = '" & Me.Duplicado & "'," &
                           "Relacional = " & Me.Relacional & "," &
                           "Documentacion = '" & sqlEscape(Me.Documentacion) & "', " &
                           "ValidacionEspecial = '" & sqlEscape(Me.ValidacionEspecial) & "', " &
                           "FuncionEspecial = '" & sqlEscape(Me.FuncionEspecial) & "', " &
                           "FuncionAutomatica = '" & Me.FuncionAutomatica & "', " &
                           "LinkaVista = " & Me.LinkaVista & ", " &
                           "Totalizable = " & IIf(_Totalizable, 1, 0) & ", " &
                           "FunctionInParameters = '" & sqlEscape(Me.FunctionInParameters) & "', " &
                           "FunctionOutParameters = '" & sqlEscape(Me.FunctionOutParameters) & "' " &
                           "WHERE Nombre = '" & sqlEscape(_Nombre.Trim) & "' AND ID = " & Me.ID_Datos & ";" & vbCrLf
            End Select

            ' As in Insert_, the database is called only when a branch has built SQL.
            If sql.Trim <> String.Empty Then
                RowsAffected = SqlHelper.ExecuteScalar(sql, CONFIG.CONN_STRING_BOOK)
            End If

            Return RowsAffected
        Catch ex As Exception
            ' After the message, the function ends without a Return and yields the Integer default
            ' of 0.
            MessageBox.Show(String.Format("Error:{0}", ex.Message), "ERROR FATAL Método Update", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

End Class
End Namespace
