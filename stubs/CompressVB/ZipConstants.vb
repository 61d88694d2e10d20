' Stands in for the CompressVB zip library's ZipConstants (zip and unzip of the exchange packages),
' with only the members Dorvalin uses; the work is handed on to System.IO.Compression. Archives
' are flat: one entry per file, by file name only.
Imports System.IO
Imports System.IO.Compression

Namespace CompressVB

    Public NotInheritable Class ZipConstants
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Zips every file directly in sourceDir into fileZip, replacing it. When fileZip lies in
        ''' sourceDir it is not put into itself. The agent code does not change which files go in.
        ''' </summary>
        Public Shared Sub ZipDirectory(ByVal sourceDir As String, ByVal fileZip As String, ByVal codiceAgente As String)
            Dim zipPieno As String = NomeCompleto(fileZip)
            Dim files As String() = Directory.GetFiles(sourceDir)
            If File.Exists(zipPieno) Then File.Delete(zipPieno)
            Using zip As ZipArchive = ZipFile.Open(zipPieno, ZipArchiveMode.Create)
                For Each f As String In files
                    Dim pieno As String = NomeCompleto(f)
                    If Not String.Equals(pieno, zipPieno, StringComparison.OrdinalIgnoreCase) Then
                        zip.CreateEntryFromFile(pieno, Path.GetFileName(pieno))
                    End If
                Next
            End Using
        End Sub

        ''' <summary>The full path, with the program's backslashes read as separators.</summary>
        Private Shared Function NomeCompleto(ByVal nome As String) As String
            Return Path.GetFullPath(nome.Replace("\"c, "/"c))
        End Function

        ''' <summary>Extracts every file of fileZip straight into destDir (created if missing).</summary>
        Public Shared Sub UnZipToDirectory(ByVal fileZip As String, ByVal destDir As String, ByVal overwrite As Boolean)
            Directory.CreateDirectory(destDir)
            Using zip As ZipArchive = ZipFile.OpenRead(fileZip)
                For Each voce As ZipArchiveEntry In zip.Entries
                    Dim nome As String = Path.GetFileName(voce.FullName.Replace("\"c, "/"c))
                    If nome <> "" Then voce.ExtractToFile(Path.Combine(destDir, nome), overwrite)
                Next
            End Using
        End Sub
    End Class

End Namespace
