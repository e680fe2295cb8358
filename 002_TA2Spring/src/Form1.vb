' Merges Total Annihilation unit packages into a base Spring mod archive. The user picks packages,
' a base mod and an output path. checkValidNames controls the add button from the mod details, and
' the button handlers enable Convert from the selections. btnConvert_Click starts ConvertTA2Spring
' on a worker thread, which unpacks into the base and units folders under the startup path,
' patches the unit data, converts GAF images through ConvertGAFFiles, moves units into base using
' GetFilesRecursively and zips base to the chosen file. The worker updates the form through
' Invoke, and the same button, relabelled Abort, aborts the worker and deletes the scratch
' folders, with runningConvertor recording which role the button has.
Imports System.IO
Imports System.Threading
Public Class Form1
    Inherits System.Windows.Forms.Form
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " App Entry Point "

    ' The main entry point for the application.
    <STAThread()> Public Shared Sub Main()
        ' Application.Run shows the form and runs the message loop on this STA thread until the
        ' form closes; the worker's Invoke calls are dispatched through that loop.
        Application.Run(New Form1)
    End Sub

#End Region

    ''' <summary>
    ''' One entry from GetFilesRecursively: the full path of a file or folder and whether it is a
    ''' folder, read back in the compile step to choose between creating a folder and moving a file.
    ''' </summary>
    Private Structure fileR
        Dim fileName As String
        Dim isDir As Boolean
    End Structure

    ''' <summary>
    ''' Removes the selected package, if any, and recomputes which buttons apply; once the list is
    ''' empty, the base mod and archive selectors and Convert are all disabled.
    ''' </summary>
    Private Sub btnDelFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelFile.Click
        If lstFiles.SelectedIndex <> -1 Then lstFiles.Items.RemoveAt(lstFiles.SelectedIndex)
        btnDelFile.Enabled = Not (lstFiles.Items.Count = 0)
        btnSelectSpring.Enabled = Not (lstFiles.Items.Count = 0)
        btnSelectBaseMod.Enabled = Not (lstFiles.Items.Count = 0)
        ' Convert needs at least one package and both paths; the "<Select File>" placeholder
        ' counts as unset, so a box showing it blocks Convert just as an empty one does.
        btnConvert.Enabled = Not (lstFiles.Items.Count = 0) And _
                             Not (txtSpringArchive.Text = "") And Not (txtSpringArchive.Text = "<Select File>") And _
                             Not (txtBaseMod.Text = "") And Not (txtBaseMod.Text = "<Select File>")
    End Sub

    Private Sub btnAddFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddFile.Click
        ' Cancelling the dialog leaves the list and buttons as they were.
        If ofdSelectUFOFile.ShowDialog() <> DialogResult.OK Then Exit Sub
        Dim x As String
        ' Each selected path is appended as is, so the list may hold the same package more than
        ' once.
        For Each x In ofdSelectUFOFile.FileNames
            lstFiles.Items.Add(x)
        Next
        ' Same enabling rule as after a delete; the list is non-empty here, so only the two path
        ' boxes can still keep Convert disabled.
        btnDelFile.Enabled = Not (lstFiles.Items.Count = 0)
        btnSelectSpring.Enabled = Not (lstFiles.Items.Count = 0)
        btnSelectBaseMod.Enabled = Not (lstFiles.Items.Count = 0)
        btnConvert.Enabled = Not (lstFiles.Items.Count = 0) And _
                             Not (txtSpringArchive.Text = "") And Not (txtSpringArchive.Text = "<Select File>") And _
                             Not (txtBaseMod.Text = "") And Not (txtBaseMod.Text = "<Select File>")
    End Sub


    ''' <summary>
    ''' Copies the top-level .gaf files of sourceDirectory into a scratch gafdump folder and runs
    ''' GAFDump.exe -b there. It then copies the resulting .bmp files into bmpDirectory and removes
    ''' the scratch folder. bmpDirectory must end with a backslash because names are appended
    ''' directly. A missing sourceDirectory has no .gaf files, so nothing is done.
    ''' </summary>
    Private Sub ConvertGAFFiles(ByVal currentStage As Integer, ByVal totalFixesRequired As Integer, ByVal sourceDirectory As String, ByVal bmpDirectory As String, Optional ByVal deleteFiles As Boolean = True)
        If Not Directory.Exists(sourceDirectory) Then Exit Sub
        ' The scratch folder is created if absent; every call deletes it again once the bitmaps
        ' are copied out.
        If Not Directory.Exists(Application.StartupPath & "\gafdump") Then
            Directory.CreateDirectory(Application.StartupPath & "\gafdump")
        End If
        Dim filesDir As New DirectoryInfo(sourceDirectory)
        For Each fileInf As System.IO.FileInfo In filesDir.GetFiles("*.gaf")
            ' A .gaf already in the scratch folder is left alone, since File.Copy throws on an
            ' existing target.
            If Not File.Exists(Application.StartupPath & "\gafdump\" & fileInf.Name) Then
                File.Copy(fileInf.FullName, Application.StartupPath & "\gafdump\" & fileInf.Name)
            End If
        Next
        Dim proc As New Process()
        proc.StartInfo.WorkingDirectory = Application.StartupPath & "\gafdump"
        ' GAFDump.exe must sit beside the program; with UseShellExecute off the path is used as
        ' given.
        proc.StartInfo.FileName = Application.StartupPath & "\GAFDump.exe"
        proc.StartInfo.Arguments = "-b"
        proc.StartInfo.UseShellExecute = False
        proc.StartInfo.CreateNoWindow = True
        proc.StartInfo.RedirectStandardInput = False
        ' Only standard output is redirected, so it is the only stream the code must drain.
        proc.StartInfo.RedirectStandardOutput = True
        proc.StartInfo.RedirectStandardError = False
        proc.Start()
        Dim outputStream As StreamReader
        Dim outputContent As String
        outputStream = proc.StandardOutput()
        ' ReadToEnd blocks until GAFDump closes its output, so the redirected pipe cannot fill and
        ' stall it. The text is read only to drain the pipe. GAFDump may not be reaped yet when its
        ' output closes, so it is waited for, and Kill covers a process still running after that.
        outputContent = outputStream.ReadToEnd()
        If Not proc.WaitForExit(5000) Then
            proc.Kill()
        End If
        outputStream.Close()
        proc.Close()
        Dim GAFDumpFilesDir As New DirectoryInfo(Application.StartupPath & "\gafdump")
        ' A .bmp already present in bmpDirectory keeps its old content.
        For Each fileInf As System.IO.FileInfo In GAFDumpFilesDir.GetFiles("*.bmp")
            If Not File.Exists(bmpDirectory & fileInf.Name) Then
                File.Copy(fileInf.FullName, bmpDirectory & fileInf.Name)
            End If
        Next
        ' Deleting the scratch folder keeps one call's images out of the next: the anims call and
        ' the textures call share gafdump, and without this the anims bitmaps would also land in
        ' tatex.
        Directory.Delete(Application.StartupPath & "\gafdump", True)
        If deleteFiles Then
            ' With deleteFiles, the source .gaf files are removed once their bitmaps are copied;
            ' both calls in ConvertTA2Spring pass True.
            For Each fileInf As System.IO.FileInfo In filesDir.GetFiles("*.gaf")
                File.Delete(fileInf.FullName)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Tells btnConvert_Click whether a click starts or aborts a run. It is set when the worker
    ''' starts and cleared by the abort branch or by the worker's final Invoke, so every write
    ''' happens on the UI thread.
    ''' </summary>
    Public runningConvertor As Boolean = False
    ''' <summary>
    ''' Holds the worker so the abort branch can Abort and Join it.
    ''' </summary>
    Public convertThread As Thread
    Private Sub btnConvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConvert.Click
        If Not runningConvertor Then
            lstFiles.Enabled = False
            btnAddFile.Enabled = False
            btnDelFile.Enabled = False
            btnSelectSpring.Enabled = False
            txtSpringArchive.Enabled = False
            btnClose.Enabled = False
            btnConvert.Text = "Abort"
            ' Convert stays disabled during the startup cleanup and is re-enabled, now labelled
            ' Abort, just before the worker starts.
            btnConvert.Enabled = False
            btnSelectBaseMod.Enabled = False
            txtBaseMod.Enabled = False
            txtMODName.Enabled = False
            txtMODVersion.Enabled = False
            txtMODDescription.Enabled = False
            ' Hiding the control box removes the title-bar close button while the worker runs;
            ' btnClose is disabled as well.
            ControlBox = False
            ' Repaints now, because the cleanup below runs on the UI thread before the message
            ' loop regains control.
            Refresh()
            barConvertProgress.ColorProgressBar = Color.Green
            barConvertProgress.Caption = "Cleaning up..."
            barConvertProgress.Refresh()
            ' A base.zip left from an earlier run is removed before a new one is built.
            If File.Exists(Application.StartupPath & "\base.zip") Then File.Delete(Application.StartupPath & "\base.zip")
            Try
                ' The empty Catch absorbs the exception raised when gafdump does not exist.
                Directory.Delete(Application.StartupPath & "\gafdump", True)
            Catch
            End Try
            If Directory.Exists(Application.StartupPath & "\units") Then Directory.CreateDirectory(Application.StartupPath & "\units")
            If Directory.Exists(Application.StartupPath & "\base") Then Directory.CreateDirectory(Application.StartupPath & "\base")
            btnConvert.Enabled = True
            runningConvertor = True
            ' ConvertTA2Spring runs on a plain Thread, so each control update it makes has to go
            ' through Invoke.
            convertThread = New Thread(AddressOf ConvertTA2Spring)
            convertThread.Start()
        Else
            ' The worker stops wherever it is, so the partly built units and base folders are
            ' deleted below, once it has stopped and the update it had queued for this thread has
            ' run.
            convertThread.Abort()
            btnConvert.Enabled = False
            ' Join blocks the UI thread until the aborted worker has ended.
            convertThread.Join()
            Application.DoEvents()
            Refresh()
            lblWorkingFile.Text = ""
            lblWorkingFile.Refresh()
            barConvertProgress.Value = 100
            barConvertProgress.ColorProgressBar = Color.Green
            barConvertProgress.Caption = "Cleaning up..."
            barConvertProgress.Refresh()
            Try
                Directory.Delete(Application.StartupPath & "\gafdump", True)
            Catch
            End Try
            If Directory.Exists(Application.StartupPath & "\units") Then Directory.Delete(Application.StartupPath & "\units", True)
            If Directory.Exists(Application.StartupPath & "\base") Then Directory.Delete(Application.StartupPath & "\base", True)
            ' The bar stays red at 100 with "Aborted" until the next run resets it.
            barConvertProgress.ColorProgressBar = Color.Red
            barConvertProgress.Caption = "Aborted"
            barConvertProgress.Value = 100
            barConvertProgress.Refresh()
            runningConvertor = False
            lstFiles.Enabled = True
            btnAddFile.Enabled = True
            ' Delete comes back only when the list has entries; the other controls are re-enabled
            ' unconditionally.
            btnDelFile.Enabled = Not (lstFiles.Items.Count = 0)
            btnSelectSpring.Enabled = True
            txtSpringArchive.Enabled = True
            btnClose.Enabled = True
            btnConvert.Text = "Convert"
            btnConvert.Enabled = True
            btnSelectBaseMod.Enabled = True
            txtBaseMod.Enabled = True
            txtMODName.Enabled = True
            txtMODVersion.Enabled = True
            txtMODDescription.Enabled = True
            ControlBox = True
            Refresh()
        End If
    End Sub

    ''' <summary>
    ''' This runs on the worker thread and sets the form's controls through Invoke. Stage 1 unpacks
    ''' the base mod into base, and stage 2 extracts every unit package into units. Stage 3 patches
    ''' and converts, stage 4 moves units into base, and stage 5 zips base into the chosen archive.
    ''' </summary>
    Public Sub ConvertTA2Spring()
        Dim hpicontrol As New HPIController
        Invoke(Sub() barConvertProgress.ColorProgressBar = Color.Green)
        Invoke(Sub() barConvertProgress.Caption = "Starting...")
        Invoke(Sub() barConvertProgress.Refresh())

        ' The base mod's entry list is read first and handed to UnzipAll, which unpacks into base.
        Dim baseFiles As ArrayList = ZipController.GetFilesInZip(txtBaseMod.Text)

        Dim fileName As String


        ZipController.UnzipAll(txtBaseMod.Text, "base", baseFiles, barConvertProgress, lblWorkingFile)


        Dim packageIndex, entryIndex As Integer
        For packageIndex = 0 To lstFiles.Items.Count - 1
            fileName = CType(lstFiles.Items.Item(packageIndex), String)
            Dim packageFiles As ArrayList = hpicontrol.GetFileList(fileName, """""")
            If Directory.Exists(Application.StartupPath & "\units\") Then Directory.CreateDirectory(Application.StartupPath & "\units\")
            For entryIndex = 0 To packageFiles.Count - 1
                ' Progress is the share of finished packages plus this package's share scaled by
                ' entry position. With 2 packages and 10 entries, package 1 entry 5 gives 50 + 50
                ' / 10 * 5 = 75, and the Double is rounded on assignment to the Integer. A package
                ' with no entries skips this loop, so its zero count is never divided by.
                Dim percDone As Integer = ((100 / lstFiles.Items.Count) * packageIndex + (100 / lstFiles.Items.Count) / packageFiles.Count * entryIndex)
                Invoke(Sub() barConvertProgress.Value = percDone)
                Invoke(Sub() barConvertProgress.Caption = "(2/5) Extract Units... " & percDone & "%")
                ' An entry whose name resolves outside units, for example through "..", is not
                ' written: its name is shown, the bar turns red and the loop moves on.
                If Not IsInsideFolder(Application.StartupPath & "\units\", Application.StartupPath & "\units\" + packageFiles.Item(entryIndex).fileName) Then
                    Invoke(Sub() lblWorkingFile.Text = packageFiles.Item(entryIndex).fileName)
                    Invoke(Sub() barConvertProgress.ColorProgressBar = Color.Red)
                ElseIf packageFiles.Item(entryIndex).isDir Then
                    Invoke(Sub() lblWorkingFile.Text = packageFiles.Item(entryIndex).fileName)

                    hpicontrol.RecurCreateFolder(Application.StartupPath & "\units\" + packageFiles.Item(entryIndex).fileName, False)
                    Invoke(Sub() barConvertProgress.ColorProgressBar = Color.Green)
                Else
                    Invoke(Sub() lblWorkingFile.Text = packageFiles.Item(entryIndex).fileName)
                    ' A False return turns the bar red for this entry; the run continues, and the
                    ' next success turns it green again.
                    If hpicontrol.ExtractFile(fileName, packageFiles.Item(entryIndex).fileName, Application.StartupPath & "\units\" + packageFiles.Item(entryIndex).fileName) = False Then
                        Invoke(Sub() barConvertProgress.ColorProgressBar = Color.Red)
                    Else
                        Invoke(Sub() barConvertProgress.ColorProgressBar = Color.Green)
                    End If
                End If
                Invoke(Sub() Refresh())
            Next
        Next
        Invoke(Sub() lblWorkingFile.Text = "")
        Invoke(Sub() lblWorkingFile.Refresh())

        ' The four fixes split the bar into equal steps of 25; curFix counts finished fixes, so
        ' 100 / 4 * 2 gives 50 after the second.
        Dim totalFixesRequired As Integer = 4
        
        Dim curFix As Integer = 0
        Dim dirInf As DirectoryInfo
        Invoke(Sub() barConvertProgress.Value = (100 / totalFixesRequired) * curFix)
        Invoke(Sub() barConvertProgress.Caption = "(3/5) Converting... " & barConvertProgress.Value & "%")

        'Fix emptyness
        dirInf = New DirectoryInfo(Application.StartupPath & "\units\weapons")
        Dim tdfFile As FileInfo

        ' A package without weapons gets an empty units\weapons, so GetFiles has a folder to list.
        If Not dirInf.Exists Then dirInf.Create()
        ' Each weapon .tdf is written to a .new copy line by line and then swapped in.
        For Each tdfFile In dirInf.GetFiles("*.tdf")
            Dim inpfile As StreamReader
            Dim ost As StreamWriter
            inpfile = New StreamReader(tdfFile.FullName)
            ost = New StreamWriter(tdfFile.FullName & ".new")
            ' Seeding linex with a non-Nothing value lets the loop start; ReadLine returning
            ' Nothing at end of file ends it.
            Dim linex As String = "a"
            Dim sectionName As String = ""
            Dim sectionLevel As Integer = 0
            Dim hasStartVelocity As Boolean = False
            Try
                While Not (linex Is Nothing)
                    linex = inpfile.ReadLine()
                    If Not linex Is Nothing Then
                        ' A line holding both brackets at nesting level 0 starts a new top-level
                        ' section and resets the startvelocity flag.
                        If sectionLevel = 0 And Not linex.IndexOf("[") = -1 And Not linex.IndexOf("]") = -1 Then
                            sectionName = linex.Trim("[").Trim("]")
                            hasStartVelocity = False
                        End If
                        ' Only keys directly inside a top-level section, at level 1, count as
                        ' present.
                        If Not linex.IndexOf("startvelocity") = -1 And sectionLevel = 1 Then hasStartVelocity = True
                        ' At the closing brace of a top-level section with no startvelocity, the
                        ' default is written before the brace line. Example: "[GUN]", "{",
                        ' "range=100;", "}" comes out as "[GUN]", "{", "range=100;",
                        ' "startvelocity = 0;", "}".
                        If Not linex.IndexOf("}") = -1 And sectionLevel = 1 And Not hasStartVelocity Then ost.WriteLine("startvelocity = 0;")
                        ' Braces are counted after the checks, so a line's own brace affects only
                        ' later lines; a line holding both "{" and "}" leaves the level unchanged.
                        If linex.IndexOf("{") <> -1 Then sectionLevel += 1
                        If linex.IndexOf("}") <> -1 Then sectionLevel -= 1
                        ost.WriteLine(linex)
                    End If
                End While
            Finally
                ' Both files are closed even when the worker is aborted or fails here, so the
                ' cleanup can delete them.
                inpfile.Close()
                ost.Close()
            End Try
            ' File.Move throws if the target exists, so the original is deleted before the .new
            ' file takes its name.
            File.Delete(tdfFile.FullName)
            File.Move(tdfFile.FullName & ".new", tdfFile.FullName)
        Next
        curFix += 1
        Invoke(Sub() barConvertProgress.Value = (100 / totalFixesRequired) * curFix)
        Invoke(Sub() barConvertProgress.Caption = "(3/5) Converting... " & barConvertProgress.Value & "%")

        'Adjust modinfo.tdf
        Dim inpfile2 As StreamReader
        Dim ost2 As StreamWriter
        Dim linex2 As String
        Dim sectionName2 As String
        ' base\modinfo.tdf must exist after unpacking the base mod, or the StreamReader
        ' constructor throws.
        inpfile2 = New StreamReader(Application.StartupPath & "\base\modinfo.tdf")
        ost2 = New StreamWriter(Application.StartupPath & "\base\modinfo.tdf.new")
        linex2 = "a"
        sectionName2 = ""
        Dim sectionLevel2 As Integer = 0
        Dim hasStartVelocity2 As Boolean = False
        While Not (linex2 Is Nothing)
            linex2 = inpfile2.ReadLine()
            If Not linex2 Is Nothing Then
                If sectionLevel2 = 0 And Not linex2.IndexOf("[") = -1 And Not linex2.IndexOf("]") = -1 Then
                    sectionName2 = linex2.Trim("[").Trim("]")
                End If
                ' Matching level-1 lines are dropped and replaced by the form's value. ShortName
                ' strips spaces, so "My Mod" becomes "ShortName=MyMod;". IndexOf is
                ' case-sensitive, so a lowercase key is copied unchanged.
                If Not linex2.IndexOf("ShortName") = -1 And sectionLevel2 = 1 Then
                    ost2.WriteLine("ShortName=" & txtMODName.Text.Replace(" ", "") & ";")
                ElseIf Not linex2.IndexOf("Name") = -1 And sectionLevel2 = 1 Then
                    ost2.WriteLine("Name=" & txtMODName.Text & ";")
                ElseIf Not linex2.IndexOf("Version") = -1 And sectionLevel2 = 1 Then
                    ost2.WriteLine("Version=" & txtMODVersion.Text & ";")
                ElseIf Not linex2.IndexOf("Description") = -1 And sectionLevel2 = 1 Then
                    ost2.WriteLine("Description=" & txtMODDescription.Text & ";")
                Else
                    ost2.WriteLine(linex2)
                End If
                ' Same brace counting as in the weapon files, applied after the line is written.
                If linex2.IndexOf("{") <> -1 Then sectionLevel2 += 1
                If linex2.IndexOf("}") <> -1 Then sectionLevel2 -= 1

            End If
        End While
        inpfile2.Close()
        ost2.Close()
        File.Delete(Application.StartupPath & "\base\modinfo.tdf")
        File.Move(Application.StartupPath & "\base\modinfo.tdf.new", Application.StartupPath & "\base\modinfo.tdf")
        curFix += 1
        Invoke(Sub() barConvertProgress.Value = (100 / totalFixesRequired) * curFix)
        Invoke(Sub() barConvertProgress.Caption = "(3/5) Converting... " & barConvertProgress.Value & "%")

        'Remove unneeded game_data files
        If Directory.Exists(Application.StartupPath & "\units\gamedata\") Then
            ' These four files are removed from units so they never reach base; in the merge a
            ' clash would otherwise have put them beside base's own files under an underscored
            ' name.
            If File.Exists(Application.StartupPath & "\units\gamedata\help.tdf") Then File.Delete(Application.StartupPath & "\units\gamedata\help.tdf")
            If File.Exists(Application.StartupPath & "\units\gamedata\los.tdf") Then File.Delete(Application.StartupPath & "\units\gamedata\los.tdf")
            If File.Exists(Application.StartupPath & "\units\gamedata\translate.tdf") Then File.Delete(Application.StartupPath & "\units\gamedata\translate.tdf")
            If File.Exists(Application.StartupPath & "\units\gamedata\version.tdf") Then File.Delete(Application.StartupPath & "\units\gamedata\version.tdf")
        End If
        curFix += 1
        Invoke(Sub() barConvertProgress.Value = (100 / totalFixesRequired) * curFix)
        Invoke(Sub() barConvertProgress.Caption = "(3/5) Converting... " & barConvertProgress.Value & "%")

        'Fix missing sounds
        If Not Directory.Exists(Application.StartupPath & "\units\sounds\") Then Directory.CreateDirectory(Application.StartupPath & "\units\sounds\")
        ' data\beep4.wav must exist beside the program, since File.Copy throws on a missing
        ' source; sounds already present are kept.
        If Not File.Exists(Application.StartupPath & "\units\sounds\beep4.wav") Then
            File.Copy(Application.StartupPath & "\data\beep4.wav", _
                      Application.StartupPath & "\units\sounds\beep4.wav")
        End If

        If Not File.Exists(Application.StartupPath & "\units\sounds\beep6.wav") Then
            File.Copy(Application.StartupPath & "\data\beep4.wav", _
                      Application.StartupPath & "\units\sounds\beep6.wav")
        End If
        If Not File.Exists(Application.StartupPath & "\units\sounds\button9.wav") Then
            File.Copy(Application.StartupPath & "\data\beep4.wav", _
                      Application.StartupPath & "\units\sounds\button9.wav")
        End If
        curFix += 1
        Invoke(Sub() barConvertProgress.Value = (100 / totalFixesRequired) * curFix)
        Invoke(Sub() barConvertProgress.Caption = "(3/5) Converting... " & barConvertProgress.Value & "%")

        'Convert GAFF files
        If Not Directory.Exists(Application.StartupPath & "\units\UnitTextures") Then Directory.CreateDirectory(Application.StartupPath & "\units\UnitTextures")
        If Not Directory.Exists(Application.StartupPath & "\units\UnitTextures\tatex") Then
            Directory.CreateDirectory(Application.StartupPath & "\units\UnitTextures\tatex")
        End If

        ' Anims bitmaps go back into the anims folder and texture bitmaps into UnitTextures\tatex;
        ' both calls pass True, so the source .gaf files are deleted afterwards.
        ConvertGAFFiles(curFix, totalFixesRequired, Application.StartupPath & "\units\anims", Application.StartupPath & "\units\anims\", True)
        ConvertGAFFiles(curFix, totalFixesRequired, Application.StartupPath & "\units\textures", Application.StartupPath & "\units\UnitTextures\tatex\", True)
        ' GAF conversion has no step of its own on the bar, so stage 3 is reported complete once
        ' it returns.
        Invoke(Sub() barConvertProgress.Caption = "(3/5) Converting... " & 100 & "%")
        Invoke(Sub() barConvertProgress.Value = 100)
        Invoke(Sub() barConvertProgress.Refresh())

        Dim I As Integer
        Dim fil As fileR
        ' The list holds each folder before its contents, so base receives each folder before any
        ' file beneath it is moved.
        Dim fileList As ArrayList = GetFilesRecursively(Application.StartupPath & "\units")
        For I = 0 To fileList.Count - 1
            fil = CType(fileList.Item(I), fileR)
            Dim DirName As String = (Application.StartupPath & "\units\")
            Dim oname As String = fil.fileName.Substring(DirName.Length)
            Dim shortFname As String = oname.Split(Path.DirectorySeparatorChar)(oname.Split(Path.DirectorySeparatorChar).Length - 1)
            Dim shortDname As String = fil.fileName.Substring(DirName.Length).Substring(0, fil.fileName.Substring(DirName.Length).Length - shortFname.Length)
            ' Example: 200 entries at index 50 gives 100 / 200 * 50 = 25.
            Dim percDone As Integer = ((100 / fileList.Count) * I)
            Invoke(Sub() barConvertProgress.Value = percDone)
            Invoke(Sub() barConvertProgress.ColorProgressBar = Color.Green)
            Invoke(Sub() barConvertProgress.Caption = "(4/5) Compiling... " & barConvertProgress.Value & "%")
            Invoke(Sub() barConvertProgress.Refresh())

            If fil.isDir Then
                ' Folders from units are recreated under base at the same relative path; existing
                ' ones are left as they are.
                Directory.CreateDirectory(Application.StartupPath & "\base\" & oname)
            Else
                Dim newFname As String = shortFname
                ' On a clash the file already in base is kept, and the moved one is prefixed with
                ' underscores until its name is free: "boom.bmp" becomes "_boom.bmp", then
                ' "__boom.bmp".
                While File.Exists(Application.StartupPath & "\base\" & shortDname & newFname)
                    newFname = "_" & newFname
                End While
                hpicontrol.RecurCreateFolder(Application.StartupPath & "\base\" & shortDname & newFname, True)
                File.Move(Application.StartupPath & "\units\" & shortDname & shortFname, Application.StartupPath & "\base\" & shortDname & newFname)
            End If
        Next

        Dim gfileList As ArrayList = GetFilesRecursively(Application.StartupPath & "\base")
        ' Stage 5 passes everything now under base to ZipAll.
        ZipController.ZipAll("..\base.zip", "base", gfileList, barConvertProgress, lblWorkingFile)

        ' File.Move cannot overwrite, so an existing archive at the chosen path is deleted first;
        ' the move then expects base.zip in the startup folder.
        If File.Exists(txtSpringArchive.Text) Then File.Delete(txtSpringArchive.Text)
        File.Move(Application.StartupPath & "\base.zip", txtSpringArchive.Text)

        Invoke(Sub() barConvertProgress.ColorProgressBar = Color.Green)
        Invoke(Sub() barConvertProgress.Caption = "Cleaning up...")
        Invoke(Sub() barConvertProgress.Refresh())
        ' After success the scratch folders are removed, leaving only the archive.
        If Directory.Exists(Application.StartupPath & "\units") Then Directory.Delete(Application.StartupPath & "\units", True)
        If Directory.Exists(Application.StartupPath & "\base") Then Directory.Delete(Application.StartupPath & "\base", True)
        ' The final reset runs as one Invoke, so runningConvertor and the controls change together
        ' on the UI thread, with the button back to Convert and the bar showing Finished.
        Invoke(Sub()
                   barConvertProgress.ColorProgressBar = Color.Green
                   barConvertProgress.Caption = "Finished"
                   barConvertProgress.Refresh()
                   runningConvertor = False
                   lstFiles.Enabled = True
                   btnAddFile.Enabled = True
                   btnDelFile.Enabled = Not (lstFiles.Items.Count = 0)
                   btnSelectSpring.Enabled = True
                   txtSpringArchive.Enabled = True
                   btnClose.Enabled = True
                   btnConvert.Text = "Convert"
                   btnConvert.Enabled = True
                   btnSelectBaseMod.Enabled = True
                   txtBaseMod.Enabled = True
                   txtMODName.Enabled = True
                   txtMODVersion.Enabled = True
                   txtMODDescription.Enabled = True
                   ControlBox = True
                   Refresh()
               End Sub)
    End Sub

    ''' <summary>
    ''' True when candidate, once resolved by Path.GetFullPath, lies under baseDir; resolving first
    ''' means "units\..\x" counts as outside.
    ''' </summary>
    Private Function IsInsideFolder(ByVal baseDir As String, ByVal candidate As String) As Boolean
        Try
            Dim basePath As String = Path.GetFullPath(baseDir).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
            Dim fullPath As String = Path.GetFullPath(candidate)
            Return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Walks baseDir depth first: each subfolder is added, then everything beneath it, and the
    ''' folder's own files come last. Entries hold full paths, and a missing baseDir makes
    ''' GetDirectories throw.
    ''' </summary>
    Private Function GetFilesRecursively(ByVal baseDir As String) As ArrayList
        Dim dir As New DirectoryInfo(baseDir)
        Dim fileList As New ArrayList
        Dim subDir As DirectoryInfo
        For Each subDir In dir.GetDirectories
            Dim filer As fileR
            filer.fileName = subDir.FullName
            filer.isDir = True
            fileList.Add(filer)
            fileList.AddRange(GetFilesRecursively(subDir.FullName))
        Next
        Dim file As FileInfo
        For Each file In dir.GetFiles
            Dim filer As fileR
            filer.fileName = file.FullName
            filer.isDir = False
            fileList.Add(filer)
        Next
        Return fileList
    End Function

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The bar starts empty each time the form loads.
        barConvertProgress.Value = 0
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub

    Private Sub btnSelectSpring_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectSpring.Click
        ' A cancelled dialog keeps the previous text; Convert is re-evaluated either way.
        If sfdSelectSpringArchive.ShowDialog() = DialogResult.OK Then txtSpringArchive.Text = sfdSelectSpringArchive.FileName
        btnConvert.Enabled = Not (lstFiles.Items.Count = 0) And _
                             Not (txtSpringArchive.Text = "") And Not (txtSpringArchive.Text = "<Select File>") And _
                             Not (txtBaseMod.Text = "") And Not (txtBaseMod.Text = "<Select File>")
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        MsgBox("Click the step name for more information on it.")
    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click
        MsgBox("Add the unit files that are from Total Annihilation that you want added to the base modification.")
    End Sub

    Private Sub Label6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label6.Click
        MsgBox("TA2Spring cannot generate a modification because Spring also needs things like game rules and lua scripts.  Here you need to provide a base modification that the units will be added too.  XTA is recommended.")
    End Sub

    Private Sub Label5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label5.Click
        MsgBox("This is the filename of the new modification.")
    End Sub

    Private Sub Label3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label3.Click
        MsgBox("Click convert to start the conversion process.")
    End Sub

    Private Sub btnSelectBaseMod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectBaseMod.Click
        If ofdSelectBaseMod.ShowDialog() = DialogResult.OK Then txtBaseMod.Text = ofdSelectBaseMod.FileName
        btnConvert.Enabled = Not (lstFiles.Items.Count = 0) And _
                             Not (txtSpringArchive.Text = "") And Not (txtSpringArchive.Text = "<Select File>") And _
                             Not (txtBaseMod.Text = "") And Not (txtBaseMod.Text = "<Select File>")
    End Sub

    Private Sub Label8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label8.Click

    End Sub

    ''' <summary>
    ''' Each of the three mod-detail boxes rechecks the details on every change.
    ''' </summary>
    Private Sub txtMODDescription_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMODDescription.TextChanged
        checkValidNames()
    End Sub

    Private Sub Label4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label4.Click
        MsgBox("Enter the details of the new modification here.  None of these values may contain an equals sign and the version number may not contain a space.")
    End Sub

    ''' <summary>
    ''' Add is enabled only while the details are valid: name and description non-empty without "=",
    ''' version non-empty with neither "=" nor a space. These values end up in modinfo.tdf as
    ''' key=value; lines, so a version such as "1.0 beta" keeps Add disabled.
    ''' </summary>
    Private Sub checkValidNames()
        btnAddFile.Enabled = False
        If (txtMODName.Text.IndexOf("=") = -1 And txtMODName.Text.Length > 0) AndAlso _
           (txtMODVersion.Text.IndexOf("=") = -1 And txtMODVersion.Text.IndexOf(" ") = -1 And txtMODVersion.Text.Length > 0) AndAlso _
           (txtMODDescription.Text.IndexOf("=") = -1 And txtMODDescription.Text.Length > 0) Then
            btnAddFile.Enabled = True
        End If
    End Sub

    Private Sub txtMODName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMODName.TextChanged
        checkValidNames()
    End Sub

    Private Sub txtMODVersion_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMODVersion.TextChanged
        checkValidNames()
    End Sub
End Class
