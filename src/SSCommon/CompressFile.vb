Imports System.IO
Imports System.IO.Compression
Imports System.Net

Namespace Global.SSCommon

    Public Module CompressFile

        'The part of a URL after its last "/".
        Public Function GetFileName(ByVal path As String) As String
            ' InStrRev gives 0 when there is no "/", so Mid then starts at 1 and returns the whole
            ' string. For "a/b/c.zip" it gives 4 and returns "c.zip". Any trailing CR LF stays on
            ' the result.
            Return Mid(path, InStrRev(path, "/") + 1)
        End Function

        'The part of a URL up to and with its last "/", as a folder ending in "\".
        Public Function GetDirectoryName(ByVal path As String) As String
            ' Left takes everything up to and including the last "/", so
            ' "StaffSetup/StaffSetup.zip" becomes "StaffSetup\". A string with no "/" gives an
            ' empty result.
            Return Replace(Microsoft.VisualBasic.Left(path, InStrRev(path, "/")), "/", "\")
        End Function

        Public Function DownloadText(ByVal url As String, ByVal fileName As String) As Boolean
            Try
                Using client As New WebClient
                    ' The CR and LF are trimmed because the URL may arrive as a line that still
                    ' carries its line break. Any failure returns False instead of throwing, so
                    ' the caller cannot tell why it failed.
                    client.DownloadFile(url.TrimEnd(ControlChars.Cr, ControlChars.Lf), fileName)
                End Using
                Return True
            Catch
                Return False
            End Try
        End Function

        Public Function UnZipFile(ByVal zipFile As String, ByVal folder As String) As Boolean
            Try
                Using archive As ZipArchive = System.IO.Compression.ZipFile.OpenRead(zipFile)
                    For Each entry As ZipArchiveEntry In archive.Entries
                        ' Existing files are overwritten. If an entry fails partway, the earlier
                        ' entries stay extracted and the method returns False.
                        entry.ExtractToFile(Path.Combine(folder, entry.FullName), True)
                    Next
                End Using
                Return True
            Catch
                Return False
            End Try
        End Function

    End Module

End Namespace
