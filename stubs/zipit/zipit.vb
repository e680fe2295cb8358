' Stand-in for zipit.exe, which TA2Spring starts inside the folder to pack.
'   zipit "<zip>" "<folder or file>" ...
' System.IO.Compression writes <zip> with each file given and each folder given with everything under
' it, named relative to the working folder with "/" separators and folders ending in "/". It prints
' one header line, then one line per entry added, as ZipController.ZipAll reads them.
Imports System.IO
Imports System.IO.Compression

Module Zipit
    Sub Main(ByVal args() As String)
        Dim here As String = Directory.GetCurrentDirectory()
        Console.WriteLine("Creating " & args(0))
        Using archive As ZipArchive = Compression.ZipFile.Open(Path.GetFullPath(args(0)), ZipArchiveMode.Create)
            For Each name As String In args.Skip(1)
                Dim fullName As String = Path.GetFullPath(name)
                Dim entries() As String = {fullName}
                If Directory.Exists(fullName) Then entries = entries.Concat(Directory.GetFileSystemEntries(fullName, "*", SearchOption.AllDirectories)).ToArray()
                For Each entry As String In entries
                    Dim entryName As String = entry.Substring(here.Length + 1).Replace(Path.DirectorySeparatorChar, "/"c)
                    If Directory.Exists(entry) Then
                        entryName &= "/"
                        archive.CreateEntry(entryName)
                    Else
                        archive.CreateEntryFromFile(entry, entryName)
                    End If
                    Console.WriteLine("  adding: " & entryName)
                Next
            Next
        End Using
    End Sub
End Module
