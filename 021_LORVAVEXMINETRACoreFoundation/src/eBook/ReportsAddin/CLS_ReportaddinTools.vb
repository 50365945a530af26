Namespace eBOOK.ReportsAddin
    ''' <summary>Tools of the report add-in.</summary>
    Public Class CLS_ReportaddinTools
        ''' <summary>The kinds of a report question's filter, and the FieldType text of each.</summary>
        Public NotInheritable Class eFilterTypes
            Public Const [Date] As Integer = 1

            Public Shared Function GetStringByValue(ByVal Value As Integer) As String
                Select Case Value
                    Case [Date]
                        Return "FECHA"
                End Select
                Return String.Empty
            End Function
        End Class
    End Class
End Namespace
