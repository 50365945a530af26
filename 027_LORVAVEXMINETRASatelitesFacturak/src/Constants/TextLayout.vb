''' <summary>
''' Layouts of the text files; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public Enum TextLayout
    SingleString
End Enum
