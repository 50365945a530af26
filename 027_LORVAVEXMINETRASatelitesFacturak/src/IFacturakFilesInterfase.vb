''' <summary>
''' Declares a file import contract: ProcessFacturas, readers for the header, details and CCE
''' sections, an Integer-returning GetInfoFromFile, and relocation of source and error files.
''' </summary>
Public Interface IFacturakFilesInterfase
    Sub ProcessFacturas()
    Function GetInfoFromFile(ByVal FileInfo As CLS_FileInfo) As Integer
    Sub GetInfoHeaderFromFile(ByVal FileInfo As CLS_FileInfo)
    Sub GetInfoDetailsFromFile(ByVal FileInfo As CLS_FileInfo)
    Sub GetInfoCCEFromFile(ByVal FileInfo As CLS_FileInfo)
    Sub RelocateSourceFilesTo(ByVal FileInfo As CLS_FileInfo)
    Sub RelocateErrorFilesTo(ByVal FileInfo As CLS_FileInfo)
End Interface
