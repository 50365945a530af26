' Compresses and decompresses data in the GZip format, either in memory (byte arrays, or strings
' as UTF-8) or as files on disk. The string methods call the byte methods, and the file methods
' stream straight from one file to another.
Imports System.IO
Imports System.IO.Compression
Imports System.Text

Namespace BusinessLayer
    Public Class CLS_GZip
        Public Shared Function CompressBytes(ByVal bytes As Byte()) As Byte()
            Using msi As New MemoryStream(bytes)
                Using mso As New MemoryStream
                    ' The GZipStream must be disposed before mso.ToArray, because disposing writes
                    ' the final block and footer. Reading the array inside this block would give
                    ' incomplete output.
                    Using gs As New GZipStream(mso, CompressionMode.Compress)
                        msi.CopyTo(gs)
                    End Using
                    Return mso.ToArray()
                End Using
            End Using
        End Function

        Public Shared Function DecompressBytes(ByVal bytes As Byte()) As Byte()
            Using msi As New MemoryStream(bytes)
                Using mso As New MemoryStream
                    ' The input must be a complete GZip stream; bad data makes the copy throw.
                    Using gs As New GZipStream(msi, CompressionMode.Decompress)
                        gs.CopyTo(mso)
                    End Using
                    Return mso.ToArray()
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Pair this with DecompressString, which decodes the decompressed bytes as UTF-8.
        ''' </summary>
        Public Shared Function CompressString(ByVal content As String) As Byte()
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(content)
            Return CompressBytes(bytes)
        End Function

        Public Shared Function DecompressString(ByVal bytes As Byte()) As String
            Return Encoding.UTF8.GetString(DecompressBytes(bytes))
        End Function

        ''' <summary>
        ''' Writes the compressed copy beside the source as name + ".gz", overwriting any existing
        ''' file of that name, and leaves the source in place.
        ''' </summary>
        Public Shared Sub CompressFile(ByVal file_to_compress As FileInfo)
            ' Get the stream of the source file. 
            Using originalFileStream As FileStream = file_to_compress.OpenRead()
                ' Create the compressed file.
                Using compressedFileStream As FileStream = File.Create(file_to_compress.FullName & ".gz")
                    ' Create the compression stream.
                    Using compressionStream As GZipStream = New GZipStream(compressedFileStream,
                        CompressionMode.Compress)
                        ' Copy the source file into the compression stream.
                        originalFileStream.CopyTo(compressionStream)
                    End Using
                End Using
            End Using
        End Sub

        Public Shared Sub DecompressFile(ByVal file_to_decompress As FileInfo)
            ' Get the stream of the source file. 
            Using originalFileStream As FileStream = file_to_decompress.OpenRead()
                ' Get the original file name without the compressed extension.
                Dim curr_file_original_name As String = file_to_decompress.FullName
                ' Drops only the last extension, whatever it is, so "data.csv.gz" becomes
                ' "data.csv". A file without an extension maps to its own path, which is already
                ' open for reading, so File.Create fails.
                Dim file_original_name As String = curr_file_original_name.Remove(curr_file_original_name.Length - file_to_decompress.Extension.Length)

                ' Create the decompressed file.
                Using decompressedFileStream As FileStream = File.Create(file_original_name)
                    ' Create the decompression stream.
                    Using decompressionStream As GZipStream = New GZipStream(originalFileStream,
                        CompressionMode.Decompress)
                        ' Copy the decompressed data into the destination file.
                        decompressionStream.CopyTo(decompressedFileStream)

                    End Using
                End Using
            End Using
        End Sub

    End Class

End Namespace
