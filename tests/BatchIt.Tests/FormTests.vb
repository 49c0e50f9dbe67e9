''' <summary>
''' The main window's tasks, run through the real Form as its handlers are joined. Every test
''' starts from a clean settings key and its own folder, and runs unregistered.
''' </summary>
Public Class FormTests
    Implements IDisposable

    ''' <summary>
    ''' Registry key under the current user where the form keeps its settings and License value; the
    ''' constructor and Dispose delete the whole tree, so each test starts with default settings and
    ''' no license.
    ''' </summary>
    Private Const KEY As String = "Software\Example Vendor\BatchIt!"
    ''' <summary>
    ''' Exact notice texts that an unregistered start is expected to show, in this order: the expiry
    ''' notice first, then the missing license.
    ''' </summary>
    Private Const EXPIRED As String = "This version has expired. Please download the latest version from http://vendor.example."
    Private Const NO_LICENSE As String = "License Code was not found. Please register FREE using the Register button and a valid License Code."
    ''' <summary>
    ''' Each test gets its own class instance and therefore its own random folder under the temp
    ''' path, so batch files never collide between tests.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' Set by Start, which can run twice in one test; Dispose then disposes only the latest window.
    ''' </summary>
    Private form As Form

    Public Sub New()
        ' Passing False means no exception is thrown when the key is already absent.
        Registry.CurrentUser.DeleteSubKeyTree(KEY, False)
        Directory.CreateDirectory(folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If form IsNot Nothing Then form.Dispose()
        ' Recursive delete removes every source and batch file the test wrote, including
        ' subfolders.
        Directory.Delete(folder, True)
        Registry.CurrentUser.DeleteSubKeyTree(KEY, False)
    End Sub

    ''' <summary>Shows a new main window and returns the notices it gave on start.</summary>
    Private Function Start() As List(Of String)
        form = New Form
        ' Show runs inside Modal.Answer so the start-up message boxes are answered with OK instead
        ' of blocking, and their texts come back in order.
        Return Modal.Answer(Sub() form.Show())
    End Function

    Private Function MakeFile(ByVal name As String, ByVal lines As IEnumerable(Of String)) As String
        Dim file = Path.Combine(folder, name)
        ' An empty sequence gives a zero-byte file, which the tests use as the empty source.
        IO.File.WriteAllLines(file, lines)
        Return file
    End Function

    ''' <summary>A header line and data lines "1" to count.</summary>
    Private Function MakeSource(ByVal count As Integer) As String
        ' Always named in.csv, so batches come out as in-N.csv; count 11 gives 12 lines: "id,name"
        ' then "1" to "11".
        Return MakeFile("in.csv", {"id,name"}.Concat(Enumerable.Range(1, count).Select(Function(i) i.ToString)))
    End Function

    Private Shared Sub Raise(ByVal target As Object, ByVal method As String, ByVal args As EventArgs)
        ' Calls the control's protected On* method to raise its event as a user would; a wrong
        ' name makes GetMethod return Nothing and Invoke then throws.
        target.GetType().GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, {args})
    End Sub

    ''' <summary>Types text into a box and presses Enter.</summary>
    Private Function EnterText(ByVal box As TextBox, ByVal text As String) As List(Of String)
        ' Text is set before Enter is raised, so the key handler sees the new value.
        box.Text = text
        Return Modal.Answer(Sub() Raise(box, "OnKeyDown", New KeyEventArgs(Keys.Enter)))
    End Function

    ''' <summary>Starts the window with a typed source of a header and count data lines.</summary>
    Private Sub StartWith(ByVal count As Integer, ByVal size As String)
        Start()
        EnterText(form.txtSourceFile, MakeSource(count))
        EnterText(form.txtBatchSize, size)
    End Sub

    Private Function Go(ByVal ParamArray replies() As Object) As List(Of String)
        ' Replies go to the boxes Go opens in order; any later box gets OK.
        Return Modal.Answer(Sub() form.cmdGo.PerformClick(), replies)
    End Function

    Private Function Batch(ByVal name As String) As String()
        ' Name is relative to the test folder, for example "out/part-1.csv".
        Return IO.File.ReadAllLines(Path.Combine(folder, name))
    End Function

    <Fact>
    Public Sub StartShowsDefaultsAndNotices()
        Assert.Equal({EXPIRED, NO_LICENSE}, Start())
        Assert.Equal("BatchIt! v3.01", form.Text)
        Assert.Equal("1000", form.txtBatchSize.Text)
        Assert.True(form.chbHeader.Checked)
        Assert.True(form.chbReplicateHeader.Checked)
        Assert.True(form.cmdRegister.Visible)
        Assert.False(form.cmdGo.Enabled)
    End Sub

    <Fact>
    Public Sub BrowseSourceCountsTheFileAndRefusesAnEmptyOne()
        Dim source = MakeSource(11)
        Start()
        ' The first captured text is the file dialog's name field, so Skip(1) leaves only
        ' messages; none should appear for a good file.
        Assert.Empty(Modal.Answer(Sub() form.cmdBrowseSource.PerformClick(), source).Skip(1))
        Assert.Equal("12 lines in file", form.lblRowCount.Text)
        Assert.Equal("id,name", form.lblFirstLineContent.Text)
        Assert.Equal(source, form.txtBatchFile.Text)
        Assert.Equal("1", form.txtBatches.Text)
        Assert.True(form.cmdGo.Enabled)

        ' Here the message follows the dialog text at index 1, and the batch field and Go are both
        ' cleared.
        Dim texts = Modal.Answer(Sub() form.cmdBrowseSource.PerformClick(), MakeFile("empty.csv", {}))
        Assert.Equal("Source File is empty. Please select another file.", texts(1))
        Assert.Equal("", form.txtBatchFile.Text)
        Assert.False(form.cmdGo.Enabled)
    End Sub

    <Fact>
    Public Sub TypedSourceIsCountedOrRefused()
        Start()
        Assert.Empty(EnterText(form.txtSourceFile, MakeSource(11)))
        Assert.Equal("12 lines in file", form.lblRowCount.Text)
        Assert.Equal("1", form.txtBatches.Text)

        ' A missing path gives one notice, a MistyRose box and a blank line count.
        Assert.Equal({"Source File does not exist. Please re-enter or select a valid text file."}, EnterText(form.txtSourceFile, Path.Combine(folder, "missing.csv")))
        Assert.Equal(Color.MistyRose, form.txtSourceFile.BackColor)
        Assert.Equal("", form.lblRowCount.Text)

        Assert.Equal({"Source File is empty. Please select another file."}, EnterText(form.txtSourceFile, MakeFile("empty.csv", {})))

        EnterText(form.txtSourceFile, MakeSource(11))
        ' Clearing the source gives no notice but resets the count, the batch count and Go.
        Assert.Empty(EnterText(form.txtSourceFile, ""))
        Assert.Equal("", form.lblRowCount.Text)
        Assert.Equal("", form.txtBatches.Text)
        Assert.False(form.cmdGo.Enabled)
    End Sub

    <Fact>
    Public Sub BrowseOutputShowsTheChoiceAndGoWritesThere()
        Start()
        ' Without a source the button refuses before any file dialog opens, so the one text is a
        ' message.
        Assert.Equal({"Please select a Source File first."}, Modal.Answer(Sub() form.cmdBrowseBatch.PerformClick()))
        EnterText(form.txtSourceFile, MakeSource(11))
        Dim chosen = Path.Combine(Directory.CreateDirectory(Path.Combine(folder, "out")).FullName, "part.csv")
        ' The chosen path is typed into the dialog's file name field and accepted.
        Modal.Answer(Sub() form.cmdBrowseBatch.PerformClick(), chosen)
        Assert.Equal(chosen, form.txtBatchFile.Text)
        ' Leaving the box makes the form take the path as the output base; batches get "-N" before
        ' the extension.
        Raise(form.txtBatchFile, "OnLeave", EventArgs.Empty)
        Go()
        ' One batch of 12 lines: the header and all 11 data lines.
        Assert.Equal(12, Batch("out/part-1.csv").Length)
    End Sub

    <Fact>
    Public Sub GoWritesBesideTheTypedOutputBase()
        Start()
        EnterText(form.txtSourceFile, MakeSource(11))
        Directory.CreateDirectory(Path.Combine(folder, "typed"))
        form.txtBatchFile.Text = Path.Combine(folder, "typed", "base.csv")
        Raise(form.txtBatchFile, "OnLeave", EventArgs.Empty)
        Assert.Equal({"1 batch files have been created."}, Go())
        Assert.Equal(12, Batch("typed/base-1.csv").Length)
        ' With an output base set, nothing is written beside the source.
        Assert.False(IO.File.Exists(Path.Combine(folder, "in-1.csv")))
    End Sub

    <Fact>
    Public Sub SizeAndCountFollowEachOther()
        Start()
        EnterText(form.txtSourceFile, MakeSource(10000))
        ' 10,000 data lines plus the header at the default size 1000 give 11 batches.
        Assert.Equal("11", form.txtBatches.Text)
        EnterText(form.txtBatches, "11")
        Assert.Equal("1000", form.txtBatchSize.Text)

        ' Ten lines split into six batches round the size up to 2.
        EnterText(form.txtSourceFile, MakeFile("ten.csv", Enumerable.Range(1, 10).Select(Function(i) i.ToString)))
        EnterText(form.txtBatches, "6")
        Assert.Equal("2", form.txtBatchSize.Text)
    End Sub

    <Fact>
    Public Sub ZeroBlankOrTextSizeDisablesGo()
        StartWith(11, "4")
        For Each entry In {"0", "", "abc"}
            ' Each bad entry starts from a valid size, so Go is known to be enabled before it.
            EnterText(form.txtBatchSize, "4")
            Assert.True(form.cmdGo.Enabled)
            EnterText(form.txtBatchSize, entry)
            Assert.Equal(Color.MistyRose, form.txtBatchSize.BackColor)
            ' The entry is passed as the failure message, naming which input failed.
            Assert.False(form.cmdGo.Enabled, entry)
        Next
    End Sub

    <Fact>
    Public Sub HeaderBoxRulesReplicate()
        Start()
        ' Unchecking the header unchecks and disables replicate; checking it again restores both.
        form.chbHeader.Checked = False
        Assert.False(form.chbReplicateHeader.Checked)
        Assert.False(form.chbReplicateHeader.Enabled)
        form.chbHeader.Checked = True
        Assert.True(form.chbReplicateHeader.Checked)
        Assert.True(form.chbReplicateHeader.Enabled)
    End Sub

    <Fact>
    Public Sub GoSplitsWithTheHeaderInEveryFile()
        StartWith(11, "4")
        ' 11 data lines at size 4 split 4, 4, 3, each file getting the header.
        Assert.Equal({"3 batch files have been created."}, Go())
        Assert.Equal({"id,name", "1", "2", "3", "4"}, Batch("in-1.csv"))
        Assert.Equal({"id,name", "5", "6", "7", "8"}, Batch("in-2.csv"))
        Assert.Equal({"id,name", "9", "10", "11"}, Batch("in-3.csv"))
    End Sub

    <Fact>
    Public Sub WithoutReplicateOrHeaderTheFirstLineIsNotRepeated()
        StartWith(11, "4")
        ' Without replicate the header is left out of every file, the first one included.
        form.chbReplicateHeader.Checked = False
        Go()
        Assert.Equal({"1", "2", "3", "4"}, Batch("in-1.csv"))
        Assert.Equal({"9", "10", "11"}, Batch("in-3.csv"))

        form.chbHeader.Checked = False
        ' Yes answers the delete prompt for the files the previous Go left; with no header,
        ' "id,name" counts as data, so 12 lines split 4, 4, 4 and the last file holds 8 to 11.
        Go(DialogResult.Yes)
        Assert.Equal({"id,name", "1", "2", "3"}, Batch("in-1.csv"))
        Assert.Equal({"8", "9", "10", "11"}, Batch("in-3.csv"))
    End Sub

    <Fact>
    Public Sub NumbersArePaddedToTheDigitsOfTheCount()
        StartWith(11, "1")
        ' Size 1 gives 11 files; the count has two digits, so numbers are padded to in-01 up to
        ' in-11.
        Assert.Equal({"11 batch files have been created."}, Go())
        Assert.Equal({"id,name", "1"}, Batch("in-01.csv"))
        Assert.Equal({"id,name", "11"}, Batch("in-11.csv"))
    End Sub

    <Fact>
    Public Sub AnExistingGroupIsDeletedOnlyAfterYes()
        StartWith(11, "4")
        ' A stray file matching the group pattern triggers the delete prompt.
        MakeFile("in-9.csv", {"old"})
        Assert.Equal({"Batch file group exists. Ok to delete?"}, Go(DialogResult.No))
        ' After No, only the stray file remains and no batches are written.
        Assert.Equal({"in-9.csv"}, Directory.GetFiles(folder, "in-*").Select(Function(f) Path.GetFileName(f)))

        Assert.Equal({"Batch file group exists. Ok to delete?", "3 batch files have been created."}, Go(DialogResult.Yes))
        ' Sorted because GetFiles gives no fixed order.
        Assert.Equal({"in-1.csv", "in-2.csv", "in-3.csv"}, Directory.GetFiles(folder, "in-*").Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
    End Sub

    <Fact>
    Public Sub UnregisteredRunStopsAtTheLineLimit()
        ' 5999 data lines at size 1000 stop after 5000 lines: the header plus data 1 to 4999, so
        ' the fifth file ends at "4999" and no sixth exists.
        StartWith(5999, "1000")
        Assert.Equal({"Unregistered version is limited to 5000 lines. Registration is FREE.",
                      "5 batch files created but only 5000 lines were processed because BatchIt! is not registered. Registration is FREE."}, Go())
        Assert.Equal("4999", Batch("in-5.csv").Last())
        Assert.False(IO.File.Exists(Path.Combine(folder, "in-6.csv")))
    End Sub

    <Fact>
    Public Sub RegisterRefusesWrongCodesAndStoresNothing()
        Start()
        ' Cancelling the first box shows its only text, the ten-digit code offered in its field.
        Dim offered = Modal.Answer(Sub() form.cmdRegister.PerformClick(), DialogResult.Cancel)
        Dim code = Assert.Single(offered)
        Assert.Matches("^[0-9]{10}$", code)

        ' Replies alternate with the texts: the code itself, then OK; "1", then OK; "2", then the
        ' default OK ends the third attempt.
        Dim texts = Modal.Answer(Sub() form.cmdRegister.PerformClick(), code, DialogResult.OK, "1", DialogResult.OK, "2")
        Assert.Equal({code, "You seem to have entered the Registration Code instead of the License Code. Please try again.",
                      code, "Invalid License Code. Please try again or contact the vendor.",
                      code, "Invalid License Code. Please contact the vendor. You can still use BatchIt! in unregistered mode."}, texts)
        ' No License value is written after the failed attempts.
        Assert.Null(Registry.GetValue("HKEY_CURRENT_USER\" + KEY, "License", Nothing))
        Assert.True(form.cmdRegister.Visible)
    End Sub

    <Fact>
    Public Sub StartReportsAWrongStoredLicense()
        ' A stored wrong code swaps the not-found notice for the invalid one; the expiry notice
        ' still comes first.
        Registry.CurrentUser.CreateSubKey(KEY).SetValue("License", "0000000000")
        Assert.Equal({EXPIRED, "License Code is invalid. Please re-register FREE using the Register button and a valid License Code."}, Start())
        Assert.True(form.cmdRegister.Visible)
    End Sub

    <Fact>
    Public Sub HelpButtonOpensTheInstructions()
        Start()
        ' Help opens without a modal loop, so it is found in OpenForms and must be disposed here,
        ' since Dispose only handles the main window.
        Raise(form, "OnHelpButtonClicked", New ComponentModel.CancelEventArgs)
        Dim help = Application.OpenForms.OfType(Of Help).Single()
        Assert.True(help.Visible)
        Assert.Contains("5,000 lines", help.txtInstructions.Text)
        help.Dispose()
    End Sub

    ' Mono's shell-execute cannot open a browser, so the system's refusal is what shows.
    <Fact>
    Public Sub WebSiteLinkAsksTheSystemToOpenThePage()
        Start()
        Dim texts = Modal.Answer(Sub() Raise(form.lblVisitWebSite, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(form.lblVisitWebSite.Links(0))))
        ' The pattern pins only the wrapper text, because the system's own message varies.
        Assert.Matches("^Error: .+ Please report it to the vendor\.$", Assert.Single(texts))
    End Sub

    <Fact>
    Public Sub ExitSavesSettingsThatTheNextStartReads()
        Start()
        ' 12345 is saved as 12300, a multiple of 100, while replicate's unchecked state is saved
        ' too.
        EnterText(form.txtBatchSize, "12345")
        form.chbReplicateHeader.Checked = False
        ' Exit shows no message and disposes the window.
        Assert.Empty(Modal.Answer(Sub() form.cmdExit.PerformClick()))
        Assert.True(form.IsDisposed)
        Assert.Equal("12300", Registry.CurrentUser.OpenSubKey(KEY).GetValue("BatchSize"))

        ' A second window reads the saved settings; the header box stays at its checked default.
        Start()
        Assert.Equal("12300", form.txtBatchSize.Text)
        Assert.True(form.chbHeader.Checked)
        Assert.False(form.chbReplicateHeader.Checked)
    End Sub

End Class
