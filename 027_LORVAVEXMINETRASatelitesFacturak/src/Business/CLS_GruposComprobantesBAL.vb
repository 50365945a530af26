' Business logic for grouping stamped vouchers. Most members pass straight through to the single
' data-access object held in m_GruposComprobantesDAL, and the ConnectionString property reads and
' writes that object's connection string. ObtenerGrupoUUIDByUUID is the main workflow: it resolves
' the project's book connection, loads each voucher by UUID, saves the group name record, clears
' the group's current members, then saves each voucher as a member. GetNombreMes and GetNumeroMes
' convert between month numbers and Spanish month names, and that workflow uses both. The template
' region describes the book's fields and wraps them, with the constants below, into the structure
' the core framework consumes.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports System.Reflection
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.Api
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LorvavexBusinessLayer = LORVAVEX.EVRERA.BusinessLayer
Imports LorvavexDataAccessLayer = LORVAVEX.EVRERA.DataAccessLayer
Imports CoreEntityObjects = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports CoreBusiness = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business

Namespace Business

''' <summary>
'''Class                 : CLS_GruposComprobantesBAL
'''Date                : 13/03/2020 17:53:04 p. m.
'''Overall Propose     : El Paquete: Facturak, Library: eFacturas the Class name will manipulates the Atributes and Relations of the Book: gGruposComprobantes and his Entity: CLS_GruposComprobantesInfo
''' </summary>
Public Class CLS_GruposComprobantesBAL
    ''' <summary>
    ''' The empty description is used twice by GetBookStructure: as BookInfo.Description and as the
    ''' description argument of the book structure.
    ''' </summary>
    Public Const m_BookDescription As String = ""
    ''' <summary>
    ''' Version stamped onto the template built in GetBookStructure.
    ''' </summary>
    Public Const m_Version As String = "4.1.6.9"
    ''' <summary>
    ''' Book name used both as BookInfo.Name and as the template description in GetBookStructure.
    ''' </summary>
    Public Const m_BookName As String = "gGruposComprobantes"
    ''' <summary>
    ''' One data-access instance per BAL, created with it; the forwarding members share it, so a
    ''' ConnectionString set on this BAL affects all of them except the overloads that pass a
    ''' connection string explicitly.
    ''' </summary>
    Public m_GruposComprobantesDAL As New CLS_GruposComprobantesDAL
    ''' <summary>
    ''' Stores nothing itself; the value lives in m_GruposComprobantesDAL, so reading it after
    ''' replacing that field returns the new object's setting.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return Me.m_GruposComprobantesDAL.ConnectionString
        End Get
        Set(ByVal Value As String)
            Me.m_GruposComprobantesDAL.ConnectionString = Value
        End Set
    End Property
    Public Function ExistInGroup(UUID As String, GroupNameId As Integer) As Boolean
        Return m_GruposComprobantesDAL.ExistInGroup(UUID, GroupNameId)
    End Function
    Public Function GetDistinctGroup() As List(Of Integer)
        Return m_GruposComprobantesDAL.GetDistinctGroup()
    End Function
    Public Function GetEntityObjects() As List(Of CLS_GruposComprobantesInfo)
        Return Me.m_GruposComprobantesDAL.GetEntityObjects()
    End Function
    ''' <summary>
    ''' Resolves a group by its exact Nombre: loads every group name through a fresh
    ''' CLS_GruposNombresBAL, which is not given this instance's ConnectionString, then loads every
    ''' group record and returns the first whose GruposNombreId equals that group's Id. Returns
    ''' Nothing when either load yields Nothing or nothing matches; when several records share the
    ''' group, only the first found is returned.
    ''' </summary>
    Public Function GetEntityObjects(ByVal Nombre As String) As CLS_GruposComprobantesInfo
        Dim Grupo As CLS_GruposNombresInfo = New CLS_GruposNombresBAL().GetEntityObjects()?.Find(Function(g) g.Nombre = Nombre)
        Return If(Grupo Is Nothing, Nothing, Me.m_GruposComprobantesDAL.GetEntityObjects()?.Find(Function(g) g.GruposNombreId = Grupo.Id))
    End Function
    Public Function GetEntityObjectsByMonthYear(ByVal Anio As Integer, ByVal Mes As String) As List(Of CLS_GruposComprobantesInfo)
        Return Me.m_GruposComprobantesDAL.GetEntityObjectsByMonthYear(Anio, Mes)
    End Function
    ''' <summary>
    ''' Upsert keyed on Id: a positive Id means update and returns that same Id, and any other Id
    ''' means insert and returns whatever the DAL Insert gives back. A Nothing argument returns 0.
    ''' Errors are rethrown as a plain Exception carrying only the message, without the original as
    ''' InnerException.
    ''' </summary>
    Public Function Save(ByVal GruposComprobantesInfo As CLS_GruposComprobantesInfo) As Integer
        Try
            If Not GruposComprobantesInfo Is Nothing Then
                If GruposComprobantesInfo.Id > 0 Then
                    Me.m_GruposComprobantesDAL.Update(GruposComprobantesInfo)
                    Return GruposComprobantesInfo.Id
                Else
                    Return Me.m_GruposComprobantesDAL.Insert(GruposComprobantesInfo)
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Same upsert rule as the overload above, but the given connection string goes to the DAL on
    ''' every call; ObtenerGrupoUUIDByUUID uses this overload with the project's book connection.
    ''' </summary>
    Public Function Save(ByVal GruposComprobantesInfo As CLS_GruposComprobantesInfo, conn As String) As Integer
        Try
            If Not GruposComprobantesInfo Is Nothing Then
                If GruposComprobantesInfo.Id > 0 Then
                    Me.m_GruposComprobantesDAL.Update(GruposComprobantesInfo, conn)
                    Return GruposComprobantesInfo.Id
                Else
                    Return Me.m_GruposComprobantesDAL.Insert(GruposComprobantesInfo, conn)
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Removes one record by its own Id through the shared DAL, rethrowing errors as a plain
    ''' Exception with the same message.
    ''' </summary>
    Public Function Delete(ByVal Id As Integer) As Integer
        Try
            Return Me.m_GruposComprobantesDAL.Delete(Id)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Removes the membership identified by the voucher id and group name id pair; errors propagate
    ''' unchanged.
    ''' </summary>
    Public Function Delete(ByVal gMaestraId As Integer, GroupNameId As Integer) As Integer
        Return Me.m_GruposComprobantesDAL.Delete(gMaestraId, GroupNameId)
    End Function
    ''' <summary>
    ''' Overload resolution here depends on the second argument's type: a String selects this one,
    ''' which ObtenerGrupoUUIDByUUID calls to clear a group's members before saving the new set.
    ''' </summary>
    Public Function Delete(ByVal GroupNameId As Integer, conn As String) As Integer
        Return Me.m_GruposComprobantesDAL.Delete(GroupNameId, conn)
    End Function
    ''' <summary>
    ''' Month comes first as a string and year second, the reverse of GetEntityObjectsByMonthYear,
    ''' so callers must keep the argument order straight.
    ''' </summary>
    Public Function GetGruposInfoDt(ByVal Mes As String,
                                       ByVal Año As Integer) As DataTable
        Return Me.m_GruposComprobantesDAL.GetGruposInfoDt(Mes, Año)
    End Function

    ''' <summary>
    ''' Overridable so a derived class can change how the per-satellite query is made; the base
    ''' simply forwards the three filters.
    ''' </summary>
    Public Overridable Function GetGruposInfoBySatellite(ByVal Mes As String,
                                       ByVal Año As Integer, ByVal Satellite As Integer) As DataTable
        Return Me.m_GruposComprobantesDAL.GetGruposInfoBySatellite(Mes, Año, Satellite)
    End Function

    Public Function GetEntityObjectByGroupId(GroupId As Integer) As List(Of CLS_GruposComprobantesInfo)
        Return Me.m_GruposComprobantesDAL.GetEntityObjectByGroupId(GroupId)
    End Function

    ''' <summary>
    ''' Returns the group id followed by a backslash on full success, for example "42\". On a
    ''' precondition or lookup failure it returns a Spanish message, and it returns an empty string
    ''' when the group save fails or any member save does not return a positive value. Every
    ''' database call after project resolution uses that project's CONN_STRING_BOOK, not this
    ''' instance's ConnectionString.
    ''' </summary>
    Public Function ObtenerGrupoUUIDByUUID(IdGrupo As Integer, NombreGrupo As String, DescripcionGrupo As String,
                                       UUIDs As List(Of String), IdGuardataProject As Integer) As String
        Dim Result As String = [String].Empty

        ' A project id of zero or less skips all work and yields the "Seleccione un proyecto"
        ' message at the end.
        If IdGuardataProject > 0 Then
            Dim ConnStrings As LorvavexBusinessLayer.CLS_Config99
            Dim ConnProject As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
            Dim Info As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
            Dim entIdProject = 0
            Dim ConnPorjectFound As Boolean = False

            'Obteniendo cadenas de conexion
            ConnProject = New LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo()
            Dim blProject = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()

            'BUSCANDO EN EL ARCHIVO XML DE PROYECTOS
            Dim listEntityProjects = blProject.DeserializeProjects()
            If listEntityProjects IsNot Nothing Then
                For Each Info In listEntityProjects

                    entIdProject = Info.Id


                    If entIdProject.ToString() = IdGuardataProject.ToString() Then
                        ConnStrings = blProject.GetConnectionStringsObject(Info)
                        ConnPorjectFound = True
                        Exit For
                    End If
                Next
            End If

            ' Fallback when the local list is Nothing or has no match: the license service is
            ' activated before the project is requested, and the found flag is set right after the
            ' service call.
            If ConnPorjectFound = False Then
                'BUSCANDO EN EL SERVICIO DE LICENCIAS
                Dim objLicense = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
                objLicense.LicenseServiceActive()
                ConnProject = objLicense.GetProject(IdGuardataProject)
                ConnStrings = blProject.GetConnectionStringsObject(ConnProject)
                ConnPorjectFound = True
            End If

            If ConnPorjectFound = True Then
                Dim lstGruposComprobantes As List(Of CLS_GruposComprobantesInfo) = Nothing
                Dim GruposComprobantesEntity As CLS_GruposComprobantesInfo = Nothing
                Dim objBL As CLS_GruposComprobantesBAL = Nothing
                Dim con As Integer
                Dim cont As Integer

                lstGruposComprobantes = New List(Of CLS_GruposComprobantesInfo)
                objBL = New CLS_GruposComprobantesBAL()
                Dim r = 0
                Dim have As Boolean = True
                Dim EntityGroupNames As CLS_GruposNombresInfo
                Dim BlGroupNames As CLS_GruposNombresBAL

                ' First pass: resolve every UUID against gMaestra through a CLS_gMaestraBAL bound
                ' to the project's book connection. Nothing is written to the database during this
                ' pass.
                If UUIDs.Count > 0 Then
                    For x As Integer = 0 To UUIDs.Count - 1
                        Dim UUID As String = UUIDs(x)
                        GruposComprobantesEntity = New CLS_GruposComprobantesInfo()
                        Dim gMaestraEntity As New CLS_gMaestraInfo
                        Dim blMaestra = New CLS_gMaestraBAL()
                        blMaestra.ConnectionString = ConnStrings.CONN_STRING_BOOK

                        Dim qry = String.Format("select A.* from gMaestra A where A.uuid = '{0}'", UUID)


                        gMaestraEntity = blMaestra.GetEntityObjectsByUUID(UUID)

                        If gMaestraEntity IsNot Nothing Then

                            GruposComprobantesEntity.gMaestraId = gMaestraEntity.ID
                            GruposComprobantesEntity.Año = gMaestraEntity.FechaTimbrado.Year
                            ' Month is stored as a Spanish name, for example a FechaTimbrado in
                            ' March gives "3", which becomes "Marzo".
                            GruposComprobantesEntity.Mes = GetNombreMes(gMaestraEntity.FechaTimbrado.Month.ToString())
                            GruposComprobantesEntity.Monto = gMaestraEntity.Total
                            GruposComprobantesEntity.RFC = gMaestraEntity.RFCReceptor
                            GruposComprobantesEntity.UUID = gMaestraEntity.uuid

                            lstGruposComprobantes.Add(GruposComprobantesEntity)
                        Else
                            have = False
                            Result += "No se encontro un comprobante con ese UUID " & UUID
                        End If
                    Next
                    ' Any missing UUID aborts before the group name or any member is saved, so a
                    ' grouping is either built from all given UUIDs or not started.
                    If have = False Then
                        Return Result
                    End If

                    cont = 0
                    con = 0

                    EntityGroupNames = New CLS_GruposNombresInfo
                    BlGroupNames = New CLS_GruposNombresBAL
                    EntityGroupNames.Id = IdGrupo

                    ' Existing group: reload it from the project database and overwrite only
                    ' Nombre and Descripcion, which keeps its stored year and month. New group: Id
                    ' stays as the given non-positive IdGrupo, and year and month come from the
                    ' first voucher; for example Mes "Marzo" turns back into 3 through
                    ' GetNumeroMes.
                    If IdGrupo > 0 Then
                        EntityGroupNames = BlGroupNames.GetEntityObjects(IdGrupo, ConnStrings.CONN_STRING_BOOK)

                        EntityGroupNames.Nombre = NombreGrupo
                        EntityGroupNames.Descripcion = DescripcionGrupo
                    Else
                        EntityGroupNames.Nombre = NombreGrupo
                        EntityGroupNames.Descripcion = DescripcionGrupo
                        EntityGroupNames.AnioGrupo = lstGruposComprobantes(0).Año
                        EntityGroupNames.MesGrupo = GetNumeroMes(lstGruposComprobantes(0).Mes.ToString())
                    End If

                    ' The value returned here decides everything after it: a positive value counts
                    ' as success, and for a new group it is used as the group's id.
                    con = BlGroupNames.Save(EntityGroupNames, ConnStrings.CONN_STRING_BOOK)


                    ' Existing members are deleted before the loop saves the new list, so the call
                    ' replaces the group's membership rather than adding to it. An existing group
                    ' is cleared by IdGrupo and a new one by the returned id.
                    If con > 0 Then
                        If IdGrupo > 0 Then
                            objBL.Delete(IdGrupo, ConnStrings.CONN_STRING_BOOK)
                        Else
                            objBL.Delete(con, ConnStrings.CONN_STRING_BOOK)
                        End If

                        ' Each member points at the group being built and is upserted through the
                        ' connection-string overload. Only positive results are counted, and a
                        ' failed save does not stop the remaining ones.
                        For Each ent As CLS_GruposComprobantesInfo In lstGruposComprobantes
                            If IdGrupo > 0 Then
                                ent.GruposNombreId = IdGrupo
                            Else
                                ent.GruposNombreId = con
                            End If

                            r = objBL.Save(ent, ConnStrings.CONN_STRING_BOOK)
                            If (r > 0) Then
                                cont += 1
                            End If
                        Next
                    End If

                    ' If the count matches, every voucher was saved. If the group save returned
                    ' zero or less, cont stays 0 while the list is non-empty, so Result stays an
                    ' empty string.
                    If cont = lstGruposComprobantes.Count Then
                        If IdGrupo > 0 Then
                            Result = IdGrupo & "\"
                        Else
                            Result = con & "\"
                        End If

                    End If
                Else
                    ' Reached when the UUID list is empty; no group record is touched in that
                    ' case.
                    Result = "No se recibieron UUIDs para agrupar."
                End If
            Else
                Result = "No se encontro el proyecto " + IdGuardataProject.ToString() + "."
            End If
        Else
            Result = "Seleccione un proyecto para continuar."
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Only the exact strings "1" through "12" are recognized, so "03" or " 3" return an empty
    ''' string, as does anything outside that range.
    ''' </summary>
    Public Function GetNombreMes(ByVal mes As String) As String

        Dim mesRes As String = [String].Empty

        If mes = "1" Then
            mesRes = "Enero"
        ElseIf mes = "2" Then
            mesRes = "Febrero"
        ElseIf mes = "3" Then
            mesRes = "Marzo"
        ElseIf mes = "4" Then
            mesRes = "Abril"
        ElseIf mes = "5" Then
            mesRes = "Mayo"
        ElseIf mes = "6" Then
            mesRes = "Junio"
        ElseIf mes = "7" Then
            mesRes = "Julio"
        ElseIf mes = "8" Then
            mesRes = "Agosto"
        ElseIf mes = "9" Then
            mesRes = "Septiembre"
        ElseIf mes = "10" Then
            mesRes = "Octubre"
        ElseIf mes = "11" Then
            mesRes = "Noviembre"
        ElseIf mes = "12" Then
            mesRes = "Diciembre"
        End If

        Return mesRes

    End Function

    ''' <summary>
    ''' Inverse of GetNombreMes with case-sensitive exact names; any other text, including an empty
    ''' string, falls through and returns 0.
    ''' </summary>
    Public Function GetNumeroMes(ByVal mes As String) As Integer

        Dim mesRes As Integer

        If mes = "Enero" Then
            mesRes = 1
        ElseIf mes = "Febrero" Then
            mesRes = 2
        ElseIf mes = "Marzo" Then
            mesRes = 3
        ElseIf mes = "Abril" Then
            mesRes = 4
        ElseIf mes = "Mayo" Then
            mesRes = 5
        ElseIf mes = "Junio" Then
            mesRes = 6
        ElseIf mes = "Julio" Then
            mesRes = 7
        ElseIf mes = "Agosto" Then
            mesRes = 8
        ElseIf mes = "Septiembre" Then
            mesRes = 9
        ElseIf mes = "Octubre" Then
            mesRes = 10
        ElseIf mes = "Noviembre" Then
            mesRes = 11
        ElseIf mes = "Diciembre" Then
            mesRes = 12
        End If

        Return mesRes

    End Function

#Region " Template Functions "
    ''' <summary>
    '''Function            : GetTemplateFieldCollection
    '''Overload          : Public Function GetTemplateFieldCollection As CoreBusiness.CLS_Template_Field_Collection
    '''Date of Creation   : 13/03/2020 17:53:04 p. m.
    '''Return Value     :  The Fields of the Template for the Book gGruposComprobantes, this return a Collection of CoreBusiness.CLS_Template_Field
    ''' </summary>
    Public Overridable Function GetTemplateFieldCollection() As CoreBusiness.CLS_Template_Field_Collection
        ' Builds seven field definitions in a fixed order, and the collection keeps that add
        ' order. NOMBRE DEL GRUPO, DESCRIPCION and TOTAL are visible; BACKGROUND COLOR, ESTATUS,
        ' FECHA GUARDADO and USUARIO are hidden. Only NOMBRE DEL GRUPO is mandatory. Errors are
        ' rethrown as a plain Exception with only the message.
        Try

            Dim FieldCollection As CoreBusiness.CLS_Template_Field_Collection
            Dim FieldInfo As CoreBusiness.CLS_Template_Fields

            FieldCollection = New CoreBusiness.CLS_Template_Field_Collection
            FieldInfo = New CoreBusiness.CLS_Template_Fields
            '//'[ Create each Atribute of the Book: gGruposComprobantes ]

            FieldInfo = New CoreBusiness.CLS_Template_Fields
            ' Name field: single-line text up to 100 characters, placed at the top left and first
            ' in tab order among these fields.
            FieldInfo.Coord_X = 5
            FieldInfo.Coord_Y = 25
            FieldInfo.Description = "NOMBRE DEL GRUPO"
            FieldInfo.FieldName = "NOMBRE DEL GRUPO"
            FieldInfo.FieldType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_Template_Field.FieldType.ftTEXTO
            FieldInfo.Hide = False
            FieldInfo.Length = 100
            FieldInfo.Letter = String.Empty
            FieldInfo.Read_Only = False
            FieldInfo.SectionType = CoreEntityObjects.CLS_Template_Field.SectType.TEMPLATE_SECTION_END
            FieldInfo.TabIndex = 3
            FieldInfo.isMandatory = True
            FieldInfo.Width = 150
            FieldCollection.Add(FieldInfo)
            'NOMBRE DEL GRUPO is defined
            FieldInfo = New CoreBusiness.CLS_Template_Fields
            FieldInfo.Coord_X = 5
            FieldInfo.Coord_Y = 45
            FieldInfo.Description = "DESCRIPCION"
            FieldInfo.FieldName = "DESCRIPCION"
            ' Description is a multi-line memo of length 50, positioned 20 units below the name
            ' field.
            FieldInfo.FieldType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_Template_Field.FieldType.ftMEMO
            FieldInfo.Hide = False
            FieldInfo.Length = 50
            FieldInfo.Letter = String.Empty
            FieldInfo.Read_Only = False
            FieldInfo.SectionType = CoreEntityObjects.CLS_Template_Field.SectType.TEMPLATE_SECTION_END
            FieldInfo.TabIndex = 4
            FieldInfo.Width = 250
            FieldInfo.isMandatory = False
            FieldInfo.MultiLine = True
            FieldCollection.Add(FieldInfo)
            'DESCRIPCION is defined


            FieldInfo = New CoreBusiness.CLS_Template_Fields
            FieldInfo.Coord_X = 5
            FieldInfo.Coord_Y = 45
            ' TOTAL is declared as a visible text field of length 100 with the same layout values
            ' as DESCRIPCION.
            FieldInfo.Description = "TOTAL"
            FieldInfo.FieldName = "TOTAL"
            FieldInfo.FieldType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_Template_Field.FieldType.ftTEXTO
            FieldInfo.Hide = False
            FieldInfo.Length = 100
            FieldInfo.Letter = String.Empty
            FieldInfo.Read_Only = False
            FieldInfo.SectionType = CoreEntityObjects.CLS_Template_Field.SectType.TEMPLATE_SECTION_END
            FieldInfo.TabIndex = 4
            FieldInfo.Width = 250
            FieldInfo.isMandatory = False
            FieldInfo.MultiLine = True
            FieldCollection.Add(FieldInfo)


            FieldInfo = New CoreBusiness.CLS_Template_Fields
            FieldInfo.Coord_X = 5
            FieldInfo.Coord_Y = 45
            FieldInfo.Description = "BACKGROUND COLOR"
            FieldInfo.FieldName = "BACKGROUND COLOR"
            FieldInfo.FieldType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_Template_Field.FieldType.ftMEMO
            ' From here on each field is hidden, so it is part of the book's template but not
            ' shown on the form.
            FieldInfo.Hide = True
            FieldInfo.Length = 50
            FieldInfo.Letter = String.Empty
            FieldInfo.Read_Only = False
            FieldInfo.SectionType = CoreEntityObjects.CLS_Template_Field.SectType.TEMPLATE_SECTION_END
            FieldInfo.TabIndex = 4
            FieldInfo.Width = 250
            FieldInfo.isMandatory = False
            FieldInfo.MultiLine = True
            FieldCollection.Add(FieldInfo)


            FieldInfo = New CoreBusiness.CLS_Template_Fields
            FieldInfo.Coord_X = 5
            FieldInfo.Coord_Y = 45
            FieldInfo.Description = "ESTATUS"
            FieldInfo.FieldName = "ESTATUS"
            FieldInfo.FieldType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_Template_Field.FieldType.ftTEXTO
            FieldInfo.Hide = True
            ' ESTATUS has the shortest length of all the fields, 10.
            FieldInfo.Length = 10
            FieldInfo.Letter = String.Empty
            FieldInfo.Read_Only = False
            FieldInfo.SectionType = CoreEntityObjects.CLS_Template_Field.SectType.TEMPLATE_SECTION_END
            FieldInfo.TabIndex = 4
            FieldInfo.Width = 250
            FieldInfo.isMandatory = False
            FieldInfo.MultiLine = True
            FieldCollection.Add(FieldInfo)


            FieldInfo = New CoreBusiness.CLS_Template_Fields
            FieldInfo.Coord_X = 5
            FieldInfo.Coord_Y = 45
            FieldInfo.Description = "FECHA GUARDADO"
            FieldInfo.FieldName = "FECHA GUARDADO"
            FieldInfo.FieldType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_Template_Field.FieldType.ftMEMO
            FieldInfo.Hide = True
            FieldInfo.Length = 50
            FieldInfo.Letter = String.Empty
            FieldInfo.Read_Only = False
            FieldInfo.SectionType = CoreEntityObjects.CLS_Template_Field.SectType.TEMPLATE_SECTION_END
            FieldInfo.TabIndex = 4
            FieldInfo.Width = 250
            FieldInfo.isMandatory = False
            FieldInfo.MultiLine = True
            FieldCollection.Add(FieldInfo)


            FieldInfo = New CoreBusiness.CLS_Template_Fields
            FieldInfo.Coord_X = 5
            FieldInfo.Coord_Y = 45
            FieldInfo.Description = "USUARIO"
            FieldInfo.FieldName = "USUARIO"
            FieldInfo.FieldType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_Template_Field.FieldType.ftTEXTO
            FieldInfo.Hide = True
            FieldInfo.Length = 50
            FieldInfo.Letter = String.Empty
            FieldInfo.Read_Only = False
            FieldInfo.SectionType = CoreEntityObjects.CLS_Template_Field.SectType.TEMPLATE_SECTION_END
            FieldInfo.TabIndex = 4
            FieldInfo.Width = 250
            FieldInfo.isMandatory = False
            FieldInfo.MultiLine = True
            FieldCollection.Add(FieldInfo)


            Return FieldCollection
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Get the Template of the Book gGruposComprobantes
    ''' </summary>
    Public Overridable Function GetBookStructure(ByVal AssemblyName As String) As CoreBusiness.CLS_BookStructure
        ' Composes the book structure from three parts: BookInfo marked as a module book with the
        ' constant name and description, a template carrying the field collection and version, and
        ' the caller's assembly name. Unlike the other methods, a failure here is rethrown with a
        ' Spanish prefix and the original exception attached as InnerException.
        Dim Template As CoreBusiness.CLS_Template
        Dim BookStructure As CoreBusiness.CLS_BookStructure = Nothing
        Try

            Dim BookInfo As New CoreEntityObjects.CLS_BookInfo
            BookInfo.Description = m_BookDescription
            BookInfo.IsForModule = True
            BookInfo.Name = m_BookName

            Template = New CoreBusiness.CLS_Template
            Template.Description = m_BookName
            Template.Fields = GetTemplateFieldCollection()
            Template.Version = m_Version

            BookStructure = New CoreBusiness.CLS_BookStructure(AssemblyName,
                                                                   BookInfo,
                                                                   m_BookDescription,
                                                                   Template)

        Catch ex As Exception
            Throw New Exception(String.Format("Error al obtener el Template de la Combinaciones.{0}", ex.Message), ex)
        End Try
        ' Returned only after a successful build, because any failure in the Try block rethrows
        ' before this line is reached.
        Return BookStructure
    End Function
#End Region

End Class
End Namespace
