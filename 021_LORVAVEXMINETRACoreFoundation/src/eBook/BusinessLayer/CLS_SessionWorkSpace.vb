' Maps a data-layer workspace record, whose fields include a report id, SQL text, prompts and user
' initials, to plain properties and back. Constructors load a record by id or take an existing
' one, and Setsession copies its fields in. Save copies the properties back into the held record,
' creating one when none is held, then inserts or updates it. The shared FindBy turns a partly
' filled instance into a data-layer filter and wraps each match. Errors are printed to the console
' and rethrown as a plain Exception carrying only the message.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace eBook.BusinessLayer

    Public Class CLS_SessionWorkSpace
        ''' <summary>
        ''' The record the properties came from and that Save writes into; Nothing after the
        ''' parameterless constructor until Save runs.
        ''' </summary>
        Private _Session As CLS_SessWorkSpace
        Public Property Id As Integer
        Public Property ReportId As Integer
        ''' <summary>
        ''' Text properties start as String.Empty so FindBy can call Trim and ToUpper on them and
        ''' treat an unchanged value as no filter.
        ''' </summary>
        Public Property UserInitials As String = String.Empty
        Public Property Chain As String = String.Empty
        Public Property SqlStatement As String = String.Empty
        Public Property ActualPrompts As String = String.Empty
        Public Property FilterSelection As String = String.Empty
        Public Property AditionalInfo1 As String = String.Empty
        Public Property AditionalInfo2 As String = String.Empty
        Public Property AditionalInfo3 As String = String.Empty

        ''' <summary>
        ''' Leaves the instance unbound; Save will then create a new record and insert it while Id
        ''' is 0.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Sub New(ByVal Id As Integer)
            Setsession(New CLS_SessWorkSpace(Id))
        End Sub

        Public Sub New(ByVal Session As CLS_SessWorkSpace)
            Setsession(Session)
        End Sub


        ''' <summary>
        ''' Copies every stored field into the matching property. A Nothing record raises an error,
        ''' which the catch rethrows as a new Exception starting "Error setting Session:", so
        ''' callers lose the original exception type.
        ''' </summary>
        Private Sub Setsession(ByVal wsSession As CLS_SessWorkSpace)

            Try
                If wsSession IsNot Nothing Then
                    With Me
                        _Session = wsSession
                        With _Session
                            ActualPrompts = .Actual_Prompts
                            AditionalInfo1 = .Aditional_Info1
                            AditionalInfo2 = .Aditional_Info2
                            AditionalInfo3 = .Aditional_Info3
                            Chain = .Chain
                            FilterSelection = .Filter_Selection
                            Id = .Id
                            ReportId = .WsReport_Id
                            SqlStatement = .SqlStatement
                            UserInitials = .User_Ini
                        End With
                    End With
                Else
                    Throw New Exception("Can't assign sesion info is nothing")
                End If
            Catch ex As Exception
                Dim s = "Error setting Session: " + ex.Message
                Console.WriteLine(s)
                Throw New Exception(s)
            End Try

        End Sub

        ''' <summary>
        ''' Returns what the data layer's Insert or Update returns; after an insert Id holds that
        ''' value, so a second Save updates the same record instead of inserting again.
        ''' </summary>
        Public Function Save() As Integer

            Dim nok As Integer

            Try

                If _Session Is Nothing Then
                    Me._Session = New CLS_SessWorkSpace
                End If

                With _Session
                    .Actual_Prompts = ActualPrompts
                    .Aditional_Info1 = AditionalInfo1
                    .Aditional_Info2 = AditionalInfo2
                    .Aditional_Info3 = AditionalInfo3
                    .Chain = Chain
                    .Filter_Selection = FilterSelection
                    .Id = Id
                    .SqlStatement = SqlStatement
                    .User_Ini = UserInitials
                    .WsReport_Id = ReportId
                    ' Id 0 means a new record, so it is inserted and takes the new Id that the
                    ' insert returns. Any other Id updates the existing record. The data layer's
                    ' result is returned.
                    If Id = 0 Then
                        nok = .Insert()
                        Id = nok
                    Else
                        nok = .Update()
                    End If
                End With
            Catch ex As Exception
                Dim s = "Error saving session: " + ex.Message
                Console.WriteLine(s)
                Throw New Exception(s)
            End Try

            Return nok

        End Function
        Public Shared Function FindBy(ByVal Session As CLS_SessionWorkSpace) As List(Of CLS_SessionWorkSpace)

            Dim outList As List(Of CLS_SessionWorkSpace) = Nothing

            Try

                If Session Is Nothing Then
                    Throw New Exception("Error FindBy Filter Session is nothing")
                End If

                Dim found As List(Of CLS_SessWorkSpace)
                ' A fresh instance supplies the defaults; only properties that differ from them
                ' after trimming, ignoring case, go into the filter. For example, ReportId 5 and
                ' UserInitials " ab " give WsReport_Id 5 and User_Ini "ab", while whitespace-only
                ' text counts as unset.
                Dim filter = New CLS_SessionWorkSpace
                Dim myfilter = New CLS_SessWorkSpace

                With Session
                    If .ActualPrompts.Trim.ToUpper <> filter.ActualPrompts.Trim.ToUpper Then
                        myfilter.Actual_Prompts = .ActualPrompts.Trim
                    End If
                    If .AditionalInfo1.Trim.ToUpper <> filter.AditionalInfo1.Trim.ToUpper Then
                        myfilter.Aditional_Info1 = .AditionalInfo1.Trim
                    End If
                    If .AditionalInfo2.Trim.ToUpper <> filter.AditionalInfo2.Trim.ToUpper Then
                        myfilter.Aditional_Info2 = .AditionalInfo2.Trim
                    End If
                    If .AditionalInfo3.Trim.ToUpper <> filter.AditionalInfo3.Trim.ToUpper Then
                        myfilter.Aditional_Info3 = .AditionalInfo3.Trim
                    End If
                    If .Chain.Trim.ToUpper <> filter.Chain.Trim.ToUpper Then
                        myfilter.Chain = .Chain.Trim
                    End If
                    If .FilterSelection.Trim.ToUpper <> filter.FilterSelection.Trim.ToUpper Then
                        myfilter.Filter_Selection = .FilterSelection.Trim
                    End If
                    ' Id and ReportId are compared with 0, so a search for 0 can't be expressed.
                    If .Id <> filter.Id Then
                        myfilter.Id = .Id
                    End If
                    If .ReportId <> filter.ReportId Then
                        myfilter.WsReport_Id = .ReportId
                    End If
                    If .SqlStatement.Trim.ToUpper <> filter.SqlStatement.Trim.ToUpper Then
                        myfilter.SqlStatement = .SqlStatement.Trim
                    End If
                    If .UserInitials.Trim.ToUpper <> filter.UserInitials.Trim.ToUpper Then
                        myfilter.User_Ini = .UserInitials.Trim
                    End If
                End With

                found = CLS_SessWorkSpace.FindBy(myfilter)

                ' No matches leave the result Nothing rather than an empty list, so callers must
                ' check for it; Nothing entries from the data layer are skipped.
                If found IsNot Nothing AndAlso found.Count > 0 Then
                    outList = New List(Of CLS_SessionWorkSpace)
                    For Each fnd In found
                        If fnd IsNot Nothing Then
                            outList.Add(New CLS_SessionWorkSpace(fnd))
                        End If
                    Next
                End If
            Catch ex As Exception
                Dim s = "Error FindBy Session " + ex.Message
                Console.WriteLine(s)
                Throw New Exception(s)
            End Try

            Return outList

        End Function

    End Class


End Namespace
