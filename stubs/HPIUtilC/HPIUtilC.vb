' Stand-in for HPIUtilC.exe, the HPI archive tool that TA2Spring starts through HPIController.
' It reads only archives whose header key is 0 (not encrypted) and whose files are stored
' uncompressed. Little-endian int32 unless said, every offset from the start of the file:
'   header: "HAPI", version, directory length, header key, offset of the root folder
'   folder: entry count, offset of its entry list of 9-byte entries: offset of the zero-terminated
'           name, offset of the data, one byte 1 for a folder (data = that folder) or 0 for a file
'   file data: offset of the file's bytes, size, one byte compression (0 = stored)
' Commands, every reply line ending with CR LF:
'   la "<hpi>"                     every entry, "DIR 0 <path>" or "FILE <size> <path>"; "EMPTY" if none
'   l "<hpi>" <folder>             the entries directly in that folder
'   e "<hpi>" "<entry>" "<target>" writes the entry to <target> and replies "Extracted <size> SUCCESS"
' Anything it cannot do is replied as "FAILED <reason>".
Imports System.IO

Module HPIUtilC
    Private data() As Byte

    Private Structure Entry
        Dim path As String
        Dim isDir As Boolean
        Dim dataOffset As Integer
    End Structure

    Sub Main(ByVal args() As String)
        Try
            data = File.ReadAllBytes(args(1))
            If Text.Encoding.ASCII.GetString(data, 0, 4) <> "HAPI" OrElse Int32At(12) <> 0 Then
                Reply("FAILED unreadable")
                Return
            End If
            Dim all As List(Of Entry) = Entries(Int32At(16), "", True)
            Select Case args(0)
                Case "la"
                    List(all)
                Case "l"
                    Dim folder As Entry = Find(all, args(2))
                    If folder.isDir Then List(Entries(folder.dataOffset, folder.path & "\", False)) Else Reply("FAILED missing")
                Case "e"
                    Extract(Find(all, args(2)), args(3))
            End Select
        Catch ex As Exception
            Reply("FAILED " & ex.GetType().Name)
        End Try
    End Sub

    Private Function Int32At(ByVal offset As Integer) As Integer
        Return BitConverter.ToInt32(data, offset)
    End Function

    ''' <summary>
    ''' The entries of the folder at folderOffset, each folder before its contents when deep.
    ''' </summary>
    Private Function Entries(ByVal folderOffset As Integer, ByVal prefix As String, ByVal deep As Boolean) As List(Of Entry)
        Dim result As New List(Of Entry)
        For i As Integer = 0 To Int32At(folderOffset) - 1
            Dim at As Integer = Int32At(folderOffset + 4) + i * 9
            Dim nameAt As Integer = Int32At(at)
            Dim e As Entry
            e.path = prefix & Text.Encoding.ASCII.GetString(data, nameAt, Array.IndexOf(data, CByte(0), nameAt) - nameAt)
            e.isDir = data(at + 8) = 1
            e.dataOffset = Int32At(at + 4)
            result.Add(e)
            If e.isDir And deep Then result.AddRange(Entries(e.dataOffset, e.path & "\", True))
        Next
        Return result
    End Function

    Private Function Find(ByVal all As List(Of Entry), ByVal entryPath As String) As Entry
        Return all.Find(Function(e) String.Equals(e.path, entryPath, StringComparison.OrdinalIgnoreCase))
    End Function

    Private Sub List(ByVal found As List(Of Entry))
        If found.Count = 0 Then Reply("EMPTY")
        For Each e As Entry In found
            Reply(If(e.isDir, "DIR 0 ", "FILE " & Int32At(e.dataOffset + 4) & " ") & e.path)
        Next
    End Sub

    Private Sub Extract(ByVal e As Entry, ByVal target As String)
        If e.path Is Nothing Then
            Reply("FAILED missing")
        ElseIf e.isDir Then
            Reply("FAILED folder")
        ElseIf data(e.dataOffset + 8) <> 0 Then
            Reply("FAILED compressed")
        Else
            Dim bytes(Int32At(e.dataOffset + 4) - 1) As Byte
            Array.Copy(data, Int32At(e.dataOffset), bytes, 0, bytes.Length)
            File.WriteAllBytes(target, bytes)
            Reply("Extracted " & bytes.Length & " SUCCESS")
        End If
    End Sub

    Private Sub Reply(ByVal line As String)
        Console.Write(line & vbCrLf)
    End Sub
End Module
