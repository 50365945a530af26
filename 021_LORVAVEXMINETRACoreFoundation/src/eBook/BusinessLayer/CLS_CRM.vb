Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace eBook.BusinessLayer
''' <summary>
''' Esta clase esta destinada a ejecutar rutinas entre objetos en la importación de registros 
''' libres para tomar en cuenta únicamente los registros (Documentos) que se asocien a un bloque de tipo MASTER
''' </summary>
Public Class CLS_CRM

#Region "Constructores"

    ''' <summary>
    ''' The book is stored before init runs because init decides list and master status from it.
    ''' init catches every exception, so construction does not fail when the CRM checks fail. The
    ''' flags then stay False and MasterDocument stays Nothing.
    ''' </summary>
    Public Sub New(ByVal CurrentBook As CLS_BookInfo)
        _CurrentBook = CurrentBook
        init()
    End Sub

#End Region


#Region "Propiedades"
    Private _CurrentBookisCRMList As Boolean
    ''' <summary>
    ''' Indica sí el libro actual esta configurado como lista
    ''' </summary>
    ''' <returns>Verdadero / Falso</returns>
    Public ReadOnly Property CurrentBookisCRMList() As Boolean
        Get
            Return _CurrentBookisCRMList
        End Get
    End Property


    Private _CurrentBook As CLS_BookInfo
    ''' <summary>
    ''' Bloque Actual - Libre
    ''' </summary>
    Public Property CurrentBook() As CLS_BookInfo
        Get
            Return _CurrentBook
        End Get
        Set(value As CLS_BookInfo)
            _CurrentBook = value
        End Set
    End Property
    Private _isCRMInstalled As Boolean
    ''' <summary>
    ''' Indica sí el Modulo de CRM existe dentro del sistema.
    ''' </summary>
    Public ReadOnly Property isCRMInstalled() As Boolean
        Get
            Return _isCRMInstalled
        End Get
    End Property

    Private _MasterDocument As CLS_Book_Document
    ''' <summary>
    ''' Define si el documento es un objeto de Master
    ''' </summary>
    Public Property MasterDocument() As CLS_Book_Document
        Get
            Return _MasterDocument
        End Get
        Set(value As CLS_Book_Document)
            _MasterDocument = value
        End Set
    End Property

    Private _dtFieldsInfo As DataTable
    ''' <summary>
    ''' Tabla de Información de los campos del Bloque
    ''' </summary>
    Public ReadOnly Property dtFieldsInfo() As DataTable
        Get
            Return _dtFieldsInfo
        End Get
    End Property

    Private _ParentBook As CLS_BookInfo
#End Region
#Region "Metodos"


    Private Sub init()

        Try
            'Validar sí el modulo CRM existe
            _isCRMInstalled = IsCRMDefined()
            ' Without the CRM module no further lookups run, and CurrentBookisCRMList stays False.
            If Not _isCRMInstalled Then Return
            'Validar la lista
            If _CurrentBook IsNot Nothing AndAlso _CurrentBook.Id > 0 Then
                _CurrentBookisCRMList = isCRMList(_CurrentBook.Id)
                If Not _CurrentBookisCRMList Then Return

                'Obtener el Bloque Master de la lista
                _ParentBook = GetMasterBook(_CurrentBook.Id)



                ' The master document and the field table are set together. dtFieldsInfo is
                ' therefore filled only when _ParentBook is not Nothing, and FieldisinParentBook
                ' relies on this when it reads _ParentBook.Name.
                If _ParentBook IsNot Nothing AndAlso _ParentBook.Id > 0 Then
                    _MasterDocument = New CLS_Book_Document(_ParentBook)
                    _dtFieldsInfo = CLS_CRM_LISTMASTERFIELDS.GetFieldsInfo(_CurrentBook.Id)
                Else
                    Console.WriteLine("El bloque Maestro no esta configurado, no realizara los setting de Master")
                End If
            End If
        Catch ex As Exception
            Console.WriteLine("Error al instanciar clase CRM. " & ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Validar sí el sistema cuenta con el modulo de CRM
    ''' </summary>
    ''' <returns>Verdadero / Falso</returns>
    Private Function IsCRMDefined() As Boolean
        ' Looks for an internal book named "CRM". Any failure is logged and rethrown. With no
        ' match the function ends without Return and yields False.
        Try
            Dim Book As New CLS_BookInfo
            With Book
                .Name = "CRM"
                .IsInternalBook = True
            End With

            Dim info As System.Collections.Generic.List(Of CLS_BookInfo) = New eBOOK.DataLayer.CLS_Conf_Bloq().SimpleHelp_FindBy(Book)
            If info IsNot Nothing AndAlso info.Count > 0 Then Return True

        Catch ex As Exception
            Dim sMsg As String = String.Format("Error al validar el modulo de CRM en el proyecto. Msg-{0}", ex.Message)
            Console.WriteLine(sMsg)
            Throw New Exception(sMsg)
        End Try
    End Function

    ''' <summary>
    ''' Validar si el bloque actual es de tipo lista
    ''' </summary>
    Private Function isCRMList(listid As Integer) As Boolean
        ' On an exception the error is logged and the function yields the default False, so a
        ' failed lookup reads as not a list.
        Try
            Return CLS_CRM_LISTCATALOG.isCRMList(listid)
        Catch ex As Exception
            Console.WriteLine("Error en la funcion isCRMList. Descripción: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Obtener el Bloque Master
    ''' </summary>
    Public Function GetMasterBook(listid As Integer) As CLS_BookInfo

        Dim BookId As Integer
        Dim _MasterBook As CLS_BookInfo = Nothing
        Try
            ' A master id of 0 or less means no master is configured, and Nothing is returned.
            BookId = CLS_CRM_LISTCATALOG.GetCRMMasterBookId(listid)
            If BookId > 0 Then
                _MasterBook = New CLS_Conf_Bloq().GetBook(BookId)
            End If

        Catch ex As Exception
            Dim sMsg As String = String.Format("Error al obtener libro maestro de la lista. Msg-{0}", ex.Message)
            Console.WriteLine(sMsg)
            Throw New Exception(sMsg)
        End Try

        Return _MasterBook
    End Function
    ''' <summary>
    ''' Establecer el numero de documento del registro Padre 
    ''' </summary>
    Public Sub setNumDocto(ByVal DocumentNumber As Integer)
        ' Does nothing unless the current book is a CRM list with a master document. Errors are
        ' logged, not raised.
        Try
            If _CurrentBookisCRMList Then
                If _MasterDocument IsNot Nothing Then
                    _MasterDocument.SetNumDocto(DocumentNumber)
                End If
            End If
        Catch ex As Exception
            Console.WriteLine("Error al establecer la propiedad Número de documento. Descripción: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Validar si el campo existe en la tabla de listmaster
    ''' </summary>
    Public Function FieldisinParentBook(ByVal FieldName As String) As Boolean
        Try
            ' Empty or blank names, system fields and a missing or empty field table all yield
            ' False, as does any exception.
            If FieldName IsNot Nothing AndAlso FieldName.Trim <> String.Empty Then
                If Not isSystemFields(FieldName) Then
                    If dtFieldsInfo IsNot Nothing AndAlso dtFieldsInfo.Rows.Count > 0 Then
                        ' Single quotes are doubled for the DataTable filter, so a field named
                        ' O'Name is searched as 'O''Name'.
                        Dim ListFields As DataRow() = dtFieldsInfo.Select("FieldName = '" & FieldName.Replace("'", "''") & "'", String.Empty, DataViewRowState.CurrentRows)

                        If ListFields.Length > 0 Then
                            ' Only the first matching row is checked. Book names are compared
                            ' trimmed and case-insensitively, so " Clients " matches "CLIENTS".
                            If ListFields(0)("BookName").ToString.Trim.ToUpper = _ParentBook.Name.Trim.ToUpper Then
                                Return True
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Console.WriteLine("Error al determinar si el Campo proviene del Bloque Padre. Msg-" & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Validar Si el campo es un campo Reservado para el sistema
    ''' </summary>
    Private Function isSystemFields(ByVal FieldName As String) As Boolean

        ' The comparison is case-insensitive, so "numdocto" or "udf1" also count as system fields
        ' and are never matched against the master book.
        Dim lstSystemFields As String() = {"ID", "NumDocto", "NumPage", "Created", "Updated", "UDF1"}

        ' i runs from 1, so the array is read at i - 1 to cover indexes 0 through Length - 1.
        For i = 1 To lstSystemFields.Length
            If UCase(FieldName) = UCase(lstSystemFields(i - 1)) Then Return True
        Next
        Return False

    End Function

#End Region

End Class
End Namespace
