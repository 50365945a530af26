Namespace My.Resources

    ''' <summary>The assembly's texts, read from Resources.resx.</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("LORVAVEX.MINETRA.CoreFoundation.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo

        Private Function Text(ByVal Name As String) As String
            Return ResourceManager.GetString(Name, Culture)
        End Function

        Friend ReadOnly Property NotDefinedValue() As String
            Get
                Return Text("NotDefinedValue")
            End Get
        End Property

        Friend ReadOnly Property InvalidParamConnectionString() As String
            Get
                Return Text("InvalidParamConnectionString")
            End Get
        End Property

        Friend ReadOnly Property InvalidParamconfigInfo() As String
            Get
                Return Text("InvalidParamconfigInfo")
            End Get
        End Property

        Friend ReadOnly Property InvalidformatPngImage() As String
            Get
                Return Text("InvalidformatPngImage")
            End Get
        End Property

        Friend ReadOnly Property InvalidImageLogoFile() As String
            Get
                Return Text("InvalidImageLogoFile")
            End Get
        End Property

        Friend ReadOnly Property InvalidParamDragDrop() As String
            Get
                Return Text("InvalidParamDragDrop")
            End Get
        End Property

        Friend ReadOnly Property InvalidParamLogo() As String
            Get
                Return Text("InvalidParamLogo")
            End Get
        End Property
    End Module
End Namespace
