' Wraps the unzip.exe and zipit.exe tools beside the application to list a zip, extract one member
' or a whole archive, and pack a folder into a new archive. Each function starts its own process
' with standard output redirected and skips a fixed number of header lines. It reads the rest line
' by line before a five-second wait for exit, killing a process still running. UnzipAll and ZipAll
' treat the count of totalFiles as the 100% mark and push progress to the supplied bar and label
' through Invoke. No state is shared between calls.
Imports System.IO

Module ZipController

    Public Structure compressedFile
        Dim fileName As String
        Dim fileSize As Long
        Dim isDir As Boolean
    End Structure

    ''' <summary>
    ''' Each output line is split on single spaces, and the empty tokens that runs of spaces produce
    ''' are dropped before positions are read. Lines left with fewer than four tokens, such as blank
    ''' ones, add no entry.
    ''' </summary>
    Public Function GetFilesInZip(ByVal zipFile As String) As ArrayList
        Const LEADING_LINES As Integer = 4
        Dim proc1 As New Process()
        proc1.StartInfo.FileName = Application.StartupPath + "\unzip.exe"
        proc1.StartInfo.Arguments = "-l """ + zipFile + """"
        proc1.StartInfo.UseShellExecute = False
        proc1.StartInfo.CreateNoWindow = True
        proc1.StartInfo.RedirectStandardInput = False
        proc1.StartInfo.RedirectStandardOutput = True
        proc1.StartInfo.RedirectStandardError = False
        proc1.Start()
        Dim output As StreamReader = proc1.StandardOutput

        Dim docLine As String
        ' The first four lines of output are read and discarded as header.
        For i As Integer = 1 To LEADING_LINES
            docLine = output.ReadLine()
        Next

        Dim result As ArrayList = New ArrayList
        ' A non-Nothing seed lets the loop start, and the loop ends when ReadLine returns Nothing
        ' at end of output.
        docLine = "a"

        While (docLine IsNot Nothing)
            docLine = output.ReadLine()
            If docLine IsNot Nothing Then
                Dim s() As String = docLine.Split(" ")
                Dim c As New ArrayList
                For i As Integer = 0 To s.Length - 1
                    If s(i) <> "" Then
                        c.Add(s(i))
                    End If
                Next
                If c.Count >= 4 Then
                    Dim f As compressedFile
                    ' A name ending in "/" flags a directory. The third token is stored as the size
                    ' by implicit conversion, and a non-numeric third token throws.
                    f.isDir = c(c.Count - 1).EndsWith("/")
                    f.fileSize = c(2)
                    ' The name is built from the seventh token onward, one space between tokens.
                    ' With fewer than seven tokens fileName stays Nothing.
                    For i As Integer = 6 To c.Count - 1
                        If i > 6 Then f.fileName = f.fileName + " "
                        f.fileName = f.fileName + c(i)
                    Next

                    result.Add(f)
                End If
            End If
        End While

        ' All output has been read by now, so the tool cannot be stuck writing to a full pipe
        ' while this wait runs.
        If Not proc1.WaitForExit(5000) Then
            proc1.Kill()
        End If

        output.Close()
        proc1.Close()

        Return result
    End Function

    ''' <summary>
    ''' Arguments are the archive, -d with the target folder, then the member name, each quoted.
    ''' Output is drained to the end before the wait so unzip never blocks writing it, and the sub
    ''' gives the caller no result.
    ''' </summary>
    Public Sub UnzipFile(ByVal zipFile As String, ByVal file As String, ByVal extractDir As String)
        Dim proc2 As New Process()
        proc2.StartInfo.FileName = Application.StartupPath + "\unzip.exe"
        proc2.StartInfo.Arguments = """" + zipFile + """" + " -d " + """" + extractDir + """" + " " + """" + file + """"
        proc2.StartInfo.UseShellExecute = False
        proc2.StartInfo.CreateNoWindow = True
        proc2.StartInfo.RedirectStandardInput = False
        proc2.StartInfo.RedirectStandardOutput = True
        proc2.StartInfo.RedirectStandardError = False
        proc2.Start()
        Dim output As StreamReader = proc2.StandardOutput
        Dim strReturn As String = output.ReadToEnd
        If Not proc2.WaitForExit(5000) Then
            proc2.Kill()
        End If

        output.Close()
        proc2.Close()
    End Sub

    ''' <summary>
    ''' Extracts the whole archive into extractDir and advances progress once per output line that
    ''' keeps at least four tokens after empty ones are dropped. totalFiles is used only for its
    ''' count.
    ''' </summary>
    Public Function UnzipAll(ByVal zipFile As String, ByVal extractDir As String, ByVal totalFiles As ArrayList, ByVal progressBar As SmoothProgressBar.SmoothProgressBar, ByVal statusLabel As Label) As ArrayList
        Const LEADING_LINES As Integer = 4
        Dim proc2 As New Process()
        proc2.StartInfo.FileName = Application.StartupPath + "\unzip.exe"
        proc2.StartInfo.WorkingDirectory = Application.StartupPath
        proc2.StartInfo.Arguments = """" + zipFile + """" + " -d " + """" + extractDir + """"
        proc2.StartInfo.UseShellExecute = False
        proc2.StartInfo.CreateNoWindow = True
        proc2.StartInfo.RedirectStandardInput = False
        proc2.StartInfo.RedirectStandardOutput = True
        proc2.StartInfo.RedirectStandardError = False
        proc2.Start()
        Dim output As StreamReader = proc2.StandardOutput

        Dim docLine As String
        For i As Integer = 1 To LEADING_LINES
            docLine = output.ReadLine()
        Next

        Dim result As ArrayList = New ArrayList
        docLine = "a"

        Dim index As Integer
        Try
            While (docLine IsNot Nothing)
                docLine = output.ReadLine()
                If docLine IsNot Nothing Then
                    Dim s() As String = docLine.Split(" ")
                    Dim c As New ArrayList
                    For i As Integer = 0 To s.Length - 1
                        If s(i) <> "" Then
                            c.Add(s(i))
                        End If
                    Next
                    If c.Count >= 4 Then
                        Dim rtnFileName As String = ""
                        For i As Integer = 6 To c.Count - 1
                            If i > 6 Then rtnFileName = rtnFileName + " "
                            rtnFileName = rtnFileName + c(i)
                        Next

                        ' The division is done in floating point and the product is rounded on
                        ' assignment; e.g. 8 files and index 3 give 100 / 8 * 3 = 37.5, stored as
                        ' 38. With an empty totalFiles this yields infinity or NaN, and the
                        ' conversion throws OverflowException.
                        Dim value As Integer = 100 / totalFiles.Count * index
                        ' The bar and label are set on the thread that made them, as this loop runs on
                        ' the worker.
                        progressBar.Invoke(Sub() progressBar.Value = value)
                        ' Invoke waits for the UI thread, so each update is on screen before the
                        ' next line is read. value and rtnFileName are declared inside the loop,
                        ' so each lambda sees the current line's figures.
                        progressBar.Invoke(Sub() progressBar.Caption = "(1/5) Extract Base... " & value & "%")
                        statusLabel.Invoke(Sub() statusLabel.Text = rtnFileName)
                        progressBar.Invoke(Sub() progressBar.Refresh())
                        statusLabel.Invoke(Sub() statusLabel.Refresh())

                        ' index starts at 0 and counts only lines that passed the token check, so
                        ' the first counted line shows 0%.
                        index = index + 1
                    End If
                End If
            End While
        Catch ex As Threading.ThreadAbortException
            ' An aborted conversion stops unzip too, so it writes nothing into extractDir while
            ' that is deleted.
            If Not proc2.HasExited Then proc2.Kill()
            ' The abort resumes at the end of this Catch, so the timed wait and the Close calls
            ' below are skipped; waiting here makes sure unzip has ended first.
            proc2.WaitForExit()
        End Try

        If Not proc2.WaitForExit(5000) Then
            proc2.Kill()
        End If

        output.Close()
        proc2.Close()
        Return result
    End Function

    ''' <summary>
    ''' Packs everything directly inside StartupPath\packDir into zipFile. Each top-level folder and
    ''' file is named as a quoted argument, and the working directory is that folder, so the names
    ''' are relative to it. Every output line after the first counts as one packed item.
    ''' </summary>
    Public Function ZipAll(ByVal zipFile As String, ByVal packDir As String, ByVal totalFiles As ArrayList, ByVal progressBar As SmoothProgressBar.SmoothProgressBar, ByVal statusLabel As Label) As ArrayList
        Const LEADING_LINES As Integer = 1
        Dim proc3 As New Process()
        proc3.StartInfo.FileName = Application.StartupPath + "\zipit.exe"
        proc3.StartInfo.WorkingDirectory = Application.StartupPath + "\" + packDir
        proc3.StartInfo.Arguments = """" + zipFile + """"
        Dim d() As DirectoryInfo = New DirectoryInfo(Application.StartupPath + "\" + packDir).GetDirectories()
        For Each dir As DirectoryInfo In d
            proc3.StartInfo.Arguments += (" """ + dir.Name + """")
        Next
        Dim f() As FileInfo = New DirectoryInfo(Application.StartupPath + "\" + packDir).GetFiles()
        For Each file As FileInfo In f
            proc3.StartInfo.Arguments += (" """ + file.Name + """")
        Next
        proc3.StartInfo.UseShellExecute = False
        proc3.StartInfo.CreateNoWindow = True
        proc3.StartInfo.RedirectStandardInput = False
        proc3.StartInfo.RedirectStandardOutput = True
        proc3.StartInfo.RedirectStandardError = False
        proc3.Start()
        Dim output As StreamReader = proc3.StandardOutput

        Dim docLine As String
        ' Only one header line is skipped here, unlike the four for unzip.
        For i As Integer = 1 To LEADING_LINES
            docLine = output.ReadLine()
        Next

        Dim result As ArrayList = New ArrayList
        docLine = "a"

        Dim index As Integer
        Try
            While (docLine IsNot Nothing)
                docLine = output.ReadLine()

                If docLine IsNot Nothing Then
                    Dim value As Integer = 100 / totalFiles.Count * index
                    progressBar.Invoke(Sub() progressBar.Value = value)
                    ' Invoke runs synchronously, so the caption reads index before the increment
                    ' below; e.g. the third counted line of 10 shows 2/10.
                    progressBar.Invoke(Sub() progressBar.Caption = "(5/5) Packing... " + index.ToString + "/" + totalFiles.Count.ToString)
                    progressBar.Invoke(Sub() progressBar.Refresh())

                    index = index + 1
                    ' Once index reaches one less than the file count, the caption switches to
                    ' saving and the method waits, with no timeout, for zipit to end. With 10
                    ' files this happens after the ninth counted line, and any lines still
                    ' buffered are then read until ReadLine returns Nothing.
                    If index >= totalFiles.Count - 1 Then
                        progressBar.Invoke(Sub() progressBar.Caption = "(5/5) Saving file...")
                        progressBar.Invoke(Sub() progressBar.Refresh())
                        proc3.WaitForExit()
                    End If
                End If
            End While
        Catch ex As Threading.ThreadAbortException
            ' An aborted conversion stops zipit too, so it holds nothing in packDir while that is
            ' deleted.
            If Not proc3.HasExited Then proc3.Kill()
            ' As in UnzipAll, the abort resumes after this Catch, so the lines that follow are
            ' skipped once zipit has ended.
            proc3.WaitForExit()
        End Try

        If Not proc3.WaitForExit(5000) Then
            proc3.Kill()
        End If

        output.Close()
        proc3.Close()

        Return result
    End Function

End Module
