' Stand-in for unzip.exe, which TA2Spring starts to list and unpack the base mod's archive.
' System.IO.Compression does the work. After four header lines every entry gets one line of seven
' fields, the third its size and the seventh its name, as ZipController reads them.
'   unzip -l "<zip>"                       lists the entries
'   unzip "<zip>" -d "<dir>" ["<entry>"]   extracts every entry, or the one named, under <dir>
Imports System.IO
Imports System.IO.Compression

Module Unzip
    Sub Main(ByVal args() As String)
        Dim listOnly As Boolean = args(0) = "-l"
        Dim zipFile As String = Path.GetFullPath(args(If(listOnly, 1, 0)))
        Console.WriteLine("Archive:  " & zipFile)
        Console.WriteLine()
        Console.WriteLine("      #    Packed    Length  Ratio        Date  Time   Name")
        Console.WriteLine("-------  --------  --------  -----  ---------- -----  ----")
        Dim extractDir As String = If(listOnly, "", Path.GetFullPath(args(2)))
        Using archive As ZipArchive = Compression.ZipFile.OpenRead(zipFile)
            Dim index As Integer = 0
            For Each entry As ZipArchiveEntry In archive.Entries
                If listOnly OrElse args.Length < 4 OrElse entry.FullName = args(3) Then
                    If Not listOnly Then Extract(entry, Path.Combine(extractDir, entry.FullName))
                    index += 1
                    Dim ratio As Integer = If(entry.Length = 0, 0, 100 - entry.CompressedLength * 100 \ entry.Length)
                    Console.WriteLine("{0,7}  {1,8}  {2,8}  {3,4}%  {4:yyyy-MM-dd HH:mm}  {5}", index, entry.CompressedLength, entry.Length, ratio, entry.LastWriteTime, entry.FullName)
                End If
            Next
        End Using
    End Sub

    Private Sub Extract(ByVal entry As ZipArchiveEntry, ByVal target As String)
        If entry.Name = "" Then
            Directory.CreateDirectory(target)
        Else
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            entry.ExtractToFile(target, True)
        End If
    End Sub
End Module
