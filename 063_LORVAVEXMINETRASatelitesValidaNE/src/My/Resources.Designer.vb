Namespace My.Resources

    ''' <summary>
    ''' The program's images (blank placeholders) and the script of the SQL function that the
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

        Friend ReadOnly Property Clientes() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Clientes", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Comprobantes2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Comprobantes2", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Consultas() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Consultas", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Consultas_Internas() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Consultas_Internas", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Facturak() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Facturak", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Facturak_LOGO() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Facturak_LOGO", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property MinetraLogo() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("MinetraLogo", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Recepcion() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Recepcion", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RecepcionXML() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RecepcionXML", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Satelites_UC() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Satelites_UC", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ValidaNET() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ValidaNET", Culture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property fGetNumericValueString() As String
            Get
                Return ResourceManager.GetString("fGetNumericValueString", Culture)
            End Get
        End Property

    End Module

End Namespace
