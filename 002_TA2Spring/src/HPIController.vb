' Lists and extracts entries of an HPI archive by running HPIUtilC.exe from the application folder
' and parsing what it prints to standard output. GetFileList and ExtractFile quote their paths,
' pass a command letter to RunCommand, and interpret the text it returns. ExtractFile first lays
' down the destination folders through RecurCreateFolder. No state is kept between calls.
Imports System.IO

Public Class HPIController
    ''' <summary>
    ''' Arguments are joined with single spaces, so empty optional ones leave trailing blanks. Only
    ''' standard output is captured, and all of it is returned once the tool exits or is killed
    ''' after a five-second wait.
    ''' </summary>
    Private Function RunCommand(ByVal Command As String, Optional ByVal arg1 As String = "", Optional ByVal arg2 As String = "", Optional ByVal arg3 As String = "") As String
        Dim proc As New Process()
        proc.StartInfo.FileName = Application.StartupPath + "\HPIUtilC.exe"
        proc.StartInfo.Arguments = Command + " " + arg1 + " " + arg2 + " " + arg3
        proc.StartInfo.UseShellExecute = False
        proc.StartInfo.CreateNoWindow = True
        proc.StartInfo.RedirectStandardInput = False
        proc.StartInfo.RedirectStandardOutput = True
        proc.StartInfo.RedirectStandardError = False
        proc.Start()
        Dim output As StreamReader = proc.StandardOutput
        ' All output is read first. The tool may not be reaped yet when its output closes, so it is
        ' waited for, and Kill only reaches a process still running after that.
        Dim strOut As String = ""
        Try
            strOut = output.ReadToEnd()
        Catch ex As Threading.ThreadAbortException
            ' An aborted conversion stops the tool too, so it writes nothing into a folder that is
            ' being deleted.
            If Not proc.HasExited Then proc.Kill()
            ' The abort resumes at the end of this Catch, so the lines below are skipped; waiting
            ' here makes sure the tool has ended first.
            proc.WaitForExit()
        End Try

        If Not proc.WaitForExit(5000) Then
            proc.Kill()
        End If

        output.Close()
        proc.Close()

        Return strOut
    End Function

    ''' <summary>
    ''' Returns Nothing for a missing archive and an empty list for a reply starting with EMPTY. The
    ''' default dir is a literal pair of quote marks meaning no folder, and it selects la; any other
    ''' dir goes, unquoted, with l.
    ''' </summary>
    Public Function GetFileList(ByVal HPIFileName As String, Optional ByVal dir As String = """""") As ArrayList
        If Not IO.File.Exists(HPIFileName) Then
            Return Nothing
        End If

        Dim result As New ArrayList
        Dim rtn As String

        If dir = """""" Then
            rtn = RunCommand("la", """" + HPIFileName + """")
        Else
            rtn = RunCommand("l", """" + HPIFileName + """", dir)
        End If

        If rtn.StartsWith("EMPTY") Then
            Return result
        End If

        Dim lines() As String = rtn.Split(ControlChars.CrLf)
        For Each line As String In lines
            Dim infos() As String = line.Split(" ")
            If infos.Length >= 3 Then
                Dim offset As Integer = 0
                ' A double space leaves the second token empty and shifts size and name one place
                ' right; e.g. "DIR  0 units" gives offset 1, size 0 and name units.
                If infos(1) = "" Then
                    offset = 1
                End If

                Dim f As New fileU
                f.isDir = infos(0).EndsWith("DIR")
                f.fileSize = Convert.ToInt32(infos(1 + offset))
                f.fileName = ""
                ' Name tokens are joined with the spaces between them.
                For ii As Integer = 2 + offset To infos.Length - 1
                    If ii > 2 + offset Then f.fileName = f.fileName + " "
                    f.fileName = f.fileName + infos(ii)
                Next

                result.Add(f)
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Each prefix of Path is created in turn, and the first segment only serves as the root. With
    ''' IsFilePath the last segment is skipped as a file name: C:\a\b\f.txt creates C:\a, then
    ''' C:\a\b.
    ''' </summary>
    Public Sub RecurCreateFolder(ByVal Path As String, Optional ByVal IsFilePath As Boolean = True)
        Dim dirs() As String = Path.Split("\")
        Dim removeNums As Integer = 2
        If Not IsFilePath Then
            removeNums = 1
        End If
        For j As Integer = 1 To dirs.Length - removeNums
            Dim folderName As String = dirs(0)

            For i As Integer = 1 To j
                folderName = folderName + "\" + dirs(i)
            Next

            If Not Directory.Exists(folderName) Then
                Directory.CreateDirectory(folderName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Folders are made before the archive check, so they remain after a False. Success needs
    ''' exactly three space-separated tokens, with the third starting with SUCCESS.
    ''' </summary>
    Public Function ExtractFile(ByVal HPIFileName As String, ByVal fileName As String, ByVal extFile As String) As Boolean
        RecurCreateFolder(extFile)
        If Not IO.File.Exists(HPIFileName) Then
            Return False
        End If

        Dim rtn As String = RunCommand("e", """" + HPIFileName + """", """" + fileName + """", """" + extFile + """")

        Dim infos() As String = rtn.Split(" ")
        If infos.Length = 3 Then
            If infos(2).StartsWith("SUCCESS") Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
End Class

Public Structure fileU
    Dim fileName As String
    Dim fileSize As Long
    Dim isDir As Boolean
End Structure
