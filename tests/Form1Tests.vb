' Mono's Windows Forms and, in the conversion tests, the folders beside the program are shared,
' so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Form1Tests
    ''' <summary>
    ''' "+" is enabled only while name, version and description are non-empty and free of "=",
    ''' and the version has no space.
    ''' </summary>
    <Fact>
    Public Sub ModDetailsEnableAddFileOnlyWhenValid()
        Using form As New Form1
            Assert.False(form.btnAddFile.Enabled)
            form.txtMODName.Text = "My Mod"
            form.txtMODDescription.Text = "More units"
            Assert.True(form.btnAddFile.Enabled)
            form.txtMODVersion.Text = "1.0 beta"
            Assert.False(form.btnAddFile.Enabled)
            form.txtMODVersion.Text = "1.0"
            form.txtMODName.Text = "My=Mod"
            Assert.False(form.btnAddFile.Enabled)
            form.txtMODName.Text = "My Mod"
            form.txtMODDescription.Text = ""
            Assert.False(form.btnAddFile.Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' "-" removes the selected file, and nothing while none is selected. Convert needs a file and
    ''' both paths chosen, and the other steps are disabled once the list is empty.
    ''' </summary>
    <Fact>
    Public Sub RemovingFilesUpdatesTheSteps()
        Using form As New Form1
            form.Show()
            form.lstFiles.Items.AddRange({"a.ufo", "b.ufo", "c.ufo"})
            form.btnDelFile.Enabled = True
            form.txtSpringArchive.Text = "new.sdz"
            form.txtBaseMod.Text = "base.sdz"
            form.lstFiles.SelectedIndex = 0
            form.btnDelFile.PerformClick()
            Assert.Equal({"b.ufo", "c.ufo"}, form.lstFiles.Items.Cast(Of String)())
            Assert.True(form.btnConvert.Enabled)
            form.lstFiles.SelectedIndex = -1
            form.btnDelFile.PerformClick()
            Assert.Equal(2, form.lstFiles.Items.Count)
            form.txtBaseMod.Text = "<Select File>"
            form.lstFiles.SelectedIndex = 0
            form.btnDelFile.PerformClick()
            Assert.True(form.btnDelFile.Enabled)
            Assert.False(form.btnConvert.Enabled)
            form.lstFiles.SelectedIndex = 0
            form.btnDelFile.PerformClick()
            Assert.Empty(form.lstFiles.Items)
            Assert.False(form.btnDelFile.Enabled Or form.btnSelectSpring.Enabled Or form.btnSelectBaseMod.Enabled Or form.btnConvert.Enabled)
        End Using
    End Sub
End Class
