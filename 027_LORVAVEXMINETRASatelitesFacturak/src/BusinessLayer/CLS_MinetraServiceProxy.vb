' Wraps two service clients, MinetraToolService and MinetraMxToolService, and probes them in that
' order through their HelloWorld call. Both methods try the first client before the second. Errors
' from either client are swallowed, so callers get an empty string or Ninguno instead of an
' exception.
Imports System
Imports System.ServiceModel
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.MinetraToolService
Namespace BusinessLayer
Public Class CLS_MinetraServiceProxy

    Dim _ActiveService As eActiveService

    Public Enum eActiveService
        Ninguno = 0
        Minetra_Com_Mx = 1
        Minetra_Mx = 2

    End Enum

    Public Property ActiveService() As eActiveService
        Get
            Return _ActiveService
        End Get
        Set(ByVal value As eActiveService)
            _ActiveService = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the first client's reply as soon as its call completes, even if the reply is empty.
    ''' The second client is tried only when the first throws, and String.Empty is returned when
    ''' both throw.
    ''' </summary>
    Public Function HelloWorld() As String

        Dim strResult As String = String.Empty

        Try

            Using minetraToolService As New MinetraToolService.Service1
                Dim dataResult As String = minetraToolService.HelloWorld
                strResult = dataResult
                Return strResult
            End Using
        Catch ex As Exception

        End Try

        Try

            Using minetraToolService As New MinetraMxToolService.Service1
                strResult = minetraToolService.HelloWorld
            End Using
        Catch ex As Exception

        End Try

        Return strResult

    End Function

    ''' <summary>
    ''' Sets ActiveService to whichever client first gives a non-empty reply. If neither does,
    ''' execution reaches the end without a Return, so the enum default 0, Ninguno, is returned and
    ''' ActiveService is left unchanged.
    ''' </summary>
    Public Function MinetraToolServiceActive() As eActiveService


        Try

            Using minetraToolService As New MinetraToolService.Service1
                If Not String.IsNullOrEmpty(minetraToolService.HelloWorld) Then
                    ActiveService = eActiveService.Minetra_Com_Mx
                    Return ActiveService
                End If
            End Using
        Catch ex As Exception

        End Try

        Try

            Using minetraToolService As New MinetraMxToolService.Service1
                If Not String.IsNullOrEmpty(minetraToolService.HelloWorld) Then
                    ActiveService = eActiveService.Minetra_Mx
                    Return ActiveService
                End If
            End Using
        Catch ex As Exception

        End Try

    End Function

End Class
End Namespace
