' Wraps a data-layer field-note record (DataLayer.CLS_NOTAS_CAMPO) and maps its columns to
' properties. Mostrar loads one record by id into the private fields. Save writes the properties
' back, updating when Id is positive and inserting otherwise. The shared FindBy turns a partly
' filled instance into a search filter and converts the matches. All three catch exceptions and
' write them to the console instead of rethrowing, so callers see default results.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook

Namespace eBook.BusinessLayer
Public Class CLS_FIELDNOTES
    ''' <summary>
    ''' Holds the data-layer record last used; Mostrar and Save each replace it with a new instance
    ''' before reading or writing.
    ''' </summary>
    Dim fr As DataLayer.CLS_NOTAS_CAMPO
    Private _Id As Integer
    Private _BookId As Integer
    Private _NumDoc As Integer
    Private _FieldName As String = String.Empty
    Private _SectionType As String = String.Empty
    Private _DetailRow As Integer
    Private _Note As String = String.Empty

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Loads through Mostrar; when no record is found, every property keeps its default of 0 or an
    ''' empty string.
    ''' </summary>
    Public Sub New(ByVal Id As Integer)
        Me.Mostrar(Id)
    End Sub

    Public Property Id() As Integer
        Get
            Return Me._Id
        End Get
        Set(ByVal value As Integer)
            Me._Id = value
        End Set
    End Property

    Public Property BookId() As Integer
        Get
            Return Me._BookId
        End Get
        Set(ByVal value As Integer)
            Me._BookId = value
        End Set
    End Property

    Public Property NumDoc() As Integer
        Get
            Return Me._NumDoc
        End Get
        Set(ByVal value As Integer)
            Me._NumDoc = value
        End Set
    End Property     

    Public Property FieldName() As String
        Get
            Return Me._FieldName
        End Get
        Set(ByVal value As String)
            Me._FieldName = value
        End Set
    End Property

    Public Property SectionType() As String
        Get
            Return Me._SectionType
        End Get
        Set(ByVal value As String)
            Me._SectionType = value
        End Set
    End Property

    Public Property DetailRow() As Integer
        Get
            Return Me._DetailRow
        End Get
        Set(ByVal value As Integer)
            Me._DetailRow = value
        End Set
    End Property

    Public Property Note() As String
        Get
            Return Me._Note
        End Get
        Set(ByVal value As String)
            Me._Note = value
        End Set
    End Property

    ''' <summary>
    ''' Fields are copied only when the loaded record reports Id &gt; 0. Otherwise a not-found
    ''' message goes to the console. Exceptions are logged and not rethrown, so the object stays at
    ''' its defaults.
    ''' </summary>
    Private Sub Mostrar(ByVal noteId As Integer)
        Try            
            fr = New DataLayer.CLS_NOTAS_CAMPO(noteId)
            If (fr.Id > 0) Then
                With fr
                    Me._Id = .Id
                    Me._BookId = .Cve_Bloq
                    Me._NumDoc = .Num_Doc
                    Me._FieldName = .Campo
                    Me._SectionType = .Tipo_Sec
                    Me._DetailRow = .Renglon
                    Me._Note = .Nota
                End With
            Else
                Console.Write("Registro no encontrado.")
            End If
        Catch ex As Exception
            Console.WriteLine("ERROR: " & ex.TargetSite.Name & "-" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns whatever Update or Insert returns; after a caught exception the function ends
    ''' without a Return, so it yields 0.
    ''' </summary>
    Public Function Save() As Integer
        Try
            ' A positive Id loads the existing record to be updated; an Id of 0 or below starts a
            ' fresh record to be inserted.
            If (Me._Id > 0) Then
                Me.fr = New DataLayer.CLS_NOTAS_CAMPO(Me._Id)
            Else
                Me.fr = New DataLayer.CLS_NOTAS_CAMPO
            End If

            With fr

                .Campo = Me._FieldName
                .Cve_Bloq = Me._BookId
                .Nota = Me._Note
                .Num_Doc = Me._NumDoc
                .Renglon = Me._DetailRow
                .Tipo_Sec = Me._SectionType

                ' _Id is not changed after Insert, so calling Save again on the same object takes
                ' the insert branch again.
                If (Me._Id > 0) Then
                    Return .Update
                Else
                    Return .Insert
                End If
            End With
        Catch ex As Exception
            Console.WriteLine("ERROR: " & ex.Message)
        End Try
    End Function

    Public Shared Function FindBy(Note As CLS_FIELDNOTES) As CLS_FIELDNOTES()
        Dim _notas As DataLayer.CLS_NOTAS_CAMPO()
        Dim _nota As DataLayer.CLS_NOTAS_CAMPO
        Dim _notaDefault As CLS_FIELDNOTES
        Dim _sw As Integer
        Dim _array() As CLS_FIELDNOTES = Nothing

        Try
            If Not Note Is Nothing Then

                ' A fresh instance supplies the defaults of 0 and String.Empty. Only properties
                ' that differ from them go into the filter: a Note with just BookId = 7 sets only
                ' Cve_Bloq. A property cannot therefore be searched for the value 0 or an empty
                ' string.
                _notaDefault = New CLS_FIELDNOTES
                _nota = New DataLayer.CLS_NOTAS_CAMPO

                If Note.BookId <> _notaDefault.BookId Then _nota.Cve_Bloq = Note.BookId
                If Note.DetailRow <> _notaDefault.DetailRow Then _nota.Renglon = Note.DetailRow
                If Note.FieldName <> _notaDefault.FieldName Then _nota.Campo = Note.FieldName
                If Note.Id <> _notaDefault.Id Then _nota.Id = Note.Id
                If Note.Note <> _notaDefault.Note Then _nota.Nota = Note.Note
                If Note.NumDoc <> _notaDefault.NumDoc Then _nota.Num_Doc = Note.NumDoc
                If Note.SectionType <> _notaDefault.SectionType Then _nota.Tipo_Sec = Note.SectionType

                _notas = DataLayer.CLS_NOTAS_CAMPO.findBy(_nota)

                ' When the data layer returns Nothing, _array stays Nothing; otherwise the result
                ' is a possibly empty array.
                If (Not _notas Is Nothing) Then
                    _array = New CLS_FIELDNOTES() {}

                    For _sw = 0 To _notas.Length - 1
                        If (Not _notas(_sw) Is Nothing) Then
                            ' The array grows by one only for each non-null entry, so three
                            ' matches with one null entry give a result of length 2.
                            ReDim Preserve _array(_array.Length)
                            _array(_array.Length - 1) = New CLS_FIELDNOTES()
                            With _array(_array.Length - 1)
                                .Id = _notas(_sw).Id
                                .BookId = _notas(_sw).Cve_Bloq
                                .DetailRow = _notas(_sw).Renglon
                                .FieldName = _notas(_sw).Campo
                                .Note = _notas(_sw).Nota
                                .NumDoc = _notas(_sw).Num_Doc
                                .SectionType = _notas(_sw).Tipo_Sec
                            End With
                        End If
                    Next
                End If
                ' Reached only for a non-null Note; a Nothing argument or a caught exception makes
                ' the function return Nothing.
                Return _array
            End If
        Catch ex As Exception
            Console.WriteLine("ERROR: " & ex.TargetSite.Name & "-" & ex.Message)
        End Try
    End Function
   
End Class
End Namespace
