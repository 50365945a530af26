' Groups the business layer's enumerations for control source, section and complementary template
' control types, each with explicit integer values.
Namespace eBook.BusinessLayer
#Region " Standard Module Mod_Enums "
    Public Module Mod_Enums

        Public Enum eControlSourceTypes
            ''' <summary>
            ''' Being 0, None is the value an unassigned eControlSourceTypes variable holds.
            ''' </summary>
            None = 0
            Report = 1
            Book = 2
            View = 3
        End Enum

        Public Enum eSectionType
            Header = 0
            Detail = 1
        End Enum

        Public Enum eTemplateComplementaryControlTypes
            DataGrid = 0
            Label = 1
        End Enum


    End Module
#End Region
End Namespace
