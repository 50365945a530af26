' Business-layer access to the user-grouping data. It describes that data as a book whose template
' has three header fields, and it hands reads, saves and deletes to one CLS_UsuarioAgrupacion_DAL.
' The constructor creates that DAL, and the ConnectionString property reads and writes the
' connection string on it. Save chooses between update and insert by the entity's Id.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Namespace BusinessLayer
    Public Class CLS_UsuarioAgrupacion_BAL
        ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
        Private Const MM_EXCEPTION As String = "MM_EXCEPTION"
        Private Const M_EXCEPTION As String = "M_EXCEPTION"
        ''' <summary>
        ''' Assigned in New before any member can run, so every instance method and the
        ''' ConnectionString property work on this one object.
        ''' </summary>
        Dim dal As CLS_UsuarioAgrupacion_DAL
        ''' <summary>
        ''' No connection string is stored in this class; a value set here changes the connection
        ''' for every later call to the DAL.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return dal.ConnectionString
            End Get
            Set(ByVal value As String)
                dal.ConnectionString = value
            End Set
        End Property
        ''' <summary>
        ''' Copied into each CLS_Template that GetBookStructure builds.
        ''' </summary>
        Private templateVersion As String = "1.0.0.0"
        Public Const BookName = "UsuarioAgrupacion"
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                ' The "{0}" format just copies the name, so bookVersion is "UsuarioAgrupacion",
                ' the same as BookInfo.Name.
                Dim bookVersion As String = String.Format("{0}", BookName)

                Dim BookInfo As New CLS_BookInfo
                BookInfo.Name = BookName
                BookInfo.Description = "Configuracion de Usuario y Agrupacion"
                BookInfo.Status = CLS_BookInfo.eStatus.Active

                Dim TemplateInfo As New CLS_Template
                TemplateInfo.Version = templateVersion
                TemplateInfo.Description = BookName
                ' The shared field builder runs on every call, so each book structure gets its own
                ' new field collection.
                TemplateInfo.Fields = GetTemplateFields()

                Return New CLS_BookStructure(AssemblyName, BookInfo, bookVersion, TemplateInfo)

            Catch ex As Exception
                ' Any failure comes back as a plain Exception carrying no inner exception, so the
                ' original stack trace is lost.
                Throw New Exception(String.Format(M_EXCEPTION, ex.Message))
            End Try
        End Function
        ''' <summary>
        ''' Shared, so it needs no DAL instance. All three fields are in section "E" with tab order
        ''' 0, 1, 2. They are stacked at X=5 and Y=5, 28 and 49, each 112 wide.
        ''' </summary>
        Public Shared Function GetTemplateFields() As CLS_Template_Field_Collection
            Try
                Dim result As New CLS_Template_Field_Collection

                Dim Field As New CLS_Template_Fields
                Field.Description = "Agrupacion"
                Field.SectionType = "E"c
                ' Only Agrupacion and Usuario set isMandatory; Status leaves it at its default.
                Field.isMandatory = True
                Field.FieldType = CLS_Template_Fields.DATA_TEXTO
                Field.ActualizaChecka = True
                Field.TabIndex = 0
                Field.FieldName = "AGACVE"
                Field.Coord_X = 5
                Field.Coord_Y = 5
                Field.Width = 112

                result.Add(Field)

                Dim Field2 As New CLS_Template_Fields
                Field2.Description = "Usuario"
                Field2.SectionType = "E"c
                Field2.isMandatory = True
                Field2.FieldType = CLS_Template_Fields.DATA_TEXTO
                Field2.ActualizaChecka = True
                Field2.TabIndex = 1
                Field2.FieldName = "UsAc_USUCA"
                Field2.Coord_X = 5
                Field2.Coord_Y = 28
                Field2.Width = 112

                result.Add(Field2)

                Dim Field3 As New CLS_Template_Fields
                Field3.Description = "Status"
                Field3.SectionType = "E"c
                ' Status is the only integer field and the only one given a Length, which is 500.
                Field3.FieldType = CLS_Template_Fields.DATA_ENTERO
                Field3.ActualizaChecka = True
                Field3.Length = 500
                Field3.TabIndex = 2
                Field3.FieldName = "UsAc_Status"
                Field3.Coord_X = 5
                Field3.Coord_Y = 49
                Field3.Width = 112
                result.Add(Field3)

                Return result
            Catch ex As Exception
                ' The method name is put before the inner message so the failing step can be
                ' found.
                Throw New Exception(String.Format("GetTemplateFields Exception {0}", ex.Message))
            End Try
        End Function
        Public Sub New()
            dal = New CLS_UsuarioAgrupacion_DAL()
        End Sub
        ''' <summary>
        ''' Returns the DAL's DataTable as it is; any failure is rewrapped with the method name.
        ''' </summary>
        Public Function getGroupByUser(ByVal User As String) As DataTable
            Try
                Dim result = dal.getGroupByUser(User)
                Return result
            Catch ex As Exception
                Throw New Exception(String.Format("getGroupByUser Exception {0}", ex.Message))
            End Try
        End Function
        Public Function getEntityObject() As List(Of EntityObjects.CLS_UsuarioAgrupacion_Info)
            Try
                Dim result = dal.getEntityObject()
                Return result
            Catch ex As Exception
                Throw New Exception(String.Format("getEntityObject Exception {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Example: an Id of 0 or less goes to dal.Insert, while an Id of 7 goes to dal.Update.
        ''' Either result is converted with CInt.
        ''' </summary>
        Public Function Save(ByVal UsuarioAgrupacionInfo As EntityObjects.CLS_UsuarioAgrupacion_Info) As Integer
            Try
                Return CInt(If(UsuarioAgrupacionInfo.Id > 0, dal.Update(UsuarioAgrupacionInfo), dal.Insert(UsuarioAgrupacionInfo)))
            Catch ex As Exception
                Throw New Exception(String.Format(MM_EXCEPTION, ex.Message))
            End Try
        End Function
        ''' <summary>
        ''' The whole entity is passed to the DAL, and the DAL's result is returned unchanged.
        ''' </summary>
        Public Function Delete(ByVal UsuarioAgrupacionInfo As EntityObjects.CLS_UsuarioAgrupacion_Info) As Integer
            Try
                Dim result = dal.Delete(UsuarioAgrupacionInfo)
                Return result
            Catch ex As Exception
                Throw New Exception(String.Format(MM_EXCEPTION, ex.Message))
            End Try
        End Function
    End Class
End Namespace
