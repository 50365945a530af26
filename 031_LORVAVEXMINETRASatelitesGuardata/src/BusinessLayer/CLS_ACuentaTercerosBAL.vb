' Exposes records of this table to the rest of the program by forwarding reads and saves to a
' data-layer object that the constructor creates and the ConnectionString property reads and
' writes. Save decides between update and insert from the record's Id. The eBook region describes
' the record's editable fields as a template: GetBookStructure calls GetTemplateFieldCollection
' and combines that template with book information. Every member except the constants relies on
' m_ACuentaTercerosDAL being set, which the constructor guarantees.
Namespace BusinessLayer
    Public Class CLS_ACuentaTercerosBAL

#Region "eBold"
        Public Const m_BookDescription = ""
        Public Const m_Version = "1.0.0.1"
        Public Const m_BookName = "ACuentaTerceros"
#End Region

#Region "Declarations"
        ''' <summary>
        ''' Public and writable, so replacing it or setting it to Nothing changes or breaks every
        ''' wrap method and the ConnectionString property at once.
        ''' </summary>
        Public m_ACuentaTercerosDAL As DataLayer.CLS_ACuentaTercerosDAL

        ''' <summary>
        ''' Holds no value of its own; each get and set goes straight to the data-layer object.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return m_ACuentaTercerosDAL.ConnectionString
            End Get
            Set(ByVal value As String)
                m_ACuentaTercerosDAL.ConnectionString = value
            End Set
        End Property
#End Region

#Region "Constructors"
        ''' <summary>
        ''' The optional argument is handed unchanged to the data-layer constructor, so the
        ''' connection string is kept only in that object.
        ''' </summary>
        Public Sub New(Optional ByVal ConnectionString As String = "")
            m_ACuentaTercerosDAL = New DataLayer.CLS_ACuentaTercerosDAL(ConnectionString)
        End Sub
#End Region

