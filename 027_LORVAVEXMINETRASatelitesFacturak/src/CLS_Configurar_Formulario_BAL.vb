' Gives a business-layer face to CLS_Configurar_Formulario_DAL, which stores per-form component
' settings. Nearly every data method forwards its arguments to one private DAL instance and
' returns its result unchanged, so the connection string set here is the one that instance uses.
' Two methods add logic of their own. One reads the default search type for received documents
' from the component rows. The other builds, in memory, the eBook structure: a book description
' plus a five-field template that matches those setting records.
Imports LORVAVEX.MINETRA.Satellits
Imports LORVAVEX.MINETRA.CoreFoundation

Public Class CLS_Configurar_Formulario_BAL
    ''' <summary>
    ''' Created with the BAL object and shared by every member, so one BAL instance always talks to
    ''' one DAL instance and its connection string.
    ''' </summary>
    Private fh As CLS_Configurar_Formulario_DAL = New CLS_Configurar_Formulario_DAL
    Public Const BookName As String = "Config_Formulario"
    ''' <summary>
    ''' Stamped onto the template built in GetConf_FormularioBookStructure.
    ''' </summary>
    Public Const TemplateVersion As String = "4.4.0.8"
    ''' <summary>
    ''' Holds no value itself: both getter and setter go straight to the DAL instance.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return Me.fh.ConnectionString()
        End Get
        Set(ByVal value As String)
            Me.fh.ConnectionString = value
        End Set
    End Property

    Public Function Insert(ByVal ConfigurarFacRecInfo As CLS_Configurar_Formulario_Info) As Integer
        Return Me.fh.Insert(ConfigurarFacRecInfo)
    End Function

    Public Function Update(ByVal ConfigurarFacRecInfo As CLS_Configurar_Formulario_Info) As Integer
        Return Me.fh.Update(ConfigurarFacRecInfo)
    End Function

    Public Function GetentityObject(ByVal Row As DataRow) As CLS_Configurar_Formulario_Info
        Return Me.fh.GetentityObject(Row)
    End Function

    Private Function GetentityObject() As List(Of CLS_Configurar_Formulario_Info)
        Return Me.fh.GetentityObject()
    End Function

    Public Function InstallDefaultValues() As Boolean

        Return fh.InstallDefaultValues()

    End Function

    Public Function GetComponente(ByVal componente As String, ByVal Descripcion As String, ByVal Formulario As String, ByVal Tipo As String) As Integer
        Return Me.fh.GetComponente(componente, Descripcion, Formulario, Tipo)
    End Function

    Public Function MetodoBusquedaActual(ByVal Formulario As String) As String
        Return Me.fh.MetodoBusquedaActual(Formulario)
    End Function

    ''' <summary>
    ''' Unlike the four-argument overload, which returns an Integer, this one returns the matching
    ''' rows as a DataTable; ValidarTipoBusquedaDefaultRecibidos relies on it.
    ''' </summary>
    Public Function GetComponente(ByVal Formulario As String, ByVal Tipo As String) As DataTable
        Return Me.fh.GetComponente(Formulario, Tipo)
    End Function

    Public Function MetodoBusquedaActualInfo(ByVal Formulario As String) As CLS_Configurar_Formulario_Info
        Return Me.fh.MetodoBusquedaActualInfo(Formulario)
    End Function

    ''' <summary>
    ''' Column-by-column counterpart of the Info-based Update above.
    ''' </summary>
    Public Function Update(ByVal Id As Integer, ByVal Componente As String, ByVal Estatus As Integer, ByVal Formulario As String) As Integer
        Return Me.fh.Update(Id, Componente, Estatus, Formulario)
    End Function

    ''' <summary>
    ''' Returns 0 when no row matches; otherwise the Componente of the first row, converted to
    ''' Integer (a stored "2" gives 2). Any further rows are ignored, and a non-numeric Componente
    ''' makes CType throw.
    ''' </summary>
    Public Function ValidarTipoBusquedaDefaultRecibidos() As Integer
        Dim tipo_de_busqueda = 0
        ' The alias is this same instance, so the lookup uses the connection string already set
        ' here.
        Dim tipos_comprobantes_Formulario As CLS_Configurar_Formulario_BAL = Me
        ' By the two-argument signature, the first argument is the Formulario and the second the
        ' Tipo.
        Dim dt As DataTable = tipos_comprobantes_Formulario.GetComponente("RADIO_BTN_BUSQUEDA_DEFAULT", "RECIBIDOS")
        If dt.Rows.Count > 0 Then
            tipo_de_busqueda = CType(dt.Rows(0).Item("Componente"), Integer)
        End If
        Return tipo_de_busqueda
    End Function


    ''' <summary>
    ''' Builds objects only and persists nothing; any failure inside is rethrown as a plain
    ''' Exception carrying a Spanish message.
    ''' </summary>
    Function GetConf_FormularioBookStructure(ByVal _AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure

        Try

            Dim Book_Discription As String = "Configuración del formulario."

            Dim Book As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            With Book
                ' Both folio counters start at 1 for a new book.
                .ActualFolio = 1
                .InitialFolio = 1
                ' Takes the login of the globally stored current user.
                .LastUser = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login
                .Name = CLS_Configurar_Formulario_BAL.BookName
                .Description = Book_Discription
                .IsForModule = True
                .ModuleName = ModuleInformation.Facturak
                .Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Disables
            End With

            Dim Fields As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection

            ' Fields are laid out in one column at X 0, going down by 20 per field (Y 20, 40, 60,
            ' 80, 100).
            Dim Field As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With Field
                .Coord_X = 0
                .Coord_Y = 20
                .Description = "Componente"
                .Documentation = "Componente"
                .FieldName = "Componente"
                .FieldType = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String
                .isMandatory = True
                .Length = 500
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 0
                .Width = 500
            End With
            Fields.Add(Field)

            Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With Field
                .Coord_X = 0
                .Coord_Y = 40
                .Description = "Formulario"
                .Documentation = "Formulario"
                .FieldName = "Formulario"
                .FieldType = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String
                .isMandatory = True
                .Length = 500
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 500
            End With
            Fields.Add(Field)

            Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With Field
                .Coord_X = 0
                .Coord_Y = 60
                .Description = "Tipo"
                .Documentation = "Tipo"
                .FieldName = "Tipo"
                .FieldType = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String
                .isMandatory = True
                .Length = 20
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 1
                .Width = 112
            End With
            Fields.Add(Field)

            Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With Field
                .Coord_X = 0
                .Coord_Y = 80
                .Description = "Estatus"
                .Documentation = "Estatus"
                .FieldName = "Estatus"
                .FieldType = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String
                .isMandatory = True
                ' Length 1 limits the value to a single character.
                .Length = 1
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 2
                .Width = 50

            End With
            Fields.Add(Field)

            ' ''No debe de ser editable
            Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With Field
                .Coord_X = 0
                .Coord_Y = 100
                .Description = "Id"
                .Documentation = "Id"
                .FieldName = "Id"
                ' Id is the only integer field here, and Read_Only is not assigned, so it keeps
                ' whatever default CLS_Template_Fields gives it.
                .FieldType = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.DATA_ENTERO
                .isMandatory = True
                .Length = 1
                .Letter = String.Empty
                .SectionType = "E"
                .TabIndex = 3
                .Width = 1
            End With
            Fields.Add(Field)


            Dim Template As New CoreFoundation.eBook.BusinessLayer.CLS_Template
            ' The template takes the book name, "Config_Formulario", as its description.
            Template.Description = Book.Name
            Template.Fields = Fields
            Template.Version = TemplateVersion

            ' The same description text goes both inside Book and as its own argument.
            Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(_AssemblyName, Book, Book_Discription, Template)

        Catch ex As Exception
            ' Only the original exception's message text is carried into the new exception, after
            ' the Spanish prefix; it is also written to the console before being thrown.
            Dim msg As String = "No se logró crear estructura del eBook " & ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

End Class
