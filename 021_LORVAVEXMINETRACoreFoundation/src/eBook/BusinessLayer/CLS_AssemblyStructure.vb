Imports System.Drawing
Imports LORVAVEX.EVRERA.Data.GeneralTables
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBook.BusinessLayer

    ''' <summary>
    ''' Base of a satellite's installer: the satellite names itself and lists its books; the base
    ''' creates or brings up to date each of those books in the system database.
    ''' </summary>
    Public MustInherit Class CLS_AssemblyStructure

        Public Delegate Sub ProgressPercentEventHandler(ByVal Percent As Integer)
        Public Event ProgressPercent As ProgressPercentEventHandler

        Public Property ProgressTable As ProgressTableDataTable

        Public MustOverride Function GetAssemblyName() As String
        Public MustOverride Function GetDefaultBookStruct() As List(Of CLS_BookStructure)

        Public Overridable Function GetAssemblyDescription() As String
            Return String.Empty
        End Function

        Public Overridable Function GetAssemblyIcon() As Image
            Return Nothing
        End Function

        Public Overridable Function GetAssemblyUrl() As String
            Return String.Empty
        End Function

        ''' <summary>
        ''' Verifies every book of GetDefaultBookStruct, creating those that are missing; returns how
        ''' many were created.
        ''' </summary>
        Public Overridable Function ExecuteAssemblyBookStructure() As Integer
            Dim books As List(Of CLS_BookStructure) = GetDefaultBookStruct()
            Dim created As Integer = 0
            If books Is Nothing OrElse books.Count = 0 Then Return 0
            Dim bookBAL As New CLS_Book()
            For i As Integer = 0 To books.Count - 1
                Dim bookCreated As Boolean = False
                If books(i) IsNot Nothing Then bookBAL.VerifyBookStruct(books(i), bookCreated)
                If bookCreated Then created += 1
                OnProgressPercent(CInt((i + 1) * 100 / books.Count))
            Next
            Return created
        End Function

        Protected Sub OnProgressPercent(ByVal Percent As Integer)
            RaiseEvent ProgressPercent(Percent)
        End Sub

    End Class

End Namespace
