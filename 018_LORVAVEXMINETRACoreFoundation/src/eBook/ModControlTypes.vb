Namespace eBook
    ''' <summary>
    ''' The kinds of template control (TipoCampo, compared upper-cased). CONTROL, LABEL, FOTO and
    ''' GRID are stored in eb_Propiedades_forma with Tipo 0, 1, 2 and 3.
    ''' </summary>
    Friend Module ModControlTypes
        Friend Const STR_CONTROL As String = "CONTROL"
        Friend Const STR_LABEL As String = "LABEL"
        Friend Const STR_FOTO As String = "FOTO"
        Friend Const STR_GRID As String = "GRID"
        Friend Const STR_TEXTBOX As String = "TEXTBOX"
        Friend Const STR_COTIZAR As String = "COTIZAR"
    End Module
End Namespace
