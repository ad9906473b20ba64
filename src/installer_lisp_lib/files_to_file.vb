Namespace installer_lisp_lib
    ''' <summary>
    ''' Unpacks the add-on's pack, a zip archive, into the install folder.
    ''' </summary>
    Public Class files_to_file
        ''' <summary>
        ''' Unpacks every entry into target_folder, keeping its sub-folders. Files already there are
        ''' overwritten, so an update unpacks over an earlier install.
        ''' </summary>
        Public Sub extract_pack_file(ByVal pack_file As String, ByVal target_folder As String)
            Dim target_file As String
            Using pack = System.IO.Compression.ZipFile.OpenRead(pack_file)
                For Each entry In pack.Entries
                    target_file = System.IO.Path.Combine(target_folder, entry.FullName)
                    System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(target_file))
                    ' Entries that name only a folder have no file name to extract.
                    If entry.Name <> "" Then System.IO.Compression.ZipFileExtensions.ExtractToFile(entry, target_file, True)
                Next entry
            End Using
        End Sub
    End Class
End Namespace
