' A list-view row that carries the full configuration of one form field or grid column, so that a
' field list can show it and keep its settings with the row. A caller builds it with the
' constructor defaults, fills it from a CLS_Controles through setPropertiesAsThisControl or from a
' CLS_TextBoxColumn through setPropertiesAsThisColumn, and then calls addItem to place it in a
' ListView. The copy methods stamp TipoSec with "Fijo" or "Columna", and addItem shows that value
' as the row's second cell while TipoCampo chooses its icon. Every property is a plain
' backing-field accessor with no validation, so values arrive in the row exactly as the source
' object held them.
Imports System.Windows.Forms

Namespace eBOOK
''' <summary>
''' Inherits ListViewItem so that the same object is both the visible row and the holder of the
''' field's settings; code that reads a selected item can cast it back to this type to get the
''' configuration.
''' </summary>
Public Class CLS_ListViewItem
    Inherits System.Windows.Forms.ListViewItem

    
    ''' <summary>
    ''' Sets defaults for a row that has not yet been filled from a control or column. The flag-like
    ''' string properties take their values from StringTable.a using two keys: Obligatorio,
    ''' EsCampoBase, Relacional, Duplicado and Multiple share one key, and Oculto, SoloLectura and
    ''' FuncionAutomatica share the other.
    ''' </summary>
    Public Sub New(ByVal esVista As Boolean)
        MyBase.New()
        Obligatorio = StringTable.a(-680624216)
        EsCampoBase = StringTable.a(-680624216)
        Oculto = StringTable.a(-680592834)
        SoloLectura = StringTable.a(-680592834)
        Relacional = StringTable.a(-680624216)
        ' A new field starts with a length of 50 and a width of 112 unless a copy method or caller
        ' overwrites them.
        Longitud = 50
        WebService = String.Empty
        Duplicado = StringTable.a(-680624216)
        Multiple = StringTable.a(-680624216)
        Formula = String.Empty
        Documentacion = String.Empty
        ValidacionEspecial = String.Empty
        FuncionEspecial = String.Empty
        FuncionAutomatica = StringTable.a(-680592834)
        Width = 112
        ' LinkaVista, Multilinea and FieldIsEmail are set here to the same values as their field
        ' initializers, so a row that is never filled still reads 0, False and 0.
        LinkaVista = 0
        Multilinea = False
        FieldIsEmail = 0
    End Sub

    ''' <summary>
    ''' Holds the ListView passed to the most recent addItem call; it stays Nothing until addItem
    ''' runs.
    ''' </summary>
    Private LsV1 As System.Windows.Forms.ListView
    Private _ID As Integer                      '| Propiedad para almacenar el ID real de la columna
    Private _Descripcion As String = String.Empty
    Private _Obligatorio As String = String.Empty
    Private m_Configuracion As Integer          ' Indica la tabla de conexion que pertenece el campo
    Private _Campo_Padre As String = String.Empty
    Private _Campo_Filtro As String = String.Empty
    ''' <summary>
    ''' In VB, assigning Nothing to an Integer stores 0, so this field and the other Integer fields
    ''' initialized this way all start at zero.
    ''' </summary>
    Private _Tabla_BNG As Integer = Nothing     'Indica la tabla con la cual se le va a mapear el control
    Private _Campo_BNG As String = String.Empty 'Indica el campo con el cual se va a mapear el control de la tabla_BNG
    Private _Es_Campo_Llave_BNG As String = String.Empty 'Indica si el campo seleccionado es campo llave a la hora de traer datos o enviar datos a la tabla_BNG
    Private _ID_Plantilla As Integer = Nothing 'Id plantilla al cual esta ligado el control
    Private _TipoCampo As String = String.Empty
    Private _TipoSec As String = String.Empty
    Private _Hidden As String = String.Empty
    Private _Password As String = String.Empty
    Private _TablaPassword As Integer = Nothing
    Private _Longitud As Integer = Nothing
    Private _ValidacionExpression As String = String.Empty 'Indica como se va a validar el campo de acuerdo con la configuracion del cliente
    Private _TabIndex As Integer = Nothing
    Private _ID_Datos As Integer = Nothing
    Private _NombreColumna As String = String.Empty
    Private _WebService As String = String.Empty
    Private _Duplicado As String = String.Empty
    Private _Multiple As String = String.Empty
    Private _Formula As String = String.Empty
    Private _Letra As String = String.Empty
    Private _OrdenCalculo As Integer = Nothing
    Private _Width As Integer = Nothing
    Private _SoloLectura As String = String.Empty
    Private _esCampoBase As String = String.Empty
    Private _Relacional As String = String.Empty
    ''' <summary>
    ''' Unlike most string fields, this one has no initializer, so Nombre returns Nothing until it
    ''' is set, either directly or through a copy method.
    ''' </summary>
    Private _Nombre As String
    Private _Documentacion As String = String.Empty
    Private _idMaximo As Integer = Nothing
    Private _ValidacionEspecial As String = String.Empty
    Private _FuncionEspecial As String = String.Empty
    Private _FuncionAutomatica As String = String.Empty
    Private _LinkaVista As Integer = 0
    Private _Multilinea As Boolean = False
    Private _HourType As Boolean = False
    Private _FieldIsEmail As Integer = 0
    ''' <summary>
    ''' LinkToBook and FieldIsEmail are not assigned by either copy method, so they keep their
    ''' constructor values unless a caller sets them directly.
    ''' </summary>
    Private _LinkToBook As Integer = 0
    Property LinkToBook As Integer
        Get
            Return _LinkToBook
        End Get
        Set(value As Integer)
            _LinkToBook = value
        End Set
    End Property


    Property FieldIsEmail As Integer
        Get
            Return _FieldIsEmail
        End Get
        Set(value As Integer)
            _FieldIsEmail = value
        End Set
    End Property

    Property HourType As Boolean
        Get
            Return _HourType
        End Get
        Set(value As Boolean)
            _HourType = value
        End Set
    End Property


    Property Multilinea() As Boolean
        Get
            Return _Multilinea
        End Get
        Set(ByVal value As Boolean)
            _Multilinea = value
        End Set
    End Property


    Property FuncionAutomatica() As String
        Get
            Return _FuncionAutomatica
        End Get
        Set(ByVal value As String)
            _FuncionAutomatica = value
        End Set
    End Property

    Property LinkaVista() As Integer
        Get
            Return _LinkaVista
        End Get
        Set(ByVal value As Integer)
            _LinkaVista = value
        End Set
    End Property

    Property FuncionEspecial() As String
        Get
            Return _FuncionEspecial
        End Get
        Set(ByVal value As String)
            _FuncionEspecial = value
        End Set
    End Property
    Property ValidacionEspecial() As String
        Get
            Return _ValidacionEspecial
        End Get
        Set(ByVal value As String)
            _ValidacionEspecial = value
        End Set
    End Property
    Property idMaximo() As Integer
        Get
            Return _idMaximo
        End Get
        Set(ByVal value As Integer)
            _idMaximo = value
        End Set
    End Property
    Property Documentacion() As String
        Get
            Return _Documentacion
        End Get
        Set(ByVal value As String)
            _Documentacion = value
        End Set
    End Property
    Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal value As String)
            _Nombre = value
        End Set
    End Property
    Property Relacional() As String
        Get
            Return _Relacional
        End Get
        Set(ByVal value As String)
            _Relacional = value
        End Set
    End Property
    Property EsCampoBase() As String
        Get
            Return _esCampoBase
        End Get
        Set(ByVal value As String)
            _esCampoBase = value
        End Set
    End Property
    Property SoloLectura() As String
        Get
            Return _SoloLectura
        End Get
        Set(ByVal value As String)
            _SoloLectura = value
        End Set
    End Property
    Property Width() As Integer
        Get
            Return _Width
        End Get
        Set(ByVal value As Integer)
            _Width = value
        End Set
    End Property
    Property OrdenCalculo() As Integer
        Get
            Return _OrdenCalculo
        End Get
        Set(ByVal value As Integer)
            _OrdenCalculo = value
        End Set
    End Property
    Property Letra() As String
        Get
            Return _Letra
        End Get
        Set(ByVal value As String)
            _Letra = value
        End Set
    End Property
    Property Formula() As String
        Get
            Return _Formula
        End Get
        Set(ByVal value As String)
            _Formula = value
        End Set
    End Property
    Property Multiple() As String
        Get
            Return _Multiple
        End Get
        Set(ByVal value As String)
            _Multiple = value
        End Set
    End Property
    Property Duplicado() As String
        Get
            Return _Duplicado
        End Get
        Set(ByVal value As String)
            _Duplicado = value
        End Set
    End Property
    Property WebService() As String
        Get
            Return _WebService
        End Get
        Set(ByVal value As String)
            _WebService = value
        End Set
    End Property
    Property NombreColumna() As String
        Get
            Return _NombreColumna
        End Get
        Set(ByVal value As String)
            _NombreColumna = value
        End Set
    End Property
    Public Property ID_Datos() As Integer
        Get
            Return Me._ID_Datos
        End Get
        Set(ByVal Value As Integer)
            Me._ID_Datos = Value
        End Set
    End Property
    Property TabIndex() As Integer
        Get
            Return _TabIndex
        End Get
        Set(ByVal value As Integer)
            _TabIndex = value
        End Set
    End Property

    Property ID() As Integer
        Get
            Return _ID
        End Get
        Set(ByVal value As Integer)
            _ID = value
        End Set
    End Property

    Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal value As String)
            _Descripcion = value
        End Set
    End Property
    Property Obligatorio() As String
        Get
            Return _Obligatorio
        End Get
        Set(ByVal value As String)
            _Obligatorio = value
        End Set
    End Property

    Property Configuracion() As Integer
        Get
            Return m_Configuracion
        End Get
        Set(ByVal value As Integer)
            m_Configuracion = value
        End Set
    End Property

    Property Campo_Padre() As String
        Get
            Return _Campo_Padre
        End Get
        Set(ByVal value As String)
            _Campo_Padre = value
        End Set
    End Property

    Property Campo_Filtro() As String
        Get
            Return _Campo_Filtro
        End Get
        Set(ByVal value As String)
            _Campo_Filtro = value
        End Set
    End Property

    Property Tabla_BNG() As Integer
        Get
            Return _Tabla_BNG
        End Get
        Set(ByVal value As Integer)
            _Tabla_BNG = value
        End Set
    End Property

    ''' <summary>
    ''' The public name Nombre_Campo_BNG is backed by _Campo_BNG; both copy methods fill it from the
    ''' source's Nombre_Campo_BNG.
    ''' </summary>
    Property Nombre_Campo_BNG() As String
        Get
            Return _Campo_BNG
        End Get
        Set(ByVal value As String)
            _Campo_BNG = value
        End Set
    End Property

    Property Es_Campo_Llave_BNG() As String
        Get
            Return _Es_Campo_Llave_BNG
        End Get
        Set(ByVal value As String)
            _Es_Campo_Llave_BNG = value
        End Set
    End Property

    Property ID_Plantilla() As Integer
        Get
            Return _ID_Plantilla
        End Get
        Set(ByVal value As Integer)
            _ID_Plantilla = value
        End Set
    End Property

    Property TipoCampo() As String
        Get
            Return _TipoCampo
        End Get
        Set(ByVal value As String)
            _TipoCampo = value
        End Set
    End Property
    Property TipoSec() As String
        Get
            Return _TipoSec
        End Get
        Set(ByVal value As String)
            _TipoSec = value
        End Set
    End Property

    ''' <summary>
    ''' Oculto is stored in _Hidden, so a search for the field name will not find this property.
    ''' </summary>
    Property Oculto() As String
        Get
            Return _Hidden
        End Get
        Set(ByVal value As String)
            _Hidden = value
        End Set
    End Property

    Property Password() As String
        Get
            Return _Password
        End Get
        Set(ByVal value As String)
            _Password = value
        End Set
    End Property

    Property TablaPassword() As Integer
        Get
            Return _TablaPassword
        End Get
        Set(ByVal value As Integer)
            _TablaPassword = value
        End Set
    End Property

    Property Longitud() As Integer
        Get
            Return _Longitud
        End Get
        Set(ByVal value As Integer)
            _Longitud = value
        End Set
    End Property

    ''' <summary>
    ''' Validacion reads and writes _ValidacionExpression; both copy methods move the source's
    ''' Validacion value through it unchanged.
    ''' </summary>
    Property Validacion() As String
        Get
            Return Me._ValidacionExpression
        End Get
        Set(ByVal value As String)
            Me._ValidacionExpression = value
        End Set
    End Property

    ''' <summary>
    ''' Makes this object a visible row of lstView: the text is Descripcion, the icon comes from
    ''' TipoCampo, and the second cell is TipoSec. TipoCampo and TipoSec must not be Nothing,
    ''' because calling Trim on Nothing throws a NullReferenceException. Both start as String.Empty,
    ''' which trims to "" and falls to the default branch.
    ''' </summary>
    Public Sub addItem(lstView As ListView)
        LsV1 = lstView
        ' Sets a baseline index before the Select. Every branch of the Select assigns its own
        ' value, so this line only matters while TipoCampo is being evaluated.
        Me.ImageIndex = 0
        Me.Text = Me.Descripcion

        ' Only the exact trimmed strings "Texto", "Imagen", "Audio" and "Video" map to indexes 0
        ' to 3 in the ListView's image list. For example, " Imagen " trims to "Imagen" and gets
        ' index 1.
        Select Case TipoCampo.Trim
            Case "Texto"
                Me.ImageIndex = 0
            Case "Imagen"
                Me.ImageIndex = 1
            Case "Audio"
                Me.ImageIndex = 2
            Case "Video"
                Me.ImageIndex = 3
            ' Any other type falls here. For example, "Fecha" or an empty TipoCampo both get index
            ' 4.
            Case Else
                Me.ImageIndex = 4
        End Select
        ' WinForms does not let one ListViewItem belong to two lists at once, so calling addItem
        ' again without first removing the item makes Items.Add throw.
        LsV1.Items.Add(Me)
        ' Added after the row text, so TipoSec becomes sub-item 1 and appears in the list's second
        ' column. With the copy methods, this cell reads "Fijo" for controls or "Columna" for grid
        ' columns.
        Me.SubItems.Add(TipoSec.Trim)
    End Sub

    ''' <summary>
    ''' Copies the settings of a form control into this row, property by property, with no
    ''' conversion. NombreColumna is not assigned here, so it keeps whatever it held before.
    ''' EsCampoBase is read from the control's esCampoBase member.
    ''' </summary>
    Public Sub setPropertiesAsThisControl(Ctrl As CLS_Controles)
        Campo_Filtro = Ctrl.Campo_Filtro
        Campo_Padre = Ctrl.Campo_Padre
        Configuracion = Ctrl.Configuracion
        Descripcion = Ctrl.Descripcion
        Documentacion = Ctrl.Documentacion
        Duplicado = Ctrl.Duplicado
        Es_Campo_Llave_BNG = Ctrl.Es_Campo_Llave_BNG
        EsCampoBase = Ctrl.esCampoBase
        Formula = Ctrl.Formula
        FuncionAutomatica = Ctrl.FuncionAutomatica
        FuncionEspecial = Ctrl.FuncionEspecial
        ID = Ctrl.ID
        ID_Datos = Ctrl.ID_Datos
        ID_Plantilla = Ctrl.ID_Plantilla
        idMaximo = Ctrl.idMaximo
        Letra = Ctrl.Letra
        LinkaVista = Ctrl.LinkaVista
        Longitud = Ctrl.Longitud
        Multiple = Ctrl.Multiple
        Nombre = Ctrl.Nombre
        Nombre_Campo_BNG = Ctrl.Nombre_Campo_BNG
        Obligatorio = Ctrl.Obligatorio
        Oculto = Ctrl.Oculto
        OrdenCalculo = Ctrl.OrdenCalculo
        Password = Ctrl.Password
        Relacional = Ctrl.Relacional
        SoloLectura = Ctrl.SoloLectura
        TabIndex = Ctrl.TabIndex
        Tabla_BNG = Ctrl.Tabla_BNG
        TablaPassword = Ctrl.TablaPassword
        TipoCampo = Ctrl.TipoCampo
        ' TipoSec is fixed to "Fijo" instead of copied; addItem later shows this value in the
        ' row's second cell.
        TipoSec = "Fijo"
        Validacion = Ctrl.Validacion
        ValidacionEspecial = Ctrl.ValidacionEspecial
        WebService = Ctrl.WebService
        Width = Ctrl.Width
        ' Multilinea and HourType are copied here, but not FieldIsEmail or LinkToBook.
        Multilinea = Ctrl.Multilinea
        HourType = Ctrl.HourType
    End Sub
    ''' <summary>
    ''' Fills this row from a grid column in the same way as setPropertiesAsThisControl, but it also
    ''' sets NombreColumna. EsCampoBase and Multilinea are not assigned here, so a fresh row keeps
    ''' the constructor values for both.
    ''' </summary>
    Public Sub setPropertiesAsThisColumn(ByVal col As CLS_TextBoxColumn)
        Campo_Filtro = col.Campo_Filtro
        Campo_Padre = col.Campo_Padre
        Configuracion = col.Configuracion
        Descripcion = col.Descripcion
        Documentacion = col.Documentacion
        Duplicado = col.Duplicado
        Es_Campo_Llave_BNG = col.Es_Campo_Llave_BNG
        Formula = col.Formula
        FuncionAutomatica = col.FuncionAutomatica
        FuncionEspecial = col.FuncionEspecial
        ID = col.ID
        ID_Datos = col.ID_Datos
        ID_Plantilla = col.ID_Plantilla
        idMaximo = col.idMaximo
        Letra = col.Letra
        LinkaVista = col.LinkaVista
        Longitud = col.Longitud
        Multiple = col.Multiple
        Nombre = col.Nombre
        Nombre_Campo_BNG = col.Nombre_Campo_BNG
        NombreColumna = col.NombreColumna
        Obligatorio = col.Obligatorio
        Oculto = col.Oculto
        OrdenCalculo = col.OrdenCalculo
        Password = col.Password
        Relacional = col.Relacional
        SoloLectura = col.SoloLectura
        TabIndex = col.TabIndex
        Tabla_BNG = col.Tabla_BNG
        TablaPassword = col.TablaPassword
        TipoCampo = col.TipoCampo
        ' TipoSec is fixed to "Columna", so after addItem the second cell tells column-sourced
        ' rows apart from control-sourced rows.
        TipoSec = "Columna"
        Validacion = col.Validacion
        ValidacionEspecial = col.ValidacionEspecial
        WebService = col.WebService
        Width = col.Width
        ' HourType is the last property copied; FieldIsEmail and LinkToBook remain untouched by
        ' this method as well.
        HourType = col.HourType
    End Sub

End Class
End Namespace
