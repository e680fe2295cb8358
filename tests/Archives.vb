Imports System.IO
Imports System.IO.Compression
Imports System.Text

''' <summary>
''' Writes the conversion's input: zip archives, and .ufo archives in the layout that
''' stubs/HPIUtilC reads.
''' </summary>
Friend Module Archives
    ''' <summary>
    ''' A .ufo folder from name and value pairs: a value is a file's text or another Folder.
    ''' </summary>
    Public Function Folder(ByVal ParamArray namesAndValues() As Object) As Object()
        Return namesAndValues
    End Function

    Public Sub WriteZip(ByVal zipFile As String, ByVal ParamArray namesAndTexts() As String)
        Using archive As ZipArchive = Compression.ZipFile.Open(zipFile, ZipArchiveMode.Create)
            For i As Integer = 0 To namesAndTexts.Length - 1 Step 2
                Using writer As New StreamWriter(archive.CreateEntry(namesAndTexts(i)).Open())
                    writer.Write(namesAndTexts(i + 1))
                End Using
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Writes root as a .ufo whose files are stored, but the file named compressed, which is
    ''' marked compressed.
    ''' </summary>
    Public Sub WriteUfo(ByVal ufoFile As String, ByVal root() As Object, Optional ByVal compressed As String = "")
        Using stream As New MemoryStream, writer As New BinaryWriter(stream)
            writer.Write(Encoding.ASCII.GetBytes("HAPI"))
            writer.Write(&H10000)
            writer.Write(0)
            writer.Write(0)
            writer.Write(20)
            WriteFolder(writer, root, compressed)
            File.WriteAllBytes(ufoFile, stream.ToArray())
        End Using
    End Sub

    Private Function WriteFolder(ByVal writer As BinaryWriter, ByVal entries() As Object, ByVal compressed As String) As Integer
        Dim at As Integer = writer.BaseStream.Position
        Dim count As Integer = entries.Length \ 2
        writer.Write(count)
        writer.Write(at + 8)
        writer.Write(New Byte(count * 9 - 1) {})
        For i As Integer = 0 To count - 1
            Dim name As String = entries(2 * i)
            Dim value As Object = entries(2 * i + 1)
            Dim nameAt As Integer = writer.BaseStream.Position
            writer.Write(Encoding.ASCII.GetBytes(name & vbNullChar))
            Dim dataAt As Integer
            If TypeOf value Is String Then
                Dim bytesAt As Integer = writer.BaseStream.Position
                writer.Write(Encoding.ASCII.GetBytes(value))
                dataAt = writer.BaseStream.Position
                writer.Write(bytesAt)
                writer.Write(dataAt - bytesAt)
                writer.Write(CByte(If(name = compressed, 1, 0)))
            Else
                dataAt = WriteFolder(writer, value, compressed)
            End If
            Dim after As Long = writer.BaseStream.Position
            writer.Seek(at + 8 + i * 9, SeekOrigin.Begin)
            writer.Write(nameAt)
            writer.Write(dataAt)
            writer.Write(CByte(If(TypeOf value Is String, 0, 1)))
            writer.Seek(after, SeekOrigin.Begin)
        Next
        Return at
    End Function

    ''' <summary>
    ''' Each entry of a zip archive by its name, with its text.
    ''' </summary>
    Public Function ReadZip(ByVal zipFile As String) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)
        Using archive As ZipArchive = Compression.ZipFile.OpenRead(zipFile)
            For Each entry As ZipArchiveEntry In archive.Entries
                Using reader As New StreamReader(entry.Open())
                    result.Add(entry.FullName, reader.ReadToEnd())
                End Using
            Next
        End Using
        Return result
    End Function
End Module
