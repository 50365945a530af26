Namespace My.Resources

    ''' <summary>
    ''' The installer's menu and ribbon icons (blank placeholders) and the script of the SQL function that the
    ''' document queries use.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("LORVAVEX.MINETRA.Satelites.ValidaNET.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property Company() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Company", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Configuration_Wizard() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Configuration_Wizard", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Download_certificates() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Download_certificates", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Print_Formats() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Print_Formats", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Suppliers() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Suppliers", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Verification() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Verification", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Window_Configuration() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Window_Configuration", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property document_import() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("document_import", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property email_templates() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("email_templates", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property folder_documents() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("folder_documents", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property validanet_02() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("validanet_02", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property fGetNumericValueString() As String
            Get
                Return ResourceManager.GetString("fGetNumericValueString", Culture)
            End Get
        End Property

    End Module

End Namespace
