Imports System.IO

Public Class ConvertTests
    Private Shared ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "ta2spring-tests")
    Private Shared ReadOnly Target As String = Path.Combine(Work, "new.sdz")

    ''' <summary>
    ''' The text of a file with these lines, each ending in CR LF.
    ''' </summary>
    Private Shared Function Lines(ByVal ParamArray text() As String) As String
        Return String.Join(vbCrLf, text) & vbCrLf
    End Function

    ''' <summary>
    ''' A text's lines joined with "|", whatever its line ends.
    ''' </summary>
    Private Shared Function Joined(ByVal text As String) As String
        Return String.Join("|", text.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries))
    End Function

    ''' <summary>
    ''' A form filled in as a user would: mod details, one .ufo written from ufoRoot, the base mod
    ''' and a target that already exists. What a failed run left beside the program is removed.
    ''' </summary>
    Private Shared Function NewForm(ByVal ufoRoot() As Object, Optional ByVal compressed As String = "") As Form1
        ' A control touched from another thread throws, as it does on .NET under a debugger.
        Control.CheckForIllegalCrossThreadCalls = True
        For Each leftover As String In {Work, Application.StartupPath & "/units", Application.StartupPath & "/base"}
            If Directory.Exists(leftover) Then Directory.Delete(leftover, True)
        Next
        Directory.CreateDirectory(Work)
        WriteZip(Path.Combine(Work, "base.sdz"),
                 "modinfo.tdf", Lines("[MOD]", "{", "Name=Base;", "ShortName=Base;", "Version=0.1;", "Description=The base;", "Mutator=base;", "}"),
                 "units/armcom.fbi", "base commander", "sounds/beep6.wav", "base beep")
        WriteUfo(Path.Combine(Work, "units.ufo"), ufoRoot, compressed)
        File.WriteAllText(Target, "old archive")
        Dim form As New Form1
        form.txtMODName.Text = "My Mod"
        form.txtMODVersion.Text = "1.2"
        form.txtMODDescription.Text = "More units"
        form.lstFiles.Items.Add(Path.Combine(Work, "units.ufo"))
        form.txtBaseMod.Text = Path.Combine(Work, "base.sdz")
        form.txtSpringArchive.Text = Target
        Return form
    End Function

    ''' <summary>
    ''' Shows the form and clicks Convert, then lets the worker's updates through until done holds.
    ''' </summary>
    Private Shared Sub ClickConvertUntil(ByVal form As Form1, ByVal done As Func(Of Boolean))
        form.Show()
        form.btnConvert.Enabled = True
        form.btnConvert.PerformClick()
        Dim watch As Stopwatch = Stopwatch.StartNew()
        While Not done() And watch.ElapsedMilliseconds < 20000
            Application.DoEvents()
        End While
    End Sub

    Private Shared Sub AssertCleanedUp()
        Assert.False(Directory.Exists(Application.StartupPath & "/units"))
        Assert.False(Directory.Exists(Application.StartupPath & "/base"))
    End Sub

    <Fact>
    Public Sub ConvertMergesTheUnitsIntoTheBaseMod()
        Using form As Form1 = NewForm(Folder(
                "units", Folder("armcom.fbi", "new commander", "armfoo.fbi", "foo", "arm bar.fbi", "bar"),
                "weapons", Folder("armfoo.tdf", Lines("[A]", "{", "range=1;", "}", "[B]", "{", "startvelocity=3;", "}", "[C]", "{", "[D]", "{", "startvelocity=1;", "}", "}")),
                "anims", Folder("armfoo.gaf", "gaf"),
                "textures", Folder("armtex.gaf", "gaf"),
                "gamedata", Folder("help.tdf", "help", "sidedata.tdf", "sides"),
                "features", Folder("corpses", Folder("armfoo_dead.tdf", "dead"))))
            ClickConvertUntil(form, Function() Not form.convertThread.IsAlive)
            Assert.Equal("Finished", form.barConvertProgress.Caption)
        End Using
        Dim archive As Dictionary(Of String, String) = ReadZip(Target)
        Assert.Equal("[MOD]|{|Name=My Mod;|ShortName=MyMod;|Version=1.2;|Description=More units;|Mutator=base;|}", Joined(archive("modinfo.tdf")))
        ' Only the top-level blocks without a startvelocity of their own get one.
        Assert.Equal("[A]|{|range=1;|startvelocity = 0;|}|[B]|{|startvelocity=3;|}|[C]|{|[D]|{|startvelocity=1;|}|startvelocity = 0;|}", Joined(archive("weapons/armfoo.tdf")))
        Assert.Equal("base commander", archive("units/armcom.fbi"))
        Assert.Equal("new commander", archive("units/_armcom.fbi"))
        Assert.Equal("base beep", archive("sounds/beep6.wav"))
        Assert.Equal("bar", archive("units/arm bar.fbi"))
        Dim names As New List(Of String)(archive.Keys)
        For Each name As String In {"sounds/beep4.wav", "sounds/button9.wav", "sounds/_beep6.wav", "units/armfoo.fbi", "anims/armfoo.bmp",
                                    "UnitTextures/tatex/armtex.bmp", "gamedata/sidedata.tdf", "features/corpses/armfoo_dead.tdf"}
            Assert.Contains(name, names)
        Next
        Assert.DoesNotContain("gamedata/help.tdf", names)
        Assert.DoesNotContain(names, Function(name) name.EndsWith(".gaf") Or name.StartsWith("corpses"))
        AssertCleanedUp()
    End Sub

    ''' <summary>
    ''' An entry that climbs out of units is written nowhere, and a compressed one is not
    ''' extracted; the other entries still reach the archive, also from a package without
    ''' weapons, anims or textures.
    ''' </summary>
    <Fact>
    Public Sub EntriesThatFailAreLeftOut()
        Using form As Form1 = NewForm(Folder(
                "..", Folder("escaped.fbi", "outside"),
                "units", Folder("armfoo.fbi", "foo", "packed.fbi", "packed")), "packed.fbi")
            ClickConvertUntil(form, Function() Not form.convertThread.IsAlive)
            Assert.Equal("Finished", form.barConvertProgress.Caption)
        End Using
        Dim names As New List(Of String)(ReadZip(Target).Keys)
        Assert.Contains("units/armfoo.fbi", names)
        Assert.DoesNotContain(names, Function(name) name.Contains("escaped") Or name.Contains("packed"))
        Assert.False(File.Exists(Application.StartupPath & "/escaped.fbi"))
        AssertCleanedUp()
    End Sub

    <Fact>
    Public Sub ZipListingKeepsSpacesInNames()
        Directory.CreateDirectory(Work)
        WriteZip(Path.Combine(Work, "spaced.zip"), "read me.txt", "text")
        Dim listed As ZipController.compressedFile = ZipController.GetFilesInZip(Path.Combine(Work, "spaced.zip"))(0)
        Assert.Equal("read me.txt", listed.fileName)
    End Sub

    ''' <summary>
    ''' Convert clicked again while a large base mod is unpacked stops unzip as well, so the
    ''' clean-up can delete base.
    ''' </summary>
    <Fact>
    Public Sub AbortWhileTheBaseIsUnpackedStopsUnzip()
        Using form As Form1 = NewForm(Folder())
            Dim namesAndTexts As New List(Of String)
            For i As Integer = 1 To 3000
                namesAndTexts.AddRange({"units/unit" & i & ".fbi", New String("u"c, 2000)})
            Next
            WriteZip(Path.Combine(Work, "big.sdz"), namesAndTexts.ToArray())
            form.txtBaseMod.Text = Path.Combine(Work, "big.sdz")
            ClickConvertUntil(form, Function() form.barConvertProgress.Value >= 10)
            form.btnConvert.PerformClick()
            Assert.Equal("Aborted", form.barConvertProgress.Caption)
            AssertCleanedUp()
        End Using
    End Sub

    ''' <summary>
    ''' Convert clicked again while the worker runs aborts it and clears up after it.
    ''' </summary>
    <Fact>
    Public Sub ConvertClickedAgainAborts()
        Using form As Form1 = NewForm(Folder("weapons", Folder("armfoo.tdf", Lines("[A]", "{", "}"), "armbar.tdf", Lines("[B]", "{", "}")), "anims", Folder(), "textures", Folder()))
            ' Abort once the base is unpacked and the worker's next update has waited half a second
            ' for this thread.
            ClickConvertUntil(form, Function() Directory.Exists(Application.StartupPath & "/units"))
            Threading.Thread.Sleep(500)
            Assert.Equal("Abort", form.btnConvert.Text)
            form.btnConvert.PerformClick()
            Assert.True(form.convertThread.Join(10000))
            ' The update the worker had left for the form's thread does not undo the abort.
            Application.DoEvents()
            Assert.Equal("Aborted", form.barConvertProgress.Caption)
            Assert.Equal(Color.Red, form.barConvertProgress.ColorProgressBar)
            Assert.Equal("old archive", File.ReadAllText(Target))
            Assert.Equal("Convert", form.btnConvert.Text)
            Assert.True(form.btnConvert.Enabled And form.btnAddFile.Enabled And form.txtMODName.Enabled And form.btnClose.Enabled)
            AssertCleanedUp()
        End Using
    End Sub
End Class
