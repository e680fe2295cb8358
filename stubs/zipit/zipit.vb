' Stand-in for zipit.exe, which TA2Spring starts inside the folder to pack.
'   zipit "<zip>" "<folder or file>" ...
' System.IO.Compression writes <zip> with each file given and every file under each folder given,
' named relative to the working folder with "/" separators. It prints one header line, then one
' line per file added, as ZipController.ZipAll reads them.
Imports System.IO
Imports System.IO.Compression

Module Zipit
    Sub Main(ByVal args() As String)
        Dim here As String = Directory.GetCurrentDirectory()
        Console.WriteLine("Creating " & args(0))
        Using archive As ZipArchive = Compression.ZipFile.Open(Path.GetFullPath(args(0)), ZipArchiveMode.Create)
            For Each name As String In args.Skip(1)
                Dim fullName As String = Path.GetFullPath(name)
                Dim files() As String = If(Directory.Exists(fullName), Directory.GetFiles(fullName, "*", SearchOption.AllDirectories), {fullName})
                For Each file As String In files
                    Dim entryName As String = file.Substring(here.Length + 1).Replace(Path.DirectorySeparatorChar, "/"c)
                    archive.CreateEntryFromFile(file, entryName)
                    Console.WriteLine("  adding: " & entryName)
                Next
            Next
        End Using
    End Sub
End Module