#Region "Wrap Methods"


        Public Function GetEntityObjects(ByVal Row As DataRow) As EntityObjects.CLS_ACuentaTercerosInfo
            Try
                Return m_ACuentaTercerosDAL.GetEntityObjects(Row)
            Catch ex As Exception
                ' Only the message is carried over, so callers see a plain Exception without the
                ' original type, stack trace or inner exception.
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Same forwarding and error wrapping as the DataRow overload, but returns a list selected
        ''' by MaestraId.
        ''' </summary>
        Public Function GetEntityObjects(ByVal MaestraId As Integer) As List(Of EntityObjects.CLS_ACuentaTercerosInfo)
            Try
                Return m_ACuentaTercerosDAL.GetEntityObjects(MaestraId)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function


        Public Function GetEntityObjects() As List(Of EntityObjects.CLS_ACuentaTercerosInfo)
            Try
                Return m_ACuentaTercerosDAL.GetEntityObjects()
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Returns 0 for a Nothing argument, because Resultado keeps its default. An Id of 7 is
        ''' updated and 7 is returned; an Id of 0 or below is inserted and the Insert result is
        ''' returned.
        ''' </summary>
        Public Function Save(ByVal ACuentaTercerosInfo As EntityObjects.CLS_ACuentaTercerosInfo) As Integer
            Dim Resultado As Integer
            Try
                If ACuentaTercerosInfo IsNot Nothing Then
                    If ACuentaTercerosInfo.Id > 0 Then
                        m_ACuentaTercerosDAL.Update(ACuentaTercerosInfo)
                        Resultado = ACuentaTercerosInfo.Id
                    Else
                        Resultado = m_ACuentaTercerosDAL.Insert(ACuentaTercerosInfo)
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try
            Return Resultado
        End Function


#End Region

#Region "eBook"
        Public Overridable Function GetTemplateFieldCollection() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Dim Sections As String
            Dim TemplateFields = New List(Of String)
            Dim TemplateFieldsCollection As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

            ' Each entry packs eight comma-separated positions: name, description, type, length,
            ' base field, section, hide, mandatory. The loop splits at commas, so no part may
            ' contain one; False is formatted as "False" and read back by CBool.
            Sections = String.Format("{0},{1},{2},{3},{4},{5},{6},{7}", "MaestraId", "gMaestraId", "Numero", "0", "0", "E", False, False)
            TemplateFields.Add(Sections)
            Sections = String.Format("{0},{1},{2},{3},{4},{5},{6},{7}", "NombreACuentaTerceros", "Nombre A Cuenta Terceros", "Texto", "50", "0", "E", False, False)
            TemplateFields.Add(Sections)
            Sections = String.Format("{0},{1},{2},{3},{4},{5},{6},{7}", "RfcACuentaTerceros", "Rfc A Cuenta Terceros", "Texto", "50", "0", "E", False, False)
            TemplateFields.Add(Sections)
            Sections = String.Format("{0},{1},{2},{3},{4},{5},{6},{7}", "RegimenFiscalACuentaTerceros", "Regimen Fiscal A Cuenta Terceros", "Texto", "50", "0", "E", False, False)
            TemplateFields.Add(Sections)
            Sections = String.Format("{0},{1},{2},{3},{4},{5},{6},{7}", "DomicilioFiscalACuentaTerceros", "Domicilio Fiscal A Cuenta Terceros", "Texto", "50", "0", "E", False, False)
            TemplateFields.Add(Sections)

            ' Both counters are stepped before use, so the first field gets Y 25 and tab 5, the
            ' second Y 45 and tab 10, and the fifth Y 105 and tab 25.
            Dim Coord_Y As Double = 5
            Dim TabIndex As Double = 0
            Dim TabIndexStep As Double = 5
            Dim Coord_YStep As Double = 20


            For Each TemplateField In TemplateFields
                Dim TemplateCampo = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                Dim Section As String()

                Section = TemplateField.Split(","c)

                Coord_Y += Coord_YStep
                TabIndex += TabIndexStep
                TemplateCampo.Coord_X = 5
                TemplateCampo.Coord_Y = CInt(Coord_Y)
                TemplateCampo.TabIndex = CInt(TabIndex)
                TemplateCampo.Hide = CBool(Section(6))
                TemplateCampo.isMandatory = CBool(Section(7))
                TemplateCampo.FieldName = Section(0)
                TemplateCampo.Description = Section(1)

                ' A type not listed leaves FieldType unset; "Numero" also clears Letter.
                Select Case Section(2) 'Tipo
                    Case "Texto" : TemplateCampo.FieldType = "TEXTO"
                    Case "Clave" : TemplateCampo.FieldType = "CLAVE"
                    Case "Numero" : TemplateCampo.FieldType = "NUMERO" : TemplateCampo.Letter = ""
                    Case "Fecha" : TemplateCampo.FieldType = "FECHA"
                    Case "Archivo" : TemplateCampo.FieldType = "ARCHIVO"
                    Case "SINO" : TemplateCampo.FieldType = "SINO"
                End Select
                ' A "0" leaves Length or BaseField untouched, so MaestraId keeps its default
                ' length while the text fields get 50.
                If Section(3) <> "0" Then TemplateCampo.Length = CInt(Section(3))
                If Section(4) <> "0" Then TemplateCampo.BaseField = CInt(Section(4))
                TemplateCampo.Width = 112
                TemplateCampo.Read_Only = False
                TemplateCampo.DefaultValue = ""

                ' Only "E" or "D" set SectionType and ActualizaChecka; any other value leaves both
                ' unset. Every field defined above uses "E".
                If Section(5) = "E" Then
                    TemplateCampo.SectionType = "E"c
                    TemplateCampo.ActualizaChecka = True
                ElseIf Section(5) = "D" Then
                    TemplateCampo.SectionType = "D"c
                    TemplateCampo.ActualizaChecka = True
                End If

                TemplateFieldsCollection.Add(TemplateCampo)
            Next
            Return TemplateFieldsCollection
        End Function

        ''' <summary>
        ''' Gets the eBook Template Sections Structure and Fields structure for this class
        ''' </summary>
        ''' <returns>The template structure. Template fields and sections</returns>
        Public Overridable Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure

            Dim BookStructure As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = Nothing

            Try
                ' *** Set the book Information Structure ***
                Dim BookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                BookInfo = New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                With BookInfo
                    .Description = "Tabla A cuenta terceros"
                    .IsForModule = True
                    ' The same constant names the book and describes the template below, so
                    ' changing it changes both.
                    .Name = m_BookName
                End With


                ' *** Set the Template Information Structure ***
                Dim Template As CoreFoundation.eBook.BusinessLayer.CLS_Template
                Template = New CoreFoundation.eBook.BusinessLayer.CLS_Template
                With Template
                    .Description = m_BookName
                    ' Because GetTemplateFieldCollection is Overridable, a derived class that
                    ' overrides it changes the fields placed in this template.
                    .Fields = GetTemplateFieldCollection()  'Return All fields of the template
                    .Version = m_Version
                End With

                ' *** Get the eBOOK Structure Sections and Fields***
                BookStructure = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, BookInfo, "Tabla A cuenta Terceros", Template)

            Catch ex As Exception
                ' Unlike the wrap methods, this keeps the original exception as the inner
                ' exception and prefixes the method name. Since it rethrows, the Return below only
                ' runs after the structure was built.
                Dim Msg As String = String.Format("GetBookStructure: {0}", ex.Message)
                Throw New Exception(Msg, ex)
            End Try

            Return BookStructure

        End Function

#End Region


    End Class
End Namespace
