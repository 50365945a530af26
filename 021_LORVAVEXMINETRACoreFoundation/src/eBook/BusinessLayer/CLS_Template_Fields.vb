' Represents one field of a document template and moves it between callers and three storage
' entities, chosen by the upper-case type name: text, date, time and check fields live in
' CLS_DOC_GRL01, key fields in CLS_TemplateFieldInfo saved through CLS_DOC_CVE02, and numeric
' fields in CLS_Doc_Num03. The constructors load a field either by type and id or from an entity
' already in hand, through the Fill_*_FromObj methods. Save runs BaseValidation, converts the
' properties back with Fill_DateField, and then inserts when Id is 0 or updates otherwise.
' dataIsValid checks an entered value against the field's flags, its help catalog (cached in
' _helpData by Help) and the numeric Validation rule. Shared helpers build new field sets from
' table schemas, naming numeric fields with spreadsheet-style letters from GetLetter, and FindBy
' queries all three stores with a filter built from the properties that differ from a new
' instance's defaults.
Imports LORVAVEX.EVRERA.[GLOBAL].CONFIG
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions

Namespace eBook.BusinessLayer
    Public Class CLS_Template_Fields
        ''' <summary>
        ''' Only the upper-cased member names are used, never the numeric values:
        ''' eFieldTypes.Numero.ToString.ToUpper yields "NUMERO", which is what FieldType holds and
        ''' what the Select Case statements in this class compare against.
        ''' </summary>
        Enum eFieldTypes
            Texto = 0
            Fecha = 1
            Clave = 2
            Numero = 3
        End Enum

        ' The field types and the header section under the names the satellites' templates give them
        ' (the values the engine stores: TEXTO, CLAVE, NUMERO, FECHA, CHECK).
        Public Const TYPE_String As String = "TEXTO"
        Public Const TYPE_AbreviatedString As String = "CLAVE"
        Public Const DATA_TEXTO As String = "TEXTO"
        Public Const DATA_ENTERO As String = "NUMERO"
        ''' <summary>
        ''' Header section code; GetFieldCollection and GetFieldConfiguration write the same "E" as
        ''' a literal, and GetFieldConfiguration uses "D" for any other section.
        ''' </summary>
        Public Const SECTION_Edit_or_Filter As Char = "E"c

        ''' <summary>
        ''' String names for the stored field types; Caracter and String both map to "TEXTO", and
        ''' Logico takes its value from the data layer's check-field constant rather than from a
        ''' literal.
        ''' </summary>
        Public NotInheritable Class eFieldType
            Public Const Caracter As String = "TEXTO"
            Public Const [String] As String = "TEXTO"
            Public Const [Integer] As String = "NUMERO"
            Public Const DATETIME As String = "FECHA"
            Public Const Logico As String = eBOOK.DataLayer.Functions.Constant_FieldCheck
        End Class

        ''' <summary>
        ''' Holds only the text type name, equal to eFieldTypes.Texto upper-cased.
        ''' </summary>
        Public NotInheritable Class FieldTypes
            Public Const Texto As String = "TEXTO"
        End Class

        ''' <summary>
        ''' Filled by Help on its first call with a positive HelpId and reused afterwards without
        ''' reloading, so a later change to HelpId does not by itself bring in a different catalog.
        ''' </summary>
        Private _helpData As CLS_TabEstInfo

        ''' <summary>
        ''' Leaves every property at its declared default; FindBy builds one such instance as the
        ''' baseline that tells it which properties the caller has set.
        ''' </summary>
        Sub New()
        End Sub

        ''' <summary>
        ''' Loads the stored definition through Fill_Object; when the type is blank, the id is not
        ''' positive or no record is found, the instance simply keeps its defaults.
        ''' </summary>
        Sub New(ByVal FieldType As String, ByVal FieldId As Integer)
            Me.Fill_Object(FieldType, FieldId)
        End Sub

        ''' <summary>
        ''' Copies an already loaded CLS_DOC_GRL01 record; its F_Obs code decides whether the field
        ''' becomes text, date, time or check.
        ''' </summary>
        Sub New(ByVal TextoFecha As CLS_DOC_GRL01)
            Me.Fill_Date_FromObj(TextoFecha)
        End Sub
        ''' <summary>
        ''' Copies a key-field entity; FindBy wraps each key row returned by CLS_DOC_CVE02 through
        ''' this constructor.
        ''' </summary>
        Sub New(ByVal Clave As CLS_TemplateFieldInfo)
            Me.Fill_Key_FromObj(Clave)
        End Sub
        ''' <summary>
        ''' Copies a numeric entity; FieldType is forced to "NUMERO" whatever the record holds.
        ''' </summary>
        Sub New(ByVal Numero As CLS_Doc_Num03)
            Me.Fill_Number_FromObj(Numero)
        End Sub
        ''' <summary>
        ''' Zero means not yet stored: Save inserts when Id is 0 and updates otherwise, and each
        ''' loader sets it from the record's own id column.
        ''' </summary>
        Public Property Id As Integer
        Public Property Description As String = ""
        ''' <summary>
        ''' Must differ from the Char default (Chr(0)) for BaseValidation to pass; the schema
        ''' helpers set "E" or "D".
        ''' </summary>
        Public Property SectionType As Char
        Public Property isMandatory As Boolean = False
        ''' <summary>
        ''' A positive value links the field to a help catalog, which Help loads and dataIsValid
        ''' checks entered values against; 0 or less disables both.
        ''' </summary>
        Public Property HelpId As Integer
        Public Property ParentField As String = ""
        Public Property FilterField As String = ""
        Public Property BindingTable As Integer
        Public Property BindingField As String = ""
        Public Property isKeyField As Boolean = False

        ''' <summary>
        ''' Must be positive for BaseValidation to pass, so Save refuses a field that is not
        ''' attached to a template.
        ''' </summary>
        Public Property TemplateId As Integer

        Private _fieldType As String = ""
        ''' <summary>
        ''' Stored trimmed and upper-cased, so " numero " is kept as "NUMERO" and matches the
        ''' upper-case names used in every type switch; assigning Nothing raises
        ''' NullReferenceException from Trim.
        ''' </summary>
        Public Property FieldType As String
            Get
                Return _fieldType.Trim.ToUpper
            End Get
            Set(value As String)
                _fieldType = value.Trim.ToUpper
            End Set
        End Property

        Public Property Hide As Boolean
        ''' <summary>
        ''' Defaults to True; Fill_DateField writes it for all three entity types, but only the
        ''' text/date loader reads it back.
        ''' </summary>
        Public Property ActualizaChecka As Boolean = True
        Public Property isPassword As Boolean
        Public Property PasswordTable As Integer

        ''' <summary>
        ''' Backed by a Short, so the setter's CShort raises OverflowException for values outside
        ''' -32768..32767; new instances start at 50.
        ''' </summary>
        Private _length As Short = 50
        Public Property Length As Integer
            Get
                Return _length
            End Get
            Set(value As Integer)
                _length = CShort(value)
            End Set
        End Property

        ''' <summary>
        ''' Rule text read by CheckDataValidation: a "&lt;=" or "&gt;=" bound, a "min:max" range, or
        ''' a comma list marked by "~"; blank means no rule. Only the numeric loader and writer
        ''' carry it.
        ''' </summary>
        Public Property Validation As String = String.Empty
        Public Property TabIndex As Integer
        Public Property BaseField As Integer
        Public Property WebService As String = String.Empty
        ''' <summary>
        ''' When True, dataIsValid skips the help-catalog test and LookforDuplicateData searches the
        ''' bound table for another document holding the same value.
        ''' </summary>
        Public Property Unique As Boolean = False
        ''' <summary>
        ''' When True, dataIsValid also skips the help-catalog test for text, key and numeric
        ''' fields.
        ''' </summary>
        Public Property Multiple As Boolean = False
        Public Property Formula As String = ""
        ''' <summary>
        ''' Required for numeric fields by BaseValidation; GetFieldCollection fills it from
        ''' GetLetter in column order.
        ''' </summary>
        Public Property Letter As String = ""
        Public Property CalculationOrder As Integer
        Public Property Read_Only As Boolean = False
        Public Property Definitive As Boolean = False
        Public Property FieldName As String = ""
        Public Property Documentation As String = ""
        Public Property SpecialValidation As String = ""
        Public Property SpecialFunction As String = ""
        Public Property AutomaticSpecialFunction As Boolean = False

        Public Property LinkToBook As Integer
        Public Property View As Integer
        Public Property DefaultValue As String = ""
        Public Property HourType As Boolean = False
        Public Property PageIndex As Integer
        Public Property Coord_X As Integer
        Public Property Coord_Y As Integer

        ''' <summary>
        ''' Also Short-backed, with the same overflow rule as Length; new instances start at 112.
        ''' </summary>
        Private _width As Short = 112
        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(value As Integer)
                _width = CShort(value)
            End Set
        End Property

        Public Property isTotalizable As Boolean
        Public Property MultiLine As Boolean
        Public Property IsEmail As Boolean
        Public Property EnvironmentVariable As CLS_EnvironmentVariables.eVariable
        Public Property DisplayFormat As String = ""
        Public Property FunctionInParameters As String
        Public Property FunctionOutParameters As String


        ''' <summary>
        ''' Dispatches on the type name to the matching data-layer class, loads the record by id and
        ''' hands it to the matching Fill_*_FromObj; any failure comes back as a plain Exception
        ''' whose message wraps the inner one.
        ''' </summary>
        Private Sub Fill_Object(ByVal FieldType As String, ByVal FieldId As Integer)
            Dim ObjectEntityInfo As CLS_TemplateFieldInfo
            Try
                ' Invalid input only writes a console message; the object is left with its
                ' defaults and nothing is thrown.
                If FieldType IsNot Nothing AndAlso FieldType.Trim <> String.Empty AndAlso FieldId > 0 Then
                    ' The type is matched trimmed and upper-cased, so "clave" and " CLAVE " both
                    ' select the key branch; an unrecognised type matches no Case and leaves the
                    ' object untouched.
                    Select Case FieldType.Trim.ToUpper
                        Case eFieldTypes.Clave.ToString.ToUpper
                            Dim Field As New CLS_DOC_CVE02
                            ObjectEntityInfo = Field.GetEntityObject(FieldId)
                            ' A key record whose Id is not positive counts as not found and is
                            ' ignored without any message.
                            If ObjectEntityInfo.Id > 0 Then
                                Me.Fill_Key_FromObj(ObjectEntityInfo)
                            End If

                        ' Time and check fields share the text/date table and are told apart later
                        ' by F_Obs in Fill_Date_FromObj.
                        Case eFieldTypes.Texto.ToString.ToUpper, eFieldTypes.Fecha.ToString.ToUpper,
                            Constant_FieldTime, Constant_FieldCheck
                            Dim Field As New CLS_DOC_GRL01(FieldId)
                            ' A record whose id column is not positive is treated as not found.
                            If Field.Id_Dato01 > 0 Then
                                Me.Fill_Date_FromObj(Field)
                            Else
                                Console.WriteLine("No se ha encontrado registro")
                            End If

                        Case eFieldTypes.Numero.ToString.ToUpper
                            Dim Field As New CLS_Doc_Num03(FieldId)
                            If Field.Id_Num > 0 Then
                                Me.Fill_Number_FromObj(Field)
                            Else
                                Console.WriteLine("No se ha encontrado registro")
                            End If
                    End Select
                Else
                    Console.WriteLine("Controles Invalidos")

                End If
            Catch ex As Exception
                Dim ErrMsg As String = String.Format("Error al llenar la entidad de datos {0}", ex.Message)
                Console.WriteLine(ErrMsg)
                ' Callers see only a new Exception whose message carries the inner text; the
                ' original exception is not attached as InnerException.
                Throw New Exception(ErrMsg)
            End Try

        End Sub
        ''' <summary>
        ''' Copies every column of a text/date record onto the properties, turning the stored yes/no
        ''' markers into Booleans; a Nothing argument leaves the object unchanged.
        ''' </summary>
        Private Sub Fill_Date_FromObj(ByVal TextoFecha As CLS_DOC_GRL01)
            Dim DateField As CLS_DOC_GRL01

            Try
                If TextoFecha IsNot Nothing Then
                    DateField = TextoFecha

                    ' Two marker sets are used: FuncionAutomatica, Oculto, ActualizaChecka, Llave
                    ' and SoloLectura are trimmed, upper-cased and compared with
                    ' Constante_EstadoSi, while Rel_Def, O_Dato, Multiple and Unico are compared
                    ' untrimmed with Constante_FlagSi.
                    Me.AutomaticSpecialFunction = IIf(DateField.FuncionAutomatica.Trim.ToUpper = Constante_EstadoSi, True, False)
                    ' BaseField is set only from a positive numeric string: "3" gives 3, while
                    ' "0", "x" or "" leave the current value (0 on a new instance).
                    If DateField.CmpBase <> String.Empty AndAlso IsNumeric(DateField.CmpBase) Then

                        If CInt(DateField.CmpBase.ToString) > 0 Then
                            Me.BaseField = CInt(DateField.CmpBase.ToString)
                        End If
                    End If
                    Me.BindingField = DateField.Cmp_Binding
                    Me.BindingTable = DateField.Tab_Bng
                    Me.DefaultValue = DateField.DefValue
                    Me.Definitive = IIf(DateField.Rel_Def = Constante_FlagSi, True, False)
                    Me.Description = DateField.Dato_Gen
                    Me.Documentation = DateField.Documentacion
                    Me.FieldName = DateField.Nombre
                    ' F_Obs codes: "1" date, "2" the time constant, "3" the check constant, and
                    ' anything else, including "0", text; Fill_DateField writes the same codes
                    ' back.
                    Select Case DateField.F_Obs
                        Case "1"c
                            Me.FieldType = eFieldTypes.Fecha.ToString.ToUpper
                        Case "2"c
                            Me.FieldType = Constant_FieldTime
                        Case "3"c
                            Me.FieldType = Constant_FieldCheck
                        Case Else
                            Me.FieldType = eFieldTypes.Texto.ToString.ToUpper
                    End Select
                    Me.FilterField = DateField.Cmp_Filtro
                    Me.HelpId = DateField.C_Dato
                    Me.Hide = IIf(DateField.Oculto.Trim.ToUpper = Constante_EstadoSi, True, False)
                    Me.ActualizaChecka = IIf(DateField.ActualizaChecka.Trim.ToUpper = Constante_EstadoSi, True, False)
                    Me.Id = DateField.Id_Dato01
                    Me.isKeyField = IIf(DateField.Llave.Trim.ToUpper = Constante_EstadoSi, True, False)
                    Me.isMandatory = IIf(DateField.O_Dato = Constante_FlagSi, True, False)
                    Me.HourType = DateField.HourType
                    Me.Length = DateField.Longitud
                    Me.PageIndex = DateField.Page_Index
                    Me.ParentField = DateField.Cmp_Padre
                    Me.Multiple = IIf(DateField.Multiple = Constante_FlagSi, True, False)
                    Me.Read_Only = IIf(DateField.SoloLectura.Trim.ToUpper = Constante_EstadoSi, True, False)
                    Me.SectionType = DateField.Tipo_Sec
                    Me.SpecialFunction = DateField.FuncionEsp
                    Me.SpecialValidation = DateField.ValidacionEsp
                    Me.TabIndex = DateField.Idx_Tab
                    Me.TemplateId = DateField.Cve_Doc
                    Me.Unique = IIf(DateField.Unico = Constante_FlagSi, True, False)
                    Me.Coord_X = DateField.Coord_X
                    Me.Coord_Y = DateField.Coord_Y
                    Me.Width = DateField.Width
                    Me.MultiLine = DateField.Multilinea
                    ' Only the numeric value 1 in Field_is_Email marks the field as an e-mail
                    ' field.
                    Me.IsEmail = IIf(DateField.Field_is_Email = 1, True, False)
                    ' The stored integer is cast straight to the enum; CType does not check that
                    ' it names a defined member.
                    Me.EnvironmentVariable = CType(DateField.EnvironmentVariable, CLS_EnvironmentVariables.eVariable)
                    Me.DisplayFormat = DateField.DisplayFormat
                    Me.FunctionInParameters = DateField.FunctionInParameters
                    Me.FunctionOutParameters = DateField.FunctionOutParameters

                    DateField = Nothing
                End If
            Catch ex As Exception
                Dim ErrMsg As String = (String.Format("Error al llenar la entidad con informacion de Texto y Fecha: {0}", ex.Message))
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            End Try

        End Sub
        ''' <summary>
        ''' Copies a key entity property by property; the entity already holds Booleans, so no
        ''' marker conversion is needed, and a Nothing argument leaves the object unchanged.
        ''' </summary>
        Private Sub Fill_Key_FromObj(ByVal Clave As CLS_TemplateFieldInfo)
            Dim Key As CLS_TemplateFieldInfo
            Try
                If Clave IsNot Nothing Then
                    Key = Clave
                    With Me
                        .AutomaticSpecialFunction = Key.AutomaticSpecialFunction
                        .BaseField = Key.BaseField
                        .BindingField = Key.BindingField
                        .BindingTable = Key.BindingTable
                        .DefaultValue = Key.DefaultValue
                        .Definitive = Key.Definitive
                        .Description = Key.Description
                        .Documentation = Key.Documentation
                        .FieldName = Key.FieldName
                        ' FieldType comes from the entity rather than being forced to "CLAVE", so
                        ' the key row's own type text decides how Save and dataIsValid treat the
                        ' field afterwards.
                        .FieldType = Key.FieldType
                        .FilterField = Key.FilterField
                        .HelpId = Key.HelpId
                        .Hide = Key.Hide
                        .Id = Key.Id
                        .isKeyField = Key.IsKeyField
                        .isMandatory = Key.IsMandatory
                        ' Password settings and WebService come only from key entities; the
                        ' text/date and numeric loaders do not set them.
                        .isPassword = Key.IsPassword
                        ' Key fields get a fixed length of 50 instead of one read from the entity.
                        .Length = 50
                        .PageIndex = Key.PageIndex
                        .ParentField = Key.ParentField
                        .PasswordTable = Key.PasswordTable
                        .Read_Only = Key.ReadOnly
                        .SectionType = Key.SectionType
                        .SpecialFunction = Key.SpecialFunction
                        .SpecialValidation = Key.SpecialValidation
                        .TabIndex = Key.TabIndex
                        .TemplateId = Key.TemplateId
                        .Unique = Key.Unique
                        .WebService = Key.WebService
                        .Coord_X = Key.Coord_X
                        .Coord_Y = Key.Coord_Y
                        .Width = Key.Width
                        .EnvironmentVariable = Key.EnvironmentVariable
                        .DisplayFormat = Key.DisplayFormat
                        .FunctionInParameters = Key.FunctionInParameters
                        .FunctionOutParameters = Key.FunctionOutParameters
                    End With
                    Key = Nothing
                End If
            Catch ex As Exception
                Dim ErrMsg As String = (String.Format("Error al llenar la entidad de datos {0}", ex.Message))
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            End Try

        End Sub
        ''' <summary>
        ''' Copies a numeric record, converting its yes/no markers the same way as Fill_Date_FromObj
        ''' and adding the formula-related columns only numeric records have; a Nothing argument
        ''' leaves the object unchanged.
        ''' </summary>
        Private Sub Fill_Number_FromObj(ByVal Numero As CLS_Doc_Num03)
            Dim TipoNumero As CLS_Doc_Num03

            Try
                If Numero IsNot Nothing Then

                    TipoNumero = Numero
                    With Me
                        .AutomaticSpecialFunction = IIf(TipoNumero.FuncionAutomatica.Trim.ToUpper = Constante_EstadoSi, True, False)
                        ' Same BaseField rule as the text/date loader: only a positive numeric
                        ' string replaces the current value.
                        If TipoNumero.CmpBase <> String.Empty AndAlso IsNumeric(TipoNumero.CmpBase) Then

                            If CInt(TipoNumero.CmpBase.ToString) > 0 Then
                                .BaseField = CInt(TipoNumero.CmpBase.ToString)
                            End If
                        End If
                        .BindingField = TipoNumero.Cmp_Binding
                        .BindingTable = TipoNumero.Tab_Bng
                        .DefaultValue = TipoNumero.DefValue
                        .Definitive = IIf(TipoNumero.Rel_Def = Constante_FlagSi, True, False)
                        .Description = TipoNumero.Dato_Num
                        .Documentation = TipoNumero.Documentacion
                        .FieldName = TipoNumero.Nombre
                        ' Numeric records carry no type code, so the type is set directly.
                        .FieldType = eFieldTypes.Numero.ToString.ToUpper
                        .FilterField = TipoNumero.Cmp_Filtro
                        .HelpId = TipoNumero.C_Num
                        .Hide = IIf(TipoNumero.Oculto.Trim.ToUpper = Constante_EstadoSi, True, False)
                        .Id = TipoNumero.Id_Num
                        .isKeyField = IIf(TipoNumero.Llave.Trim.ToUpper = Constante_EstadoSi, True, False)
                        .isMandatory = IIf(TipoNumero.O_Num = Constante_FlagSi, True, False)
                        ' Formula, calculation order, Letter, book and view links, Validation and
                        ' isTotalizable are filled only here; the other loaders leave them at
                        ' their defaults.
                        .CalculationOrder = TipoNumero.OrdenCalculo
                        .Formula = TipoNumero.Formula
                        ' Length is fixed at 50 for numeric fields too.
                        .Length = 50
                        .PageIndex = TipoNumero.Page_Index
                        .ParentField = TipoNumero.Cmp_Padre
                        .Letter = TipoNumero.Letra
                        .LinkToBook = TipoNumero.LinkBook
                        .Read_Only = IIf(TipoNumero.SoloLectura.Trim.ToUpper = Constante_EstadoSi, True, False)
                        .SectionType = TipoNumero.Tipo_Sec
                        .SpecialFunction = TipoNumero.FuncionEsp
                        .SpecialValidation = TipoNumero.ValidacionEsp
                        .TabIndex = TipoNumero.Idx_Tab
                        .TemplateId = TipoNumero.Cve_Doc
                        ' Same flag test as the IIf lines, written as a direct comparison.
                        .Unique = (TipoNumero.Unico = Constante_FlagSi)
                        .Validation = TipoNumero.Valida
                        .View = TipoNumero.LinkVista
                        .Coord_X = TipoNumero.Coord_X
                        .Coord_Y = TipoNumero.Coord_Y
                        .Width = TipoNumero.Width
                        .isTotalizable = TipoNumero.Totalizable

                        .EnvironmentVariable = CType(TipoNumero.EnvironmentVariable, CLS_EnvironmentVariables.eVariable)
                        .DisplayFormat = TipoNumero.DisplayFormat
                        .FunctionInParameters = TipoNumero.FunctionInParameters
                        .FunctionOutParameters = TipoNumero.FunctionOutParameters


                    End With
                    TipoNumero = Nothing
                End If
            Catch ex As Exception
                Dim ErrMsg As String = (String.Format("Error al llenar la entidad de datos {0}", ex.Message))
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            End Try

        End Sub

        ''' <summary>
        ''' Obtiene los datos de la Ayuda
        ''' </summary>
        ''' <returns>Objeto de Ayuda</returns>
        ''' <remarks></remarks>
        Public Function Help() As CLS_TabEstInfo
            ' The first call with a positive HelpId loads the catalog through CLS_HELP and caches
            ' it even when its Id is not positive; that call then returns Nothing, but later calls
            ' return the cached object as it stands.
            Help = Nothing
            If _helpData Is Nothing Then
                ' With HelpId 0 or less the cache stays empty, so a later call made after HelpId
                ' is set will still load.
                If _HelpId > 0 Then
                    Dim oHelp As New CLS_HELP
                    _helpData = oHelp.GetHelp(_HelpId)
                    If _helpData.Id > 0 Then
                        Help = _helpData
                    Else
                        Help = Nothing
                    End If
                Else
                    Help = Nothing
                End If
            Else
                Help = _helpData
            End If
        End Function
        Public Function dataIsValid(ByVal Data As String) As String
            ' Returns an empty string when the value is acceptable, otherwise a Spanish message
            ' meant for the user; exceptions are not used for validation failures here.
            Dim Mensaje As String = String.Empty

            ' Whitespace-only data counts as empty, so only the mandatory rule applies; a Nothing
            ' argument raises NullReferenceException from Trim.
            If Data.Trim <> String.Empty Then
                ' Read-only and hidden fields accept any non-empty value without further checks.
                If (Me.Read_Only) Or Me.Hide Then
                    Mensaje = String.Empty
                Else
                    ' Types that match none of these Cases pass every non-empty value.
                    Select Case Me.FieldType.Trim.ToUpper
                        Case eFieldTypes.Clave.ToString.ToUpper, eFieldTypes.Texto.ToString.ToUpper
                            ' Called for its side effect of filling _helpData; the test below
                            ' reads the cache, not the return value.
                            Me.Help()

                            If Me.Unique Then
                            Else
                                Dim oHelp As New CLS_HELP
                                ' A message is produced only when a catalog is cached, Multiple is
                                ' False and ChkifExistsinHelp returns False for the trimmed value;
                                ' Unique set to True skips the test altogether.
                                If _helpData Is Nothing OrElse _Multiple OrElse oHelp.ChkifExistsinHelp(_helpData, Data.Trim) Then
                                Else
                                    Mensaje = String.Format("El dato {0} ya existe en {1}", Data, _helpData.Description)
                                End If
                            End If

                        Case eFieldTypes.Fecha.ToString.ToUpper
                            ' IsDate parses with the current culture settings.
                            If Not IsDate(Data) Then
                                Mensaje = ("La fecha introducida NO es correcta. Formato aceptado dd/mm/aaaa")
                            End If

                        Case eFieldTypes.Numero.ToString.ToUpper
                            ' Numeric fields with a help catalog get the same catalog test as text
                            ' fields and skip CheckDataValidation; only fields without a catalog
                            ' are checked for being a number and against Validation.
                            If Me.HelpId > 0 Then
                                _helpData = Help()

                                If Not Me.Unique Then

                                    Dim oHelp As New CLS_HELP
                                    If _helpData Is Nothing OrElse _Multiple OrElse oHelp.ChkifExistsinHelp(_helpData, Data.Trim) Then

                                    Else
                                        Mensaje = String.Format("El dato {0} ya existe en {1}", Data, _helpData.Description)
                                    End If
                                End If
                            Else
                                ' Numeric fields with no catalog are checked for being a number
                                ' and against Validation.
                                Mensaje = Me.CheckDataValidation(Data)
                            End If

                    End Select
                End If

            Else
                If Me.isMandatory Then
                    Mensaje = String.Format("Es necesario un valor en el campo : {0}", Description)
                End If

            End If
            Return (Mensaje)
        End Function
        Private Function CheckDataValidation(ByVal Data As String) As String
            ' Checks that the text is numeric and then applies the first matching form of
            ' Validation; it returns an empty string when the value passes or there is no rule,
            ' and a parse failure surfaces as a wrapped Exception.
            Dim str() As Char
            Dim result As String = String.Empty
            Dim lista() As String
            Dim i As Integer
            Dim flag As Boolean = False

            Try
                If Data.Trim <> String.Empty Then

                    ' Anything IsNumeric rejects returns at once with a message naming
                    ' Description; the Validation rule is applied only to numeric text.
                    If Not IsNumeric(Data.Trim) Then
                        Dim msg As String = String.Format("El dato no contiene la informacion correcta: {0}", Description)
                        Return (msg)

                    Else

                        If Me.Validation.Trim <> String.Empty Then

                            ' The forms are tried in this order: "<=", ">=", ":", "~", so a rule
                            ' holding both "<=" and ":" is treated as an upper bound.
                            If Me.Validation.Trim.LastIndexOf("<=") > -1 Then

                                ' A "(" anywhere in the rule is treated as a one-character
                                ' trailing marker: the bound is the text after the first
                                ' character, with the last character also dropped when "(" is
                                ' present.
                                If Me.Validation.Trim.LastIndexOf("(") > -1 Then
                                    str = Me.Validation.Trim.ToCharArray(1, Me.Validation.Trim.Length - 2)
                                Else
                                    str = Me.Validation.Trim.ToCharArray(1, Me.Validation.Trim.Length - 1)
                                End If

                                ' The bound text goes through Double.Parse; text that does not
                                ' parse throws FormatException, which the Catch below rewraps.
                                If Double.Parse(Data.Trim) > Double.Parse(str) Then
                                    Return (("El monto de ser menor o igual a: " & str))
                                End If

                            ElseIf Me.Validation.Trim.LastIndexOf(">=") > -1 Then

                                ' Same slicing as the "<=" branch, applied to the lower bound.
                                If Me.Validation.Trim.LastIndexOf("(") > -1 Then
                                    str = Me.Validation.Trim.ToCharArray(1, Me.Validation.Trim.Length - 2)
                                Else
                                    str = Me.Validation.Trim.ToCharArray(1, Me.Validation.Trim.Length - 1)
                                End If

                                If Double.Parse(Data.Trim) < Double.Parse(str) Then
                                    Return (("El monto debe ser mayoy o igual a: " & str))
                                End If

                                ' Menor a dos valores
                            ElseIf Me.Validation.Trim.LastIndexOf(":") > -1 Then

                                ' Range example: for "10:20" the minimum is the text before the
                                ' last ":" ("10") and the maximum the text after it ("20"), with a
                                ' trailing "(" dropped, so "10:20(" gives the same bounds; data
                                ' "25" then fails with "entre 10 y 20".
                                str = Me.Validation.Trim.ToCharArray(0, Me.Validation.Trim.LastIndexOf(":"))
                                Dim Minimo As Double = Double.Parse(str)

                                If Me.Validation.Trim.LastIndexOf("(") > -1 Then
                                    str = Me.Validation.Trim.ToCharArray(Me.Validation.Trim.LastIndexOf(":") + 1, (Me.Validation.Trim.Length - Me.Validation.Trim.LastIndexOf(":")) - 2)
                                Else
                                    str = Me.Validation.Trim.ToCharArray(Me.Validation.Trim.LastIndexOf(":") + 1, (Me.Validation.Trim.Length - Me.Validation.Trim.LastIndexOf(":")) - 1)
                                End If

                                Dim Maximo As Double = Double.Parse(str)

                                If (Minimo > Double.Parse(Data.Trim)) Or (Double.Parse(Data.Trim) > Maximo) Then
                                    Return (String.Format("El valor debe estar entre {0} y {1}", Minimo, Maximo))
                                End If

                            ElseIf Me.Validation.Trim.LastIndexOf("~") > -1 Then
                                ' The whole rule is split on commas, and the "~" item is compared
                                ' like any other item.
                                lista = Me.Validation.Trim.Split(","c)

                                For i = 0 To lista.Length - 1

                                    ' Items are compared untrimmed, so in "5, 10" the second item
                                    ' is " 10" and does not match "10"; an item containing "("
                                    ' matches when the data plus "(" equals it, so data "10"
                                    ' matches item "10(".
                                    If lista(i).LastIndexOf("(") > -1 Then

                                        If Data.Trim & "(" = lista(i) Then
                                            flag = True
                                            Exit For
                                        End If

                                    ElseIf Data.Trim = lista(i) Then
                                        flag = True
                                        Exit For
                                    End If
                                Next

                                ' Unlike the other branches, which return at once, the list branch
                                ' sets result and falls through to the final return.
                                If Not flag Then
                                    result = String.Format("No cumple con {0}", Me.Validation.Trim)
                                End If
                            End If

                        End If
                    End If
                End If

            Catch ex As Exception

                Dim ErrMsg As String = (String.Format("Error al validar la entrad de  datos: {0}", ex.Message))
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Valida que no existan documentos con el mismo dato en campos unicos ligados a una tabla
        ''' </summary>
        ''' <returns>Documento en donde se encuentra duplicada la informacion</returns>
        ''' <remarks>
        ''' Esta verificacion debe de realizarse unicamente sobre campos unidos a una tabla y no a una ayuda
        ''' </remarks>
        Public Function LookforDuplicateData(ByVal ActualNumDoc As String, ByVal TableName As String, ByVal ActualData As String) As Integer
            ' Returns the Dato_Id of a row in TableName whose FieldName column equals the trimmed
            ' value but belongs to another document; 0 means no conflict, a non-unique field,
            ' empty data or no table given.
            Dim NumDoc As Integer = 0
            Dim DatDoc As Integer
            Dim dt As DataTable

            Try
                Dim fields() As String = {"Dato_Id", "Doc_Id"}

                If Not String.IsNullOrEmpty(TableName) Then
                    ' A missing or non-numeric document number leaves NumDoc at 0, so any matching
                    ' row with a nonzero Doc_Id counts as a duplicate.
                    If ActualNumDoc IsNot Nothing AndAlso ActualNumDoc.Trim <> String.Empty AndAlso IsNumeric(ActualNumDoc) Then
                        NumDoc = CInt(ActualNumDoc)
                    End If

                    If Not (Me.Unique) OrElse ActualData Is Nothing OrElse ActualData.Trim = String.Empty Then
                        'Si el dato duplicado no esta marcado como campo unico
                        'no es necesario verificar si ya existe.

                    Else

                        ' Single quotes in the value are doubled for the SQL literal, so O'Hara
                        ' becomes FieldName='O''Hara'.
                        dt = Functions.GetSimpleQueryTable(fields, TableName, String.Format("{0}='{1}'", Me.FieldName, ActualData.Trim.Replace("'", "''")))

                        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then

                            ' Only the first returned row is examined; a DBNull Dato_Id there is
                            ' treated as no match.
                            If IsDBNull(dt.Rows(0)("Dato_Id")) Then
                                'No se encuentra ningun dato

                            Else
                                ' A match in the current document is not a conflict, so re-saving
                                ' a document does not flag its own value.
                                If NumDoc <> dt.Rows(0)("Doc_Id") Then
                                    DatDoc = dt.Rows(0)("Dato_Id")
                                    Return (DatDoc)

                                End If
                            End If
                        End If

                    End If

                Else
                    Console.WriteLine("No se especifica la tabla en la cual se verificara la existencia del dato")
                End If

            Catch ex As Exception
                Dim ErrMsg As String = String.Format("Error en LookForDuplicateData : {0}", ex.Message)
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            End Try

            Return (0)


        End Function

        Public Function Save() As Integer

            ' Saves with the system connection string from the global configuration.
            Return (Save(PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
        End Function
        Public Function Save(ByVal ConnString As String) As Integer
            Dim FieldType As String

            Try

                ' BaseValidation either returns True or throws, so an invalid field reaches the
                ' caller as an exception carrying its Spanish message, not as a 0 result.
                If Me.BaseValidation() = True Then


                    FieldType = Me.FieldType

                    ' A FieldType that matches none of the Cases falls out of the Select, and the
                    ' function returns 0, the Integer default.
                    Select Case FieldType

                        Case eFieldTypes.Texto.ToString.ToUpper, eFieldTypes.Fecha.ToString.ToUpper, Constant_FieldTime, Constant_FieldCheck
                            ' Fill_DateField picks its entity type from the same FieldType, so the
                            ' cast matches the branch; the returned value is whatever the data
                            ' layer's Insert or Update returns.
                            Dim Templatefield As CLS_DOC_GRL01 = DirectCast(Me.Fill_DateField, CLS_DOC_GRL01)

                            If Me.Id = 0 Then
                                Return (Templatefield.Insert(ConnString))
                            Else
                                Return (Templatefield.Update(ConnString))
                            End If

                        Case eFieldTypes.Clave.ToString.ToUpper
                            ' Key entities are saved through a CLS_DOC_CVE02 that holds the
                            ' connection string, while the other two entity types take it as an
                            ' argument.
                            Dim Templatefield As New CLS_DOC_CVE02 With {.ConnectionString = ConnString}
                            Dim tmpe As CLS_TemplateFieldInfo = DirectCast(Me.Fill_DateField, CLS_TemplateFieldInfo)

                            If Me.Id = 0 Then
                                Return (Templatefield.Insert(tmpe))
                            Else
                                Return (Templatefield.Update(tmpe))
                            End If

                        Case eFieldTypes.Numero.ToString.ToUpper
                            Dim Templatefield As CLS_Doc_Num03 = DirectCast(Me.Fill_DateField, CLS_Doc_Num03)

                            If Me.Id = 0 Then
                                Return Templatefield.Insert(ConnString)
                            Else
                                Return Templatefield.Update(ConnString)
                            End If

                    End Select
                End If
            Catch ex As Exception
                Dim ErrMsg As String = String.Format("  {0}", ex.Message)
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            End Try

        End Function
        Friend Function Fill_DateField() As Object
            ' Builds the storage entity that matches FieldType from the current properties,
            ' reversing the Fill_*_FromObj conversions: Booleans become yes/no markers and
            ' Integers become Shorts. It returns Object, so callers cast to the expected type.
            Dim _dField As CLS_DOC_GRL01
            Dim SelectedType As String
            Dim i As Integer

            Try

                SelectedType = Me.FieldType
                Select Case SelectedType

                    Case eFieldTypes.Texto.ToString.ToUpper, eFieldTypes.Fecha.ToString.ToUpper,
                        Constant_FieldTime, Constant_FieldCheck

                        _dField = New CLS_DOC_GRL01()

                        With _dField
                            .C_Dato = Me.HelpId
                            .Cmp_Binding = Me.BindingField
                            .Cmp_Filtro = Me.FilterField
                            .Cmp_Padre = Me.ParentField
                            ' Only the first character of BaseField's decimal text is stored: 7
                            ' gives "7" and 12 gives "1", so only single-digit values survive a
                            ' save and reload.
                            i = Me.BaseField
                            .CmpBase = i.ToString()(0)
                            ' CShort raises OverflowException for coordinates or a tab index
                            ' outside the Short range, which the Catch below rewraps.
                            .Coord_X = CShort(Me.Coord_X)
                            .Coord_Y = CShort(Me.Coord_Y)
                            .Cve_Doc = Me.TemplateId
                            .Dato_Gen = Me.Description
                            .DefValue = Me.DefaultValue
                            .Documentacion = Me.Documentation

                            ' Inverse of the F_Obs mapping in Fill_Date_FromObj, so a field
                            ' reloads as the same type: text "0", date "1", time "2", check "3".
                            Select Case Me.FieldType.Trim.ToUpper
                                Case eFieldTypes.Texto.ToString.ToUpper
                                    .F_Obs = "0"c
                                Case eFieldTypes.Fecha.ToString.ToUpper
                                    .F_Obs = "1"c
                                Case Constant_FieldTime
                                    .F_Obs = "2"c
                                Case Constant_FieldCheck
                                    .F_Obs = "3"c
                            End Select


                            .Field_is_Email = IIf(Me.IsEmail, 1, 0)
                            ' Writes Constante_ValorSi/ValorNo for these markers, while the
                            ' loaders compare them with Constante_EstadoSi; Rel_Def, O_Dato,
                            ' Multiple and Unico use the FlagSi/FlagNo pair on both sides.
                            .FuncionAutomatica = IIf(Me.AutomaticSpecialFunction, Constante_ValorSi, Constante_ValorNo)
                            .FuncionEsp = Me.SpecialFunction
                            .HourType = Me.HourType
                            .Id_Dato01 = Me.Id
                            .Idx_Tab = CShort(Me.TabIndex)
                            .Llave = IIf(Me.isKeyField, Constante_ValorSi, Constante_ValorNo)
                            .Longitud = CShort(Me.Length)
                            .Multilinea = Me.MultiLine
                            .Multiple = IIf(Me.Multiple, Constante_FlagSi, Constante_FlagNo)

                            ' Nom_Col and Nombre both receive FieldName, and Plantilla and Cve_Doc
                            ' both receive TemplateId.
                            .Nom_Col = Me.FieldName
                            .Nombre = Me.FieldName
                            .O_Dato = IIf(Me.isMandatory, Constante_FlagSi, Constante_FlagNo)
                            .Oculto = IIf(Me.Hide, Constante_ValorSi, Constante_ValorNo)
                            .Page_Index = Me.PageIndex
                            .Plantilla = Me.TemplateId
                            .Rel_Def = IIf(Me.Definitive, Constante_FlagSi, Constante_FlagNo)
                            .SoloLectura = IIf(Me.Read_Only, Constante_ValorSi, Constante_ValorNo)
                            .Tab_Bng = Me.BindingTable
                            .Tipo_Sec = Me.SectionType
                            .Unico = IIf(Me.Unique, Constante_FlagSi, Constante_FlagNo)
                            .ValidacionEsp = Me.SpecialValidation
                            .Width = CShort(Me.Width)
                            .EnvironmentVariable = Me.EnvironmentVariable
                            .DisplayFormat = Me.DisplayFormat
                            .FunctionInParameters = Me.FunctionInParameters
                            .FunctionOutParameters = Me.FunctionOutParameters
                            .ActualizaChecka = IIf(Me.ActualizaChecka, Constante_ValorSi, Constante_ValorNo)

                        End With

                        Return (_dField)
                    Case eFieldTypes.Clave.ToString.ToUpper
                        ' Key entities carry no Length, Validation or Formula; only the properties
                        ' listed in this initializer are written.
                        Dim _cField As New CLS_TemplateFieldInfo With
                            {.FieldType = eFieldTypes.Clave.ToString.ToUpper,
                             .HelpId = Me.HelpId,
                             .Description = Me.Description,
                             .BindingField = Me.BindingField,
                             .FilterField = Me.FilterField,
                             .ParentField = Me.ParentField,
                             .BaseField = Me.BaseField,
                             .Coord_X = Me.Coord_X,
                             .Coord_Y = Me.Coord_Y,
                             .TemplateId = Me.TemplateId,
                             .DefaultValue = Me.DefaultValue,
                             .Documentation = Me.Documentation,
                             .AutomaticSpecialFunction = Me.AutomaticSpecialFunction,
                             .SpecialFunction = Me.SpecialFunction,
                             .Id = Me.Id,
                             .TabIndex = Me.TabIndex,
                             .IsKeyField = Me.isKeyField,
                             .FieldName = Me.FieldName,
                             .IsMandatory = Me.isMandatory,
                             .Hide = Me.Hide,
                             .PageIndex = Me.PageIndex,
                             .IsPassword = Me.isPassword,
                             .Definitive = Me.Definitive,
                             .ReadOnly = Me.Read_Only,
                             .BindingTable = Me.BindingTable,
                             .PasswordTable = Me.PasswordTable,
                             .SectionType = Me.SectionType,
                             .Unique = Me.Unique,
                             .SpecialValidation = Me.SpecialValidation,
                             .WebService = Me.WebService,
                             .Width = Me.Width,
                             .FunctionInParameters = Me.FunctionInParameters,
                             .FunctionOutParameters = Me.FunctionOutParameters,
                             .ActualizaChecka = Me.ActualizaChecka}
                        Return (_cField)

                    Case eFieldTypes.Numero.ToString.ToUpper

                        Dim _nField As New CLS_Doc_Num03 With {.C_Num = Me.HelpId,
                                                              .Cmp_Binding = Me.BindingField,
                                                              .Cmp_Filtro = Me.FilterField,
                                                              .Cmp_Padre = Me.ParentField}
                        With _nField
                            i = Me.BaseField
                            ' Same first-character rule for BaseField as in the text/date branch.
                            .CmpBase = i.ToString()(0)
                            .Coord_X = CShort(Me.Coord_X)
                            .Coord_Y = CShort(Me.Coord_Y)
                            .Cve_Doc = Me.TemplateId
                            .Dato_Num = Me.Description
                            .DefValue = Me.DefaultValue
                            .Documentacion = Me.Documentation
                            .Formula = Me.Formula
                            .FuncionAutomatica = IIf(Me.AutomaticSpecialFunction, Constante_ValorSi, Constante_ValorNo)
                            .FuncionEsp = Me.SpecialFunction
                            .Id_Num = Me.Id
                            .Idx_Tab = CShort(Me.TabIndex)
                            .Letra = Me.Letter
                            .LinkBook = Me.LinkToBook
                            .LinkVista = Me.View
                            .Llave = IIf(Me.isKeyField, Constante_ValorSi, Constante_ValorNo)
                            .Nom_Col = Me.FieldName
                            .Nombre = Me.FieldName
                            .O_Num = IIf(Me.isMandatory, Constante_FlagSi, Constante_FlagNo)
                            .Oculto = IIf(Me.Hide, Constante_ValorSi, Constante_ValorNo)
                            .OrdenCalculo = Me.CalculationOrder
                            .Page_Index = Me.PageIndex
                            .Plantilla = Me.TemplateId
                            .Rel_Def = IIf(Me.Definitive, Constante_FlagSi, Constante_FlagNo)
                            .SoloLectura = IIf(Me.Read_Only, Constante_ValorSi, Constante_ValorNo)
                            .Tab_Bng = Me.BindingTable
                            .Tipo_Sec = Me.SectionType
                            .Unico = IIf(Me.Unique, Constante_FlagSi, Constante_FlagNo)
                            .Totalizable = Me.isTotalizable
                            .Valida = Me.Validation
                            .ValidacionEsp = Me.SpecialValidation
                            .Width = CShort(Me.Width)
                            .FunctionInParameters = Me.FunctionInParameters
                            .FunctionOutParameters = Me.FunctionOutParameters
                            .DisplayFormat = Me.DisplayFormat
                            .ActualizaChecka = Me.ActualizaChecka

                        End With
                        ' An unrecognised type reaches the end without a Return, so the caller
                        ' receives Nothing.
                        Return (_nField)
                End Select

            Catch ex As Exception
                Dim ErrMsg As String = String.Format("  {0}", ex.Message)
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            End Try

        End Function

        Private Function BaseValidation() As Boolean

            ' Each failed rule throws with its own Spanish message instead of returning False; the
            ' message is logged and then rethrown with Throw ex.
            Try
                If Me.FieldName.Trim = String.Empty Then
                    Throw New Exception("Es necesario introducir el nombre del campo")
                End If

                If Me.FieldType.Trim = String.Empty Then
                    Throw New Exception("Es necesario especificar el tipo de dato a almacenar en el campo")
                End If

                ' A Char property compared with Nothing tests for Chr(0), the default of a new
                ' instance.
                If Me.SectionType = Nothing Then
                    Throw New Exception("El documento del que se agregara el campo no esta definido")
                End If
                If Me.TemplateId <= 0 Then
                    Throw New Exception("El documento del que se agregara el campo no esta definido")
                End If

                ' Numeric fields also need a non-blank Letter, the column letter GetLetter
                ' assigns.
                If Me.FieldType.Trim.ToUpper = eFieldTypes.Numero.ToString.ToUpper Then
                    If Me.Letter.Trim = String.Empty Then
                        Throw New Exception("No esta definicda la letra del campo ")
                    End If
                End If
                Return True

            Catch ex As Exception
                Console.WriteLine(String.Format("Error de validación: {0}", ex.Message))
                Throw ex

            End Try
        End Function

        Public Function Delete(ByVal FieldType As String, ByVal Id As Integer) As Boolean

            ' A blank or Nothing type returns False without deleting; any other type returns True,
            ' even when no Case matches and nothing is deleted.
            If Not String.IsNullOrEmpty(FieldType) Then
                Select Case FieldType.Trim.ToUpper
                    Case eFieldTypes.Clave.ToString.ToUpper

                        ' Key rows are deleted by id directly, while text/date and numeric rows
                        ' are first loaded by id and then delete themselves.
                        Dim objCLSDela As New CLS_DOC_CVE02
                        objCLSDela.Delete(Id)

                    Case eFieldTypes.Texto.ToString.ToUpper, eFieldTypes.Fecha.ToString.ToUpper,
                        Constant_FieldTime, Constant_FieldCheck
                        Dim objCLSDela As New CLS_DOC_GRL01(Id)
                        objCLSDela.Delete()

                    Case eFieldTypes.Numero.ToString.ToUpper
                        Dim objCLSDela As New CLS_Doc_Num03(Id)
                        objCLSDela.Delete()

                End Select
                Return (True)
            End If
        End Function
        Public Shared Function FindBy(ByVal Field As CLS_Template_Fields) As CLS_Template_Field_Collection
            ' Query by example across all three stores: returns Nothing when Field is Nothing,
            ' otherwise a collection of every match, which may be empty.
            FindBy = Nothing
            Try
                If Field IsNot Nothing Then

                    Dim CurrentFieldValues As New CLS_Template_Fields

                    'Se crean los objetos que heredan las propiedades de CLS_BaseTemplateField
                    Dim DateField As New CLS_DOC_GRL01
                    Dim KeyField As New CLS_TemplateFieldInfo
                    Dim NumberField As New CLS_Doc_Num03
                    Dim ActualFieldValues As CLS_Template_Fields = Field

                    ' Each property that differs from the new instance's default is copied onto
                    ' every filter entity with a matching column; a property left at its default
                    ' is not copied, so a search cannot ask for a default value such as Hide =
                    ' False.
                    If ActualFieldValues.AutomaticSpecialFunction <> CurrentFieldValues.AutomaticSpecialFunction Then
                        DateField.FuncionAutomatica = IIf(ActualFieldValues.AutomaticSpecialFunction, Constante_EstadoSi, Constante_EstadoNo)
                        KeyField.AutomaticSpecialFunction = ActualFieldValues.AutomaticSpecialFunction
                        NumberField.FuncionAutomatica = IIf(ActualFieldValues.AutomaticSpecialFunction, Constante_EstadoSi, Constante_EstadoNo)
                    End If

                    If ActualFieldValues.BaseField <> CurrentFieldValues.BaseField Then
                        Dim i As Integer
                        i = ActualFieldValues.BaseField
                        ' Same first-character rule for BaseField as in Fill_DateField.
                        DateField.CmpBase = i.ToString()(0)
                        KeyField.BaseField = ActualFieldValues.BaseField
                        i = ActualFieldValues.BaseField
                        NumberField.CmpBase = i.ToString()(0)
                    End If

                    ' String properties are compared trimmed and upper-cased, so a change in case
                    ' or spacing alone does not count as a filter.
                    If ActualFieldValues.BindingField.Trim.ToUpper <> CurrentFieldValues.BindingField.Trim.ToUpper Then
                        DateField.Cmp_Binding = ActualFieldValues.BindingField
                        KeyField.BindingField = ActualFieldValues.BindingField
                        NumberField.Cmp_Binding = ActualFieldValues.BindingField
                    End If

                    If ActualFieldValues.BindingTable <> CurrentFieldValues.BindingTable Then
                        DateField.Tab_Bng = ActualFieldValues.BindingTable
                        KeyField.BindingTable = ActualFieldValues.BindingTable
                        NumberField.Tab_Bng = ActualFieldValues.BindingTable
                    End If

                    If ActualFieldValues.Definitive <> CurrentFieldValues.Definitive Then
                        DateField.Rel_Def = IIf(ActualFieldValues.Definitive, Constante_FlagSi, Constante_FlagNo)
                        KeyField.Definitive = ActualFieldValues.Definitive

                        NumberField.Rel_Def = IIf(ActualFieldValues.Definitive, Constante_FlagSi, Constante_FlagNo)
                    End If

                    If ActualFieldValues.Description.Trim.ToUpper <> CurrentFieldValues.Description.Trim.ToUpper Then
                        DateField.Dato_Gen = ActualFieldValues.Description
                        KeyField.Description = ActualFieldValues.Description
                        NumberField.Dato_Num = ActualFieldValues.Description
                    End If

                    If ActualFieldValues.FieldName.Trim.ToUpper <> CurrentFieldValues.FieldName.Trim.ToUpper Then
                        DateField.Nombre = ActualFieldValues.FieldName
                        KeyField.FieldName = ActualFieldValues.FieldName
                        NumberField.Nombre = ActualFieldValues.FieldName
                    End If

                    If ActualFieldValues.HelpId <> CurrentFieldValues.HelpId Then
                        DateField.C_Dato = ActualFieldValues.HelpId
                        KeyField.HelpId = ActualFieldValues.HelpId
                        NumberField.C_Num = ActualFieldValues.HelpId
                    End If

                    If ActualFieldValues.Hide <> CurrentFieldValues.Hide Then
                        DateField.Oculto = IIf(ActualFieldValues.Hide, Constante_EstadoSi, Constante_EstadoNo)
                        KeyField.Hide = ActualFieldValues.Hide
                        NumberField.Oculto = IIf(ActualFieldValues.Hide, Constante_EstadoSi, Constante_EstadoNo)
                    End If

                    If ActualFieldValues.Id <> CurrentFieldValues.Id Then
                        DateField.Id_Dato01 = ActualFieldValues.Id
                        KeyField.Id = ActualFieldValues.Id
                        NumberField.Id_Num = ActualFieldValues.Id
                    End If

                    ' E-mail, multi-line, letter and totalizable filters reach only the entity
                    ' that has those columns; the other stores' queries are unaffected by them.
                    If ActualFieldValues.IsEmail <> CurrentFieldValues.IsEmail Then
                        DateField.Field_is_Email = IIf(ActualFieldValues.IsEmail, Constante_FlagSi, Constante_FlagNo)
                    End If

                    If ActualFieldValues.isKeyField <> CurrentFieldValues.isKeyField Then
                        DateField.Llave = IIf(ActualFieldValues.isKeyField, Constante_EstadoSi, Constante_EstadoNo)
                        KeyField.IsKeyField = ActualFieldValues.isKeyField
                        NumberField.Llave = IIf(ActualFieldValues.isKeyField, Constante_EstadoSi, Constante_EstadoNo)
                    End If

                    If ActualFieldValues.isMandatory <> CurrentFieldValues.isMandatory Then
                        DateField.O_Dato = IIf(ActualFieldValues.isMandatory, Constante_FlagSi, Constante_FlagNo)
                        KeyField.IsMandatory = IIf(ActualFieldValues.isMandatory, Constante_FlagSi, Constante_FlagNo)
                        NumberField.O_Num = IIf(ActualFieldValues.isMandatory, Constante_FlagSi, Constante_FlagNo)
                    End If

                    If ActualFieldValues.isTotalizable <> CurrentFieldValues.isTotalizable Then
                        NumberField.Totalizable = ActualFieldValues.isTotalizable
                    End If

                    If ActualFieldValues.Letter <> CurrentFieldValues.Letter Then
                        NumberField.Letra = ActualFieldValues.Letter
                    End If

                    If ActualFieldValues.MultiLine <> CurrentFieldValues.MultiLine Then
                        DateField.Multilinea = ActualFieldValues.MultiLine
                    End If

                    If ActualFieldValues.PageIndex <> CurrentFieldValues.PageIndex Then
                        DateField.Page_Index = ActualFieldValues.PageIndex
                        KeyField.PageIndex = ActualFieldValues.PageIndex
                        NumberField.Page_Index = ActualFieldValues.PageIndex
                    End If

                    If ActualFieldValues.TemplateId <> CurrentFieldValues.TemplateId Then
                        DateField.Cve_Doc = ActualFieldValues.TemplateId
                        KeyField.TemplateId = ActualFieldValues.TemplateId
                        NumberField.Cve_Doc = ActualFieldValues.TemplateId
                    End If

                    Dim CampoRetorno As New CLS_Template_Field_Collection
                    Dim dt As CLS_DOC_GRL01()
                    ' Results are gathered text/date rows first, then key rows, then numeric rows,
                    ' each wrapped through the matching constructor; a store that returns Nothing
                    ' or no rows adds no fields.
                    dt = CLS_DOC_GRL01.FindBy(DateField)
                    Dim k As List(Of CLS_TemplateFieldInfo) = (New CLS_DOC_CVE02).FindBy(KeyField)
                    Dim n As CLS_Doc_Num03() = CLS_Doc_Num03.FindBy(NumberField)

                    If dt IsNot Nothing AndAlso dt.Length > 0 Then
                        For Each item As CLS_DOC_GRL01 In dt
                            CampoRetorno.Add(New CLS_Template_Fields(item))
                        Next
                    End If
                    If k IsNot Nothing AndAlso k.Count > 0 Then
                        For Each item As CLS_TemplateFieldInfo In k
                            CampoRetorno.Add(New CLS_Template_Fields(item))
                        Next
                    End If

                    If n IsNot Nothing AndAlso n.Length > 0 Then
                        For Each item As CLS_Doc_Num03 In n
                            CampoRetorno.Add(New CLS_Template_Fields(item))
                        Next
                    End If

                    Return (CampoRetorno)

                End If
            Catch ex As Exception
                Console.WriteLine(String.Format("Error: {0}", ex.Message))
                Throw ex
            End Try

        End Function

        Public Shared Function GetLetter(ByVal Counter As Short) As String

            Dim first As UShort
            Dim sec As UShort

            Try
                ' Maps a zero-based counter to spreadsheet-style column letters: 0 gives "A" and
                ' 25 gives "Z".
                If Counter >= 0 AndAlso Counter <= 25 Then
                    Return (Chr(Asc("A") + Counter))

                Else
                    ' Two-letter case: 26 gives first 1 and sec 0, so "AA"; 27 gives "AB"; 52
                    ' gives "BA"; 701 gives "ZZ". A negative counter makes Counter Mod 26
                    ' negative, CUShort throws, and the Catch rewraps it.
                    first = CUShort(Counter \ 26)
                    sec = CUShort((Counter Mod 26))

                    Return (Chr(Asc("A") - 1 + first) & Chr(Asc("A") + sec))
                End If

            Catch ex As Exception
                Dim msg As String = String.Format("Error al generar la letra para el campo: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try


        End Function
        Public Shared Function GetFieldCollection(ByVal TableStruct As DataTable) As CLS_Template_Field_Collection
            ' Turns each row of a schema table into a new, unsaved header field with generated
            ' placement, letter and length; returns Nothing when the table is Nothing.
            GetFieldCollection = Nothing

            Try
                If TableStruct IsNot Nothing Then
                    Dim fieldCollection As New CLS_Template_Field_Collection

                    ' Fields are stacked in one column: row 0 at (5,5), row 1 at (5,25), row 2 at
                    ' (5,45), as yColumn grows by 20 per row.
                    Dim xColumn As Integer = 5
                    Dim yColumn As Integer = 5
                    Dim LetterIndex As Integer

                    ' Assigning Nothing to an Integer gives 0, so the first numeric column gets
                    ' "A"; only numeric columns advance the counter.
                    LetterIndex = Nothing

                    For Each rowData As DataRow In TableStruct.Rows
                        Dim NewField As New CLS_Template_Fields
                        With NewField
                            .Coord_X = xColumn
                            .Coord_Y = yColumn
                            .Description = rowData(Constant_FieldColumn).ToString.Trim
                            .FieldName = rowData(Constant_FieldColumn).ToString.Trim
                            ' The data-type column must hold a .NET type name such as System.Int32
                            ' for CheckFieldType to recognise it.
                            .FieldType = CheckFieldType(rowData(Constant_FieldDataType).ToString.Trim)

                            If .FieldType.Trim.ToUpper = eFieldTypes.Numero.ToString.ToUpper Then
                                .Letter = GetLetter(LetterIndex)
                                LetterIndex += 1
                            End If

                            If .FieldType.Trim.ToUpper = eFieldTypes.Texto.ToString.ToUpper Then
                                ' Text length comes from the schema's length column, and every
                                ' other type gets 50.
                                .Length = rowData(Constant_FieldLenght)
                            Else
                                .Length = 50
                            End If
                            .SectionType = "E"c
                        End With

                        fieldCollection.Add(NewField)

                        yColumn += 20

                    Next

                    Return (fieldCollection)
                End If

            Catch ex As Exception
                Dim msg As String = String.Format("Error al generar la colleccion de campos: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
        Public Shared Function GetFieldConfiguration(Column As DataColumn, Section As eSectionType, LetterIndex As Integer) As CLS_Template_Fields

            Try
                ' Builds one unsaved field from a DataColumn, with the section code taken from
                ' Section; placement is left at the defaults.
                Dim NewField As New CLS_Template_Fields
                With NewField
                    .Description = Column.ColumnName.ToString.Trim
                    .FieldName = Column.ColumnName.ToString.Trim
                    .FieldType = CheckFieldType(Column.DataType.ToString.Trim)

                    If .FieldType.Trim.ToUpper = eFieldTypes.Numero.ToString.ToUpper Then
                        .Letter = GetLetter(LetterIndex)
                        ' LetterIndex is passed ByVal, so this increment never reaches the caller,
                        ' who must advance the index between calls to avoid repeated letters.
                        LetterIndex += 1
                    End If

                    If .FieldType.Trim.ToUpper = eFieldTypes.Texto.ToString.ToUpper Then
                        ' DataColumn.MaxLength is -1 when no limit is set, so such a text column
                        ' gets length -1.
                        .Length = Column.MaxLength
                    Else
                        .Length = 50
                    End If
                    If Section = eSectionType.HEADER Then
                        .SectionType = "E"c
                    Else
                        .SectionType = "D"c
                    End If
                End With

                Return NewField

            Catch ex As Exception
                Dim msg As String = String.Format("Error al generar la configuracion del campo: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function

        Public Shared Function GetFields(ByVal TemplateId As Integer) As List(Of CLS_Template_Fields)

            ' Copies the template's field collection into a List; the result is empty, never
            ' Nothing, when no fields are found.
            Try

                Dim Fields As CLS_Template_Field_Collection = CLS_Template_Field_Collection.getTemplateFields(TemplateId)
                Dim DocFields As New List(Of CLS_Template_Fields)

                If Fields IsNot Nothing Then
                    If Fields.Count > 0 Then
                        For Each Field As CLS_Template_Fields In Fields
                            DocFields.Add(Field)
                        Next
                    End If
                End If
                Return (DocFields)

            Catch ex As Exception
                Dim msg As String = String.Format("Error al obtener la lista de campos: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function

        Public Shared Function GetFields(ByVal TemplateId As Integer, ByVal SectionType As String) As List(Of CLS_Template_Fields)

            ' Same as the overload above, restricted to one section code such as "E".
            Try
                Dim Fields As CLS_Template_Field_Collection = CLS_Template_Field_Collection.getTemplateFields(TemplateId, SectionType)
                Dim DocFields As New List(Of CLS_Template_Fields)

                If Fields IsNot Nothing Then
                    If Fields.Count > 0 Then
                        For Each Field As CLS_Template_Fields In Fields
                            DocFields.Add(Field)
                        Next
                    End If
                End If
                Return (DocFields)

            Catch ex As Exception
                Dim msg As String = String.Format("Error al obtener la lista de campos: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function
        Private Shared Function CheckFieldType(ByVal DotNetFieldType As String) As String
            ' Maps a .NET type name to the stored type name, with text as the fallback.
            Dim FieldTypeName As String = eFieldTypes.Texto.ToString.ToUpper

            Try
                ' The input is compared with Type.ToString upper-cased, so it must be a full name:
                ' "System.DateTime" becomes "SYSTEM.DATETIME" and gives "FECHA".
                Select Case DotNetFieldType.Trim.ToUpper
                    Case GetType(DateTime).ToString.Trim.ToUpper
                        FieldTypeName = eFieldTypes.Fecha.ToString.ToUpper

                    ' Boolean is matched here first, so Boolean columns become check fields.
                    Case GetType(Boolean).ToString.Trim.ToUpper
                        FieldTypeName = Constant_FieldCheck

                    ' Only the listed numeric types give "NUMERO"; others, such as System.Byte or
                    ' System.String, fall to "TEXTO".
                    Case GetType(Decimal).ToString.Trim.ToUpper,
                        GetType(Double).ToString.Trim.ToUpper,
                        GetType(Short).ToString.Trim.ToUpper,
                        GetType(Integer).ToString.Trim.ToUpper,
                        GetType(Long).ToString.Trim.ToUpper,
                        GetType(Int32).ToString.Trim.ToUpper,
                        GetType(Single).ToString.Trim.ToUpper,
                        GetType(UInt16).ToString.Trim.ToUpper,
                        GetType(UInt32).ToString.Trim.ToUpper,
                        GetType(UInt64).ToString.Trim.ToUpper,
                        GetType(UInt32).ToString.Trim.ToUpper,
                        GetType(Boolean).ToString.Trim.ToUpper
                        FieldTypeName = eFieldTypes.Numero.ToString.ToUpper

                    Case Else
                        FieldTypeName = eFieldTypes.Texto.ToString.ToUpper
                End Select

                Return (FieldTypeName)

            Catch ex As Exception
                Dim msg As String = String.Format("Error al identificar el tipo de dato: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)

            End Try


        End Function

    End Class

End Namespace
