Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Namespace Global.LORVAVEX.Dian.Entities
    ''' <summary>The sections of a bank record, each described by the column that holds it.</summary>
    Public Enum Item_Section
        <Description("Id")> Id
    End Enum

    ''' <summary>The columns of the banks' book.</summary>
    Public NotInheritable Class Item_Bank
        Private Sub New()
        End Sub

        ''' <summary>The bank's name.</summary>
        Public Const NameBank As String = "Descripcion"
    End Class

    Public Module Item_SectionExtensions
        ''' <summary>The text of the value's Description attribute, or its name when it has none.</summary>
        <Extension()>
        Public Function GetDescription(ByVal Value As [Enum]) As String
            Dim Field = Value.GetType().GetField(Value.ToString())
            Dim Attribute = If(Field Is Nothing, Nothing, CType(System.Attribute.GetCustomAttribute(Field, GetType(DescriptionAttribute)), DescriptionAttribute))
            Return If(Attribute Is Nothing, Value.ToString(), Attribute.Description)
        End Function
    End Module
End Namespace
