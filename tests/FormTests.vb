Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports Xunit

' The forms share Mono's one Windows Forms driver, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The start and the list, count and DPI box, through the form's own handlers. The dialogs are
''' modal, so the handlers that follow them are called directly.
''' </summary>
Public Class FormTests

    ''' <summary>
    ''' Only a name is given, so the target method must be an instance method that is not public and
    ''' not overloaded. Otherwise GetMethod returns Nothing or throws. Subs return Nothing.
    ''' </summary>
    Friend Shared Function CallPrivate(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, args)
    End Function

    <Fact>
    Public Sub StartOpensAnEmptyMainWindow()
        ' OnCreateMainForm builds the start form and stores it in MainForm, which is read back
        ' through reflection.
        Dim app As New Global.TIFDPIConverter.My.MyApplication()
        CallPrivate(app, "OnCreateMainForm")
        Dim form As frmTIFFDPIConvertor = app.GetType().GetProperty("MainForm", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(app)
        Assert.Equal("TIF Image Bitmap Converter", form.Text)
        Assert.Equal(0, form.LstFiles.Items.Count)
        Assert.Equal("0", form.lbl_NoOfFiles.Text)
        Assert.Equal("600", form.txtDPI.Text)
        Assert.True(form.chkResize.Checked)
    End Sub

    <Fact>
    Public Sub FileChosenInTheDialogJoinsTheList()
        Dim form As New frmTIFFDPIConvertor()
        form.OpenFileDialog1.FileName = "/scans/page.tif"
        ' The handler takes the path from the dialog's FileName, so that is set first.
        CallPrivate(form, "OpenFileDialog1_FileOk", form.OpenFileDialog1, New CancelEventArgs())
        Assert.Equal("/scans/page.tif", form.LstFiles.Items(0))
        Assert.Equal("1", form.lbl_NoOfFiles.Text)
    End Sub

    <Fact>
    Public Sub FolderListsItsTifFilesAndThoseOfItsSubfolders()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Path.Combine(folder, "sub"))
        File.WriteAllText(Path.Combine(folder, "a.tif"), "")
        File.WriteAllText(Path.Combine(folder, "notes.txt"), "")
        File.WriteAllText(Path.Combine(folder, "sub", "b.tif"), "")
        Dim form As New frmTIFFDPIConvertor()
        ' An empty path adds nothing to the list.
        CallPrivate(form, "ListFolder", "")
        Assert.Equal(0, form.LstFiles.Items.Count)
        CallPrivate(form, "ListFolder", folder)
        ' Only .tif files are listed, and those in the subfolder come after the top folder's own.
        ' notes.txt is skipped.
        Assert.Equal({Path.Combine(folder, "a.tif"), Path.Combine(folder, "sub", "b.tif")}, form.LstFiles.Items.Cast(Of String)())
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub RemoveTakesTheSelectedEntryAndRemoveAllEmptiesTheList()
        Dim form As New frmTIFFDPIConvertor()
        For Each name As String In {"a.tif", "b.tif", "c.tif"}
            form.OpenFileDialog1.FileName = name
            CallPrivate(form, "OpenFileDialog1_FileOk", form.OpenFileDialog1, New CancelEventArgs())
        Next
        ' Index 1 is b.tif, the middle entry.
        form.LstFiles.SelectedIndex = 1
        CallPrivate(form, "BtnRemove_Click", form.BtnRemove, EventArgs.Empty)
        Assert.Equal({"a.tif", "c.tif"}, form.LstFiles.Items.Cast(Of String)())
        Assert.Equal("2", form.lbl_NoOfFiles.Text)
        CallPrivate(form, "btnRemoveAll_Click", form.btnRemoveAll, EventArgs.Empty)
        Assert.Equal(0, form.LstFiles.Items.Count)
        Assert.Equal("0", form.lbl_NoOfFiles.Text)
    End Sub

    <Fact>
    Public Sub DpiBoxTakesOnlyDigitsAndFallsBackTo600()
        Dim form As New frmTIFFDPIConvertor()
        ' A letter comes back as ChrW(0), so it is dropped. A digit and backspace (ChrW(8)) come
        ' back unchanged.
        For Each key As Char In {"a"c, "5"c, ChrW(8)}
            Dim e As New KeyPressEventArgs(key)
            CallPrivate(form, "txtDPI_KeyPress", form.txtDPI, e)
            Assert.Equal(If(key = "a"c, ChrW(0), key), e.KeyChar)
        Next
        form.txtDPI.Text = ""
        ' When the box loses focus while empty, it is filled with 600.
        CallPrivate(form, "txtDPI_LostFocus", form.txtDPI, EventArgs.Empty)
        Assert.Equal("600", form.txtDPI.Text)
    End Sub

End Class
