' Defines three catalog books (localities, currency types and municipalities), each as a class
' that describes the book's entry form, loads its data and registers a lookup help for it.
' GetBookStructure builds the book definition from the book name, the version string and the field
' list returned by GetTemplateFieldCollection. FillHelpBook opens the book's dataset by name and,
' only when its header table has no rows, splits a '|'-separated list of ';'-separated records
' into rows and saves them. GetorCreateHelp finds the stored book by name and returns the Id of a
' help entry matched by description, creating the entry when none exists, so it depends on the
' book already being stored.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
''' <summary>
''' Localities book, keyed by state and locality key; its methods all find the book through
''' m_BookName.
''' </summary>
Public Class cceLocalidades
    ''' <summary>
    ''' Copied into the template's Version by GetBookStructure.
    ''' </summary>
    Private v_Version As String = "000.000.000.001"
    'Nombre del libro
    Public m_BookName As String = "Localidades"

#Region "Template"
    Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Try
            Dim flds As New CLS_Template_Field_Collection
            Dim FieldInfo As New CLS_Template_Fields
            Dim field As CLS_Template_Fields = New CLS_Template_Fields
            ' Fields stack at X 5 with Y 25, 45 and 65, a 20-unit step, and TabIndex 1 to 3
            ' follows the same top-to-bottom order; keeping the pattern, a fourth field would sit
            ' at Y 85 with TabIndex 4.
            field.Coord_X = 5
            field.Coord_Y = 25
            field.Description = "Estado"
            field.Documentation = "Clave del estado"
            field.FieldName = "Estado"
            field.FieldType = "T"
            field.Hide = False
            ' Both key fields allow 3 characters and are mandatory, while the name allows 300 and
            ' may be left empty.
            field.Length = 3
            field.isMandatory = True
            field.Letter = String.Empty
            field.Read_Only = False
            field.SectionType = "E"
            field.TabIndex = 1
            field.Width = 112
            flds.Add(field)
            field = New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 45
            field.Description = "Clave"
            field.Documentation = "Clave de la localidad"
            field.FieldName = "Clave"
            field.FieldType = "T"
            field.Hide = False
            field.Length = 3
            field.isMandatory = True
            field.Letter = String.Empty
            field.Read_Only = False
            field.SectionType = "E"
            field.TabIndex = 2
            field.Width = 112
            flds.Add(field)
            field = New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 65
            field.Description = "Nombre"
            field.Documentation = "Nombre de la localidad"
            field.FieldName = "Nombre"
            field.FieldType = "T"
            field.Hide = False
            field.Length = 300
            field.isMandatory = False
            field.Letter = String.Empty
            field.Read_Only = False
            field.SectionType = "E"
            field.TabIndex = 3
            field.Width = 112
            flds.Add(field)

            Return flds

        Catch ex As Exception
            ' Rethrows with the message text only, so the caller does not receive the original
            ' exception as inner exception.
            Throw New Exception(ex.Message)
        End Try
    End Function
#End Region

    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure

        Dim Result As CLS_BookStructure = Nothing

        Try

            Dim bk As New CLS_BookInfo
            bk.Description = Me.m_BookName
            bk.IsForModule = True
            bk.Name = Me.m_BookName

            Dim tmpLet As New CLS_Template
            tmpLet.Description = Me.m_BookName
            ' The field list is rebuilt on each call, so every structure gets its own field
            ' objects.
            tmpLet.Fields = GetTemplateFieldCollection()
            tmpLet.Version = Me.v_Version

            ' The book name goes in twice, once inside bk and once as its own argument.
            Result = New CLS_BookStructure(AssemblyName, bk, Me.m_BookName, tmpLet)

        Catch ex As Exception
            ' Wraps the failure and keeps the original as the inner exception.
            Throw New Exception(String.Format("{0}", ex.Message), ex)
        End Try

        ' Reached only on success; any failure throws before this line, so Nothing is never
        ' returned.
        Return Result

    End Function

    Public Function FillHelpBook() As Boolean
        Dim bkt As New CLS_BookDataset(Me.m_BookName)
        If Not bkt Is Nothing Then
            ' The empty-table check makes loading happen once: a later call finds rows and adds
            ' nothing. If HeaderTable is Nothing, nothing is loaded either.
            If Not bkt.HeaderTable Is Nothing AndAlso bkt.HeaderTable.Rows.Count = 0 Then
                ' Records are split on '|' and fields on ';': a record "A;B;C" becomes Estado A,
                ' Clave B, Nombre C. A record with fewer than three parts, including an empty one
                ' after a trailing '|', makes the indexing below throw.
                Dim campos() As String = rr_Metodos2.DatosLocalidades().Split("|")
                For Each campo As String In campos
                    Dim r As DataRow
                    r = bkt.HeaderTable.NewRow()
                    Dim datos() As String = campo.Split(";")
                    r.Item("Estado") = datos(0)
                    r.Item("Clave") = datos(1)
                    r.Item("Nombre") = datos(2)
                    bkt.HeaderTable.Rows.Add(r)
                Next
                ' Rows are saved in a single update after the loop; if a record throws while
                ' parsing, this call never reaches the update.
                bkt.Update()
                ' True only when rows were loaded; on the other paths the function ends without a
                ' Return and yields the default False.
                Return True
            End If
        End If
    End Function

    Public Function GetorCreateHelp() As Integer
        Try
            Dim bl As New CLS_Book
            ' The book must already be stored; when it is missing or its Id is not positive, no
            ' branch returns and the result is the Integer default 0.
            Dim bkinfo As CLS_BookInfo = bl.GetBook(Me.m_BookName)

            If Not bkinfo Is Nothing Then
                If bkinfo.Id > 0 Then
                    Dim bo As New CLS_HELP
                    Dim field As New CLS_TabEstInfo
                    ' The description is the lookup key: FindBy gets an object with only this set,
                    ' and the same object is saved below, so later calls find the saved entry
                    ' instead of creating another.
                    field.Description = "Localidades de Satélites de Facturación Electrónica"
                    Dim finfo As List(Of CLS_TabEstInfo) = bo.FindBy(field)
                    If finfo IsNot Nothing AndAlso finfo.Count > 0 Then
                        ' If several entries share the description, the first one in the list is
                        ' used.
                        Return finfo(0).Id
                    Else
                        field.Field1 = "Estado"
                        field.Field2 = "Clave"
                        field.Field3 = "Nombre"
                        ' Code is "000" followed by the book Id with no padding: Id 7 gives
                        ' "0007", Id 42 gives "00042".
                        field.Code = "000" & bkinfo.Id.ToString
                        field.Header1 = "Estado"
                        field.Header2 = "Clave"
                        field.Header3 = "Nombre"
                        ' The help reads from the book's header table, the same table that
                        ' FillHelpBook loads.
                        field.TableName = bkinfo.HeaderTableName
                        Return bo.Save(field)
                    End If
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
''' <summary>
''' Currency-type book with the same three-step flow as cceLocalidades, holding a key, a name and a
''' number of decimals.
''' </summary>
Public Class cceMoneda
    Private v_Version As String = "000.000.000.001"
    'Nombre del libro
    Public m_BookName As String = "Tipo de Moneda"

#Region "Template"
    Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Try
            Dim flds As New CLS_Template_Field_Collection
            Dim FieldInfo As New CLS_Template_Fields
            Dim field As CLS_Template_Fields = New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 25
            field.Description = "Clave"
            field.Documentation = "Clave de Moneda"
            field.FieldName = "Clave"
            field.FieldType = "T"
            field.Hide = False
            ' The key allows 3 characters and is mandatory; name and decimals are optional.
            field.Length = 3
            field.isMandatory = True
            field.Letter = String.Empty
            field.Read_Only = False
            field.SectionType = "E"
            field.TabIndex = 1
            field.Width = 112
            flds.Add(field)
            field = New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 45
            field.Description = "Nombre"
            field.Documentation = "Nombre del moneda"
            field.FieldName = "Nombre"
            field.FieldType = "T"
            field.Hide = False
            field.Length = 300
            field.isMandatory = False
            field.Letter = String.Empty
            field.Read_Only = False
            field.SectionType = "E"
            field.TabIndex = 2
            field.Width = 112
            flds.Add(field)
            field = New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 65
            field.Description = "Decimales"
            field.Documentation = "El número de decimales de la moneda"
            field.FieldName = "Decimales"
            field.FieldType = "T"
            field.Hide = False
            ' Length 1 holds a single character for the decimals count, such as "2".
            field.Length = 1
            field.isMandatory = False
            field.Letter = String.Empty
            field.Read_Only = False
            field.SectionType = "E"
            field.TabIndex = 3
            field.Width = 112
            flds.Add(field)

            Return flds

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
#End Region

    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure

        Dim Result As CLS_BookStructure = Nothing

        Try

            Dim bk As New CLS_BookInfo
            bk.Description = Me.m_BookName
            bk.IsForModule = True
            bk.Name = Me.m_BookName

            Dim tmpLet As New CLS_Template
            tmpLet.Description = Me.m_BookName
            tmpLet.Fields = GetTemplateFieldCollection()
            tmpLet.Version = Me.v_Version

            Result = New CLS_BookStructure(AssemblyName, bk, Me.m_BookName, tmpLet)

        Catch ex As Exception
            Throw New Exception(String.Format("{0}", ex.Message), ex)
        End Try

        Return Result

    End Function

    Public Function FillHelpBook() As Boolean
        Dim bkt As New CLS_BookDataset(Me.m_BookName)
        If Not bkt Is Nothing Then
            If Not bkt.HeaderTable Is Nothing AndAlso bkt.HeaderTable.Rows.Count = 0 Then
                ' Field order in each record is Clave;Nombre;Decimales, so "X;Y;2" loads Clave X,
                ' Nombre Y, Decimales 2; a record with fewer than three parts makes the indexing
                ' throw.
                Dim campos() As String = rr_Metodos2.DatosMonedas().Split("|")
                For Each campo As String In campos
                    Dim r As DataRow
                    r = bkt.HeaderTable.NewRow()
                    Dim datos() As String = campo.Split(";")
                    r.Item("Clave") = datos(0)
                    r.Item("Nombre") = datos(1)
                    r.Item("Decimales") = datos(2)
                    bkt.HeaderTable.Rows.Add(r)
                Next
                ' Rows are saved in one update after the loop, and only when the table started
                ' empty.
                bkt.Update()
            End If
        End If
    End Function

    Public Function GetorCreateHelp() As Integer
        Try
            Dim bl As New CLS_Book
            ' When the book is missing or its Id is not positive, no branch returns and the result
            ' is 0.
            Dim bkinfo As CLS_BookInfo = bl.GetBook(Me.m_BookName)

            If Not bkinfo Is Nothing Then
                If bkinfo.Id > 0 Then
                    Dim bo As New CLS_HELP
                    Dim field As New CLS_TabEstInfo
                    ' This exact text is what FindBy matches on, so it must stay unchanged for
                    ' later calls to find the saved entry.
                    field.Description = "Tipos de Moneda de Satélites de Facturación Electrónica"
                    Dim finfo As List(Of CLS_TabEstInfo) = bo.FindBy(field)
                    If finfo IsNot Nothing AndAlso finfo.Count > 0 Then
                        Return finfo(0).Id
                    Else
                        ' The help lists only Clave and Nombre; Decimales is kept in the book but
                        ' not shown in the help.
                        field.Field1 = "Clave"
                        field.Field2 = "Nombre"
                        ' Same code rule as the other books: book Id 15 gives "00015".
                        field.Code = "000" & bkinfo.Id.ToString
                        field.Header1 = "Clave"
                        field.Header2 = "Nombre"
                        field.TableName = bkinfo.HeaderTableName
                        Return bo.Save(field)
                    End If
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
''' <summary>
''' Municipalities book, keyed by state and municipality key, with the same three-step flow as the
''' other two books.
''' </summary>
Public Class cceMunicipio
    Private v_Version As String = "000.000.000.001"
    'Nombre del libro
    Public m_BookName As String = "Municipios"

#Region "Template"
    Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Try
            Dim flds As New CLS_Template_Field_Collection
            Dim FieldInfo As New CLS_Template_Fields
            Dim field As CLS_Template_Fields = New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 25
            field.Description = "Estado"
            field.Documentation = "Clave de estado del municipio"
            field.FieldName = "Estado"
            field.FieldType = "T"
            field.Hide = False
            field.Length = 3
            field.isMandatory = True
            field.Letter = String.Empty
            field.Read_Only = False
            field.SectionType = "E"
            field.TabIndex = 1
            field.Width = 112
            flds.Add(field)
            field = New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 45
            field.Description = "Clave"
            field.Documentation = "Clave del municipio"
            field.FieldName = "Clave"
            field.FieldType = "T"
            field.Hide = False
            field.Length = 3
            field.isMandatory = True
            field.Letter = String.Empty
            field.Read_Only = False
            field.SectionType = "E"
            field.TabIndex = 2
            field.Width = 112
            flds.Add(field)
            field = New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 65
            field.Description = "Nombre"
            field.Documentation = "Nombre del municipio"
            field.FieldName = "Nombre"
            field.FieldType = "T"
            field.Hide = False
            field.Length = 300
            field.isMandatory = False
            field.Letter = String.Empty
            field.Read_Only = False
            field.SectionType = "E"
            field.TabIndex = 3
            field.Width = 112
            flds.Add(field)

            Return flds

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
#End Region

    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure

        Dim Result As CLS_BookStructure = Nothing

        Try

            Dim bk As New CLS_BookInfo
            ' Unlike the other two books, the description here is fixed text instead of the book
            ' name, and a module name is set from rr_Metodos2.NombreModulo on each call.
            bk.Description = "Documentación para libro Municipios"
            bk.IsForModule = True
            bk.Name = Me.m_BookName
            bk.ModuleName = rr_Metodos2.NombreModulo()

            Dim tmpLet As New CLS_Template
            tmpLet.Description = Me.m_BookName
            tmpLet.Fields = GetTemplateFieldCollection()
            tmpLet.Version = Me.v_Version

            Result = New CLS_BookStructure(AssemblyName, bk, Me.m_BookName, tmpLet)

        Catch ex As Exception
            Throw New Exception(String.Format("{0}", ex.Message), ex)
        End Try

        Return Result

    End Function

    Public Function FillHelpBook() As Boolean
        Dim bkt As New CLS_BookDataset(Me.m_BookName)
        If Not bkt Is Nothing Then
            If Not bkt.HeaderTable Is Nothing AndAlso bkt.HeaderTable.Rows.Count = 0 Then
                ' Records follow Estado;Clave;Nombre, the same layout as localities; a record with
                ' fewer than three ';'-separated parts makes the indexing throw.
                Dim campos() As String = rr_Metodos2.DatosMunicipios().Split("|")
                For Each campo As String In campos
                    Dim r As DataRow
                    r = bkt.HeaderTable.NewRow()
                    Dim datos() As String = campo.Split(";")
                    r.Item("Estado") = datos(0)
                    r.Item("Clave") = datos(1)
                    r.Item("Nombre") = datos(2)
                    bkt.HeaderTable.Rows.Add(r)
                Next
                ' Saved in one update, only on the first load when the header table was empty.
                bkt.Update()
            End If
        End If
    End Function

    Public Function GetorCreateHelp() As Integer
        Try
            Dim bl As New CLS_Book
            ' Returns 0 when the book is not stored or its Id is not positive.
            Dim bkinfo As CLS_BookInfo = bl.GetBook(Me.m_BookName)

            If Not bkinfo Is Nothing Then
                If bkinfo.Id > 0 Then
                    Dim bo As New CLS_HELP
                    Dim field As New CLS_TabEstInfo
                    ' Lookup and saved description are the same text, which keeps repeated calls
                    ' from adding duplicate help entries.
                    field.Description = "Municipios de Satélites de Facturación Electrónica"
                    Dim finfo As List(Of CLS_TabEstInfo) = bo.FindBy(field)
                    If finfo IsNot Nothing AndAlso finfo.Count > 0 Then
                        Return finfo(0).Id
                    Else
                        field.Field1 = "Estado"
                        field.Field2 = "Clave"
                        field.Field3 = "Nombre"
                        ' Book Id 3 gives the code "0003".
                        field.Code = "000" & bkinfo.Id.ToString
                        field.Header1 = "Estado"
                        field.Header2 = "Clave"
                        field.Header3 = "Nombre"
                        field.TableName = bkinfo.HeaderTableName
                        Return bo.Save(field)
                    End If
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
