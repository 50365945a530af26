' Keeps CLS_PERMISOS objects in an untyped ArrayList and exposes them through ICollection plus
' list-style add, remove and index lookup. The shared builders read every subsystem row from
' CLS_SISTEMA.GetAllSistemas_ and add one permission set per subsystem, for a position or a user,
' in the table's row order. Each set carries its subsystem id in Sistema, which GetIndexByID_
' matches to find a subsystem's entry.
Namespace Classes
Public Class CLS_PERMISOS_COLLECTION : Implements ICollection
    ''' <summary>
    ''' Elements are stored as Object; the indexer and GetIndexByID_ convert them back to
    ''' CLS_PERMISOS.
    ''' </summary>
    Private arr As ArrayList = New ArrayList

#Region "Propiedades"
    Default Public Property Permiso(ByVal index As Integer) As CLS_PERMISOS
        Get
            Return arr(index)
        End Get
        Set(ByVal Value As CLS_PERMISOS)
            arr(index) = Value
        End Set
    End Property
#End Region

#Region "Metodos ICOLLECTION"

    Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            Return arr.Count
        End Get
    End Property

    ''' <summary>
    ''' No locking is done here; SyncRoot returns the collection itself for callers that lock on it.
    ''' </summary>
    Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            Return Me
        End Get
    End Property
#End Region

#Region "Metodos Generales"
    Public Sub Add(ByVal mPERMISOS As CLS_PERMISOS)
        arr.Add(mPERMISOS)
    End Sub
    ''' <summary>
    ''' CLS_PERMISOS does not override Equals, so Remove and IndexOf match the same object
    ''' reference, not an equal set of flags.
    ''' </summary>
    Public Sub Remove(ByVal mPERMISOS As CLS_PERMISOS)
        arr.Remove(mPERMISOS)
    End Sub
    Public Sub RemoveAt(ByVal index As Integer)
        arr.RemoveAt(index)
    End Sub
    Public Sub Clear()
        arr.Clear()
    End Sub
    Public Function IndexOf(ByVal mPERMISOS As CLS_PERMISOS) As Integer
        Return arr.IndexOf(mPERMISOS)
    End Function

    ''' <summary>
    ''' Writes elements from index onward without checking room; a target array that is too short
    ''' makes SetValue throw after the earlier elements are already written.
    ''' </summary>
    Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
        Dim o As Object
        For Each o In arr
            array.SetValue(o, index)
            index += 1
        Next
    End Sub

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.ICollection.GetEnumerator
        Return arr.GetEnumerator
    End Function

    Public Function GetIndexByID_(ByVal nID As Integer) As Integer
        Dim index As Integer = -1
        ' If the comparison throws, the empty Catch lets the function end and return the Integer
        ' default 0.
        Try
            For i As Integer = 0 To arr.Count - 1
                ' Compares the text Sistema with an Integer through implicit conversion; the first
                ' match wins, and -1 is returned when none matches.
                If CType(arr(i), CLS_PERMISOS).Sistema = nID Then
                    index = i

                    Return index
                End If
            Next
            Return index
        Catch
        End Try
    End Function
#End Region

#Region "sHARED"
    Public Shared Function GetPuestoPermisosCollection_(ByVal nIdPuesto As Integer) As CLS_PERMISOS_COLLECTION
        Try
            Dim t As DataTable
            Dim mPermisos As CLS_PERMISOS_COLLECTION = New CLS_PERMISOS_COLLECTION

            t = CLS_SISTEMA.GetAllSistemas_()

            If t IsNot Nothing Then

                For Each dr As DataRow In t.Rows
                    ' dr("SISTEMAID") is converted implicitly to the Integer parameter; a position
                    ' with no rows still gets an all-False set for that subsystem.
                    Dim Permiso As CLS_PERMISOS = CLS_PERMISOS.GetPermisosByPuestoAndSystem_(dr("SISTEMAID"), nIdPuesto)
                    mPermisos.Add(Permiso)
                Next

            End If

            ' Any error is rethrown, so the caller never gets a partial collection.
            Return mPermisos

        Catch
            Throw
        End Try
    End Function
    Public Shared Function GetUserPermisosCollection_(ByVal nIdUser As Integer) As CLS_PERMISOS_COLLECTION
        Try
            Dim t As DataTable = CLS_SISTEMA.GetAllSistemas_()
            Dim mPermisos As CLS_PERMISOS_COLLECTION = New CLS_PERMISOS_COLLECTION

            If t IsNot Nothing Then

                For Each dr As DataRow In t.Rows
                    ' Same shape as the position builder, reading the user's rows for each
                    ' subsystem instead.
                    Dim Permiso As CLS_PERMISOS = CLS_PERMISOS.GetPermisosByUserAndSystem_(dr("SISTEMAID"), nIdUser)
                    mPermisos.Add(Permiso)
                Next

            End If

            Return mPermisos

        Catch
            Throw
        End Try
    End Function
#End Region

End Class
End Namespace
