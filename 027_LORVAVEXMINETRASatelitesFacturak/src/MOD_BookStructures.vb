Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

''' <summary>
''' The structures of the books whose business classes the first commit lacks: one header text field
''' per column that their entities' column-name classes (or their data classes) name.
''' </summary>
Friend Module MOD_BookStructures
    Public Const TemplateVersion As String = "1.0.0.0"

    ''' <summary>The columns named by the string constants of a column-name class, the document's number aside.</summary>
    Friend Function FromFieldNames(ByVal AssemblyName As String, ByVal BookName As String, ByVal Description As String, ByVal FieldNames As Type) As CLS_BookStructure
        Dim Names As String() = FieldNames.GetFields().Where(Function(f) f.IsLiteral AndAlso f.FieldType Is GetType(String)).
            Select(Function(f) CStr(f.GetValue(Nothing))).Where(Function(n) Not String.Equals(n, "NUM_DOC", StringComparison.OrdinalIgnoreCase)).ToArray()
        Return FromFields(AssemblyName, BookName, Description, Names)
    End Function

    Friend Function FromFields(ByVal AssemblyName As String, ByVal BookName As String, ByVal Description As String, ByVal ParamArray Names As String()) As CLS_BookStructure
        Return DefaultBookStructure.Build(AssemblyName, BookName, Description, TemplateVersion, BookName,
                                          Names.Select(Function(n) (n, n, CLS_Template_Fields.TYPE_String, 250, False)).ToArray())
    End Function
End Module
