Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBook.BusinessLayer
    Partial Public Class CLS_Template_Fields
        ''' <summary>The field as its entity object (the inverse of building a field from a key field).</summary>
        Public Function GetField() As CLS_TemplateFieldInfo
            Return New CLS_TemplateFieldInfo With {
                .AutomaticSpecialFunction = AutomaticSpecialFunction, .BaseField = BaseField, .BindingField = BindingField,
                .BindingTable = BindingTable, .DefaultValue = DefaultValue, .Definitive = Definitive, .Description = Description,
                .Documentation = Documentation, .FieldName = FieldName, .FieldType = FieldType, .FilterField = FilterField,
                .HelpId = HelpId, .Hide = Hide, .Id = Id, .IsKeyField = isKeyField, .IsMandatory = isMandatory,
                .IsPassword = isPassword, .Length = Length, .PageIndex = PageIndex, .ParentField = ParentField,
                .PasswordTable = PasswordTable, .ReadOnly = Read_Only, .SectionType = SectionType, .SpecialFunction = SpecialFunction,
                .SpecialValidation = SpecialValidation, .TabIndex = TabIndex, .TemplateId = TemplateId, .Unique = Unique,
                .WebService = WebService, .Coord_X = Coord_X, .Coord_Y = Coord_Y, .Width = Width,
                .EnvironmentVariable = EnvironmentVariable, .DisplayFormat = DisplayFormat,
                .FunctionInParameters = FunctionInParameters, .FunctionOutParameters = FunctionOutParameters}
        End Function
    End Class
End Namespace
