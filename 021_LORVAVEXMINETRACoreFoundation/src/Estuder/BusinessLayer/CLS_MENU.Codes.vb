Namespace Estuder.BusinessLayer
    ''' <summary>
    ''' Menu entries known by a code (Claves00): a program that installs its menu names each entry,
    ''' so installing again finds the entry and does not add it twice.
    ''' </summary>
    Partial Public Class CLS_MENU
        ''' <summary>The entry with that code, or 0.</summary>
        Private Function IdOfCode(ByVal Code As String) As Integer
            Dim Found As List(Of EntityObjects.CLS_MenuInfo) = FindBy(New EntityObjects.CLS_MenuInfo With {.Code = Code})
            Return If(Found IsNot Nothing AndAlso Found.Count > 0, Found(0).Id, 0)
        End Function

        ''' <summary>A menu entry with no option (inactive, like the overload without a code); the existing one when the code is taken.</summary>
        Public Function CreateMenuItem(ByVal Code As String, ByVal ParentId As Integer, ByVal Caption As String, ByVal Description As String, ByVal ProgramCode As String) As Integer
            Dim Existing As Integer = IdOfCode(Code)
            If Existing > 0 Then Return Existing
            Return CreateMenuItem(New EntityObjects.CLS_MenuInfo With {
                .Code = Code, .IsActive = False, .ParentId = ParentId, .OptionName = Caption, .Description = Description,
                .SystemId = 1, .ProgramCode = ProgramCode}, Nothing)
        End Function

        ''' <summary>
        ''' A menu entry that runs a program (its path and parameters kept as given, as in the
        ''' overload without a code); the existing one when the code is taken, 0 when the option
        ''' type is unknown.
        ''' </summary>
        Public Function CreateMenuOption(ByVal Code As String, ByVal ParentId As Integer, ByVal Caption As String, ByVal Description As String, ByVal OptionType As String, ByVal AssemblyPath As String, ByVal Parameters As String, ByVal Icon() As Byte, ByVal UrlDocumentacion As String, ByVal ProgramCode As String) As Integer
            Dim Existing As Integer = IdOfCode(Code)
            If Existing > 0 Then Return Existing
            If String.IsNullOrEmpty(OptionType) Then Return 0
            Dim Types As List(Of EntityObjects.CLS_OptionTypeInfo) = New CLS_OptionType().FindBy(New EntityObjects.CLS_OptionTypeInfo With {.OptionType = OptionType})
            If Types Is Nothing OrElse Types.Count = 0 Then Return 0
            Return CreateMenuItem(New EntityObjects.CLS_MenuInfo With {
                                      .Code = Code, .IsActive = True, .ParentId = ParentId, .OptionName = Caption, .Description = Description,
                                      .SystemId = 1, .ProgramCode = ProgramCode},
                                  New EntityObjects.CLS_MenuOptionInfo With {
                                      .FileFullPath = AssemblyPath, .Parameters = Parameters, .ItemType = Types(0).Id,
                                      .ProgramCode = ProgramCode, .Icon = Icon, .UrlDocumentation = UrlDocumentacion})
        End Function

        ''' <summary>
        ''' A menu entry that opens an element by its Id (as in the overload without a code); the
        ''' existing one when the code is taken, 0 when the option type is unknown.
        ''' </summary>
        Public Function CreateMenuOption(ByVal Code As String, ByVal ParentId As Integer, ByVal Caption As String, ByVal Description As String, ByVal OptionType As String, ByVal OptionId As Integer, ByVal Icon() As Byte, ByVal UrlDocumentation As String, ByVal ProgramCode As String) As Integer
            Dim Existing As Integer = IdOfCode(Code)
            If Existing > 0 Then Return Existing
            Dim Id As Integer = CreateMenuOption(ParentId, Caption, Description, OptionType, OptionId, Icon, UrlDocumentation, ProgramCode)
            If Id > 0 Then
                Dim Entry As EntityObjects.CLS_MenuInfo = GetEntityObject(Id)
                Entry.Code = Code
                Save(Entry, Nothing)
            End If
            Return Id
        End Function
    End Class
End Namespace
