' Splits a line-oriented text file into numbered part files of a chosen line count, optionally
' copying the first line as a header into every part. The handlers share state through the
' g-prefixed fields: choosing a source (browse or typed path) counts its lines, UpdateBatchFields
' keeps lines-per-part and part count consistent with that total, and ValidateForm enables Go only
' when the fields pass. cmdGo_Click then rereads the source once and writes the parts next to the
' chosen destination name. Settings are loaded from the current user's registry hive at load and
' saved on closing. A license derived from the C: volume serial number lifts a cap on how many
' lines one run processes.
Imports System.ComponentModel
Imports System.IO
Imports System.Management
Imports System.Runtime
Imports Microsoft.Win32
Imports System.Collections.ObjectModel

Public Class Form

    Private Const APP_NAME As String = "BatchIt!"
    Private Const APP_VERSION As String = "3.01"
    ''' <summary>
    ''' Added to the drive serial to make the registration code and used as the divisor that turns
    ''' that code into the license code.
    ''' </summary>
    Private Const REG_KEY As ULong = 3141592654L
    Private Const ADMIN_CODE As String = "YOUR_ADMIN_CODE"
    ''' <summary>
    ''' Count of consumed source lines, header included, after which an unlicensed run stops.
    ''' </summary>
    Private Const UNREG_LIMIT As Integer = 5000
    Private Const DEFAULT_BATCH_SIZE As Integer = 1000
    Private Const DEFAULT_HEADER_CHECKED As Boolean = True
    Private Const DEFAULT_HEADER_REPLICATE As Boolean = True
    ''' <summary>
    ''' Full path including the hive name, the form that My.Computer.Registry.GetValue and SetValue
    ''' take.
    ''' </summary>
    Private Const REG_KEYPATH As String = "HKEY_CURRENT_USER\Software\Example Vendor\BatchIt!"
    Private Const REG_VERSION As String = "Version"
    Private Const REG_HASHEADER As String = "HasHeader"
    Private Const REG_ADDHEADER As String = "AddHeader"
    Private Const REG_BATCHSIZE As String = "BatchSize"
    Private Const REG_LICENSE As String = "License"
    Private Const APP_EXPIRY As Date = #12/31/2025#

    ''' <summary>
    ''' Set by LicenseValid at load or by a successful registration; its only effect is lifting
    ''' UNREG_LIMIT.
    ''' </summary>
    Private gbooLicensed As Boolean = False

    Private gstrSourceFile As String = ""
    Private gstrSourceFilePath As String = ""
    Private gstrSourceFileName As String = ""
    Private gstrSourceFileExt As String = ""
    ''' <summary>
    ''' Preview text shown under the line count; it holds the first non-empty line, because the
    ''' count loop keeps reading into it while it is still "".
    ''' </summary>
    Private gstrSourceFileFirstLine As String = ""
    Private gstrBatchFile As String = ""
    Private gstrBatchFilePath As String = ""
    Private gstrBatchFileName As String = ""
    ''' <summary>
    ''' Lines per part file; it is derived from the batch count when the user edits that instead.
    ''' </summary>
    Private glngBatchSize As Long = 0
    ''' <summary>
    ''' Number of part files as last computed; cmdGo_Click uses it only to choose the zero-padding
    ''' width of the part numbers.
    ''' </summary>
    Private glngBatches As Long = 1
    ''' <summary>
    ''' Total lines in the source, blank lines and header included; 0 means no usable file is
    ''' loaded, which relaxes some ValidateForm rules.
    ''' </summary>
    Private glngNumberOfLines As Long = 0
    ''' <summary>
    ''' Both header flags are copied from the check boxes when Go runs, not when the boxes change.
    ''' </summary>
    Private gbooHeader As Boolean = True
    Private gbooReplicateHeader As Boolean = True


    'Initialize on form load
    Private Sub Form_Load(ByVal sender As Object, _
                          ByVal e As System.EventArgs) Handles Me.Load

        Try
            Me.Text = APP_NAME + " v" + APP_VERSION
            ' Go stays disabled until a later ValidateForm call passes, which needs a loaded
            ' source file.
            cmdGo.Enabled = False
            ' Registry values come back as strings and are converted implicitly, since they are
            ' written as REG_SZ. GetValue gives Nothing while the key does not exist yet, so the
            ' defaults are applied again there.
            glngBatchSize = If(My.Computer.Registry.GetValue(REG_KEYPATH, REG_BATCHSIZE, DEFAULT_BATCH_SIZE), DEFAULT_BATCH_SIZE)
            txtBatchSize.Text = glngBatchSize.ToString
            ' Setting Checked raises chbHeader_CheckedChanged when the state changes, and that
            ' handler forces the replicate box to match; the replicate value is therefore read
            ' second so the stored choice wins.
            chbHeader.Checked = If(My.Computer.Registry.GetValue(REG_KEYPATH, REG_HASHEADER, DEFAULT_HEADER_CHECKED), DEFAULT_HEADER_CHECKED)
            chbReplicateHeader.Checked = If(My.Computer.Registry.GetValue(REG_KEYPATH, REG_ADDHEADER, DEFAULT_HEADER_REPLICATE), DEFAULT_HEADER_REPLICATE)
            tip.SetToolTip(cmdBrowseSource, "Browse for file")
            tip.SetToolTip(cmdBrowseBatch, "Browse for file")
            tip.SetToolTip(cmdRegister, "Registration is free!")
            ' The expiry check only shows messages: a warning once the expiry date is a month away
            ' or less, a notice after it, and loading continues either way.
            If Today <= APP_EXPIRY Then
                If Today.AddMonths(1) >= APP_EXPIRY Then MsgBox("This version will expire on " + APP_EXPIRY.ToShortDateString + ". Please download the latest version from http://vendor.example.", vbOKOnly, APP_NAME)
            Else
                MsgBox("This version has expired. Please download the latest version from http://vendor.example.", vbOKOnly, APP_NAME)
            End If
            ' LicenseValid shows its own message when no code is stored or the stored code does
            ' not match, so an unregistered user sees one at every start.
            If LicenseValid() Then
                gbooLicensed = True
                cmdRegister.Visible = False
            End If
        Catch exception As Exception
            MsgBox("Error: " + exception.Message + " Please report it to the vendor.", vbOKOnly, APP_NAME)
        Finally
        End Try

    End Sub

    'Choose source file
    Private Sub cmdBrowseSource_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles cmdBrowseSource.Click

        Dim dlgSourceFile As OpenFileDialog = Nothing
        Dim streSourceFile As StreamReader = Nothing

        Try
            dlgSourceFile = New OpenFileDialog
            With dlgSourceFile
                .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                .Filter = "Text Files (*.csv; *.txt)|*.csv;*.txt|All Files (*.*)|*.*"
                .Title = "Select a Text File"
                .RestoreDirectory = True
                If .ShowDialog() = DialogResult.OK Then
                    gstrSourceFile = .FileName
                    txtSourceFile.Text = gstrSourceFile
                    ' The destination defaults to the source path, so the parts land beside the
                    ' source with a "-N" suffix on its base name.
                    gstrBatchFile = gstrSourceFile
                    txtBatchFile.Text = gstrBatchFile
                    'Read source file for attributes and row count
                    streSourceFile = My.Computer.FileSystem.OpenTextFileReader(gstrSourceFile)
                    Me.Cursor = Cursors.WaitCursor
                    lblRowCount.Text = "Checking file ..."
                    ' DoEvents lets the wait cursor and label repaint before the counting loop
                    ' blocks the UI thread.
                    Application.DoEvents()
                    glngNumberOfLines = 0
                    gstrSourceFileFirstLine = ""
                    ' Every line is counted, blank ones included, so the total matches the number
                    ' of ReadLine calls cmdGo_Click will make.
                    Do While Not streSourceFile.EndOfStream
                        If gstrSourceFileFirstLine = "" Then
                            gstrSourceFileFirstLine = streSourceFile.ReadLine
                        Else
                            streSourceFile.ReadLine()
                        End If
                        glngNumberOfLines += 1
                    Loop
                    streSourceFile.Close()
                    streSourceFile = Nothing
                    Me.Cursor = Cursors.Default
                    Application.DoEvents()
                    If glngNumberOfLines > 0 Then
                        lblRowCount.Text = Format(glngNumberOfLines, "#,##0") + " lines in file"
                        lblFirstLineContent.Text = gstrSourceFileFirstLine
                        ' Recomputes the part count from the size box against the new total, e.g.
                        ' 2,500 lines at size 1,000 gives 3.
                        UpdateBatchFields(txtBatchSize.Name)
                        txtSourceFile.BackColor = Color.Empty
                    Else
                        ' An empty file clears the count, preview and destination so ValidateForm
                        ' disables Go.
                        MsgBox("Source File is empty. Please select another file.", vbOKOnly, APP_NAME)
                        lblRowCount.Text = ""
                        lblFirstLineContent.Text = ""
                        glngNumberOfLines = 0
                        txtBatches.Text = ""
                        glngBatches = 0
                        txtBatchFile.Text = ""
                        gstrBatchFile = ""
                        txtSourceFile.BackColor = Color.MistyRose
                        txtSourceFile.Focus()
                    End If
                End If
            End With
            ' Runs even when the dialog was cancelled, so the Go button reflects the current
            ' fields.
            ValidateForm()
            Me.Update()
        Catch exception As Exception
            ' On failure the size and count are cleared and Go is disabled directly, since
            ' ValidateForm is not reached.
            txtBatchSize.Text = ""
            glngBatchSize = 0
            txtBatches.Text = ""
            glngBatches = 0
            lblRowCount.Text = ""
            cmdGo.Enabled = False
            Me.Cursor = Cursors.Default
            MsgBox("Error: " + exception.Message + " Please report it to the vendor.", vbOKOnly, APP_NAME)
        Finally
            If Not dlgSourceFile Is Nothing Then dlgSourceFile = Nothing
            ' Closes the reader when the count loop threw before its own Close ran.
            If Not streSourceFile Is Nothing Then
                streSourceFile.Close()
                streSourceFile = Nothing
            End If
        End Try

    End Sub

    'Choose batch file
    Private Sub cmdBrowseBatch_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles cmdBrowseBatch.Click

        Dim dlgBatchFile As SaveFileDialog = Nothing

        Try
            dlgBatchFile = New SaveFileDialog
            If gstrSourceFile <> "" Then
                ' Mid from position 2 drops the leading dot, so ".csv" gives "csv"; a name without
                ' extension gives "".
                gstrSourceFileExt = Mid(IO.Path.GetExtension(gstrSourceFile), 2)
                With dlgBatchFile
                    .Filter = "Text Files (*." + gstrSourceFileExt + ")|*." + gstrSourceFileExt + "|All Files (*.*)|*.*"
                    .Title = "Select a Destination and File Name"
                    .FileName = gstrSourceFile
                    ' The chosen name is only a base for "-N" part names, so no overwrite prompt;
                    ' existing parts are handled when Go runs.
                    .OverwritePrompt = False
                    .RestoreDirectory = True
                    If .ShowDialog() = DialogResult.OK Then
                        gstrBatchFile = .FileName
                        txtBatchFile.Text = gstrBatchFile
                        gstrBatchFilePath = StrReverse(Replace(StrReverse(gstrBatchFile), "*", "*", InStr(StrReverse(gstrBatchFile), IO.Path.DirectorySeparatorChar), -1))
                        gstrBatchFileName = Replace(gstrBatchFile, "*", "*", InStrRev(gstrBatchFile, IO.Path.DirectorySeparatorChar) + 1, -1)
                        ' Cuts at the last dot by reversing: "out.part.csv" reversed is
                        ' "vsc.trap.tuo", the first "." is at 4, keeping from 5 gives "trap.tuo",
                        ' reversed "out.part"; with no dot InStr gives 0 and the whole name is
                        ' kept.
                        gstrBatchFileName = StrReverse(Replace(StrReverse(gstrBatchFileName), "*", "*", InStr(StrReverse(gstrBatchFileName), ".") + 1, -1))
                    End If
                End With
            Else
                MsgBox("Please select a Source File first.", vbOKOnly, APP_NAME)
                txtSourceFile.Focus()
            End If
            ValidateForm()
            Me.Update()
        Catch exception As Exception
            MsgBox("Error: " + exception.Message + " Please report it to the vendor.", vbOKOnly, APP_NAME)
        Finally
            If Not dlgBatchFile Is Nothing Then dlgBatchFile = Nothing
        End Try
    End Sub

    'Generate batch files
    Private Sub cmdGo_Click(ByVal sender As System.Object, _
                         ByVal e As System.EventArgs) Handles cmdGo.Click

        Dim strFiles As ReadOnlyCollection(Of String)
        Dim streSourceFile As StreamReader = Nothing
        Dim streBatchFile As StreamWriter = Nothing
        Dim intBatchFileNamePadding As Integer
        ' Number of the part being written; it ends as the count of parts started, which the final
        ' message reports.
        Dim lngBatchFileNumber As Long = 1
        Dim lngLineCounter As Long = 0
        ' Counts every source line consumed, header included; drives both the progress bar and the
        ' unlicensed cap.
        Dim lngProgressCounter As Long = 0
        Dim strHeader As String = ""
        Dim strLine As String = ""
        Dim i As Integer = 0

        Try
            If gstrSourceFile <> "" Then
                gstrSourceFileExt = Mid(IO.Path.GetExtension(gstrSourceFile), 2)
                ' Replace with an empty count starts its result at the given position, so
                ' replacing "*" with "*" acts as Mid. Reversing and cutting at the first folder
                ' separator keeps the folder with its trailing separator: "C:\data\in.csv" gives "C:\data\".
                gstrSourceFilePath = StrReverse(Replace(StrReverse(gstrSourceFile), "*", "*", InStr(StrReverse(gstrSourceFile), IO.Path.DirectorySeparatorChar), -1))
                ' Takes everything after the last folder separator: "C:\data\in.csv" gives "in.csv".
                gstrSourceFileName = Replace(gstrSourceFile, "*", "*", InStrRev(gstrSourceFile, IO.Path.DirectorySeparatorChar) + 1, -1)
                ' Strips the extension from the last dot, as described for the destination name in
                ' cmdBrowseBatch_Click.
                gstrSourceFileName = StrReverse(Replace(StrReverse(gstrSourceFileName), "*", "*", InStr(StrReverse(gstrSourceFileName), ".") + 1, -1))
                ' CheckState converts to Boolean as False only for Unchecked; Checked and
                ' Indeterminate both give True.
                gbooHeader = chbHeader.CheckState
                gbooReplicateHeader = chbReplicateHeader.CheckState
                ' The destination folder and base name are derived again here from gstrBatchFile,
                ' so a path typed into the box (copied on Leave) is used even without the save
                ' dialog.
                gstrBatchFilePath = StrReverse(Replace(StrReverse(gstrBatchFile), "*", "*", InStr(StrReverse(gstrBatchFile), IO.Path.DirectorySeparatorChar), -1))
                gstrBatchFileName = Replace(gstrBatchFile, "*", "*", InStrRev(gstrBatchFile, IO.Path.DirectorySeparatorChar) + 1, -1)
                gstrBatchFileName = StrReverse(Replace(StrReverse(gstrBatchFileName), "*", "*", InStr(StrReverse(gstrBatchFileName), ".") + 1, -1))
                ' Digit count of the part total, used to zero-pad part numbers so they sort: 120
                ' parts gives Log10 2.08, floor 2, plus 1 is 3, so names run "-001" to "-120".
                intBatchFileNamePadding = CInt(Math.Floor(Math.Log10(glngBatches))) + 1

                If My.Computer.FileSystem.FileExists(gstrSourceFile) Then

                    'Check if batch files already exist
                    strFiles = My.Computer.FileSystem.GetFiles(gstrBatchFilePath, FileIO.SearchOption.SearchTopLevelOnly, _
                        gstrBatchFileName + "-*." + gstrSourceFileExt)
                    If strFiles.Count > 0 Then
                        If MsgBox("Batch file group exists. Ok to delete?", MsgBoxStyle.YesNo, APP_NAME) = MsgBoxResult.Yes Then
                            Me.Cursor = Cursors.WaitCursor
                            Application.DoEvents()
                            Do While i < strFiles.Count
                                My.Computer.FileSystem.DeleteFile(strFiles(i))
                                i += 1
                            Loop
                            Me.Cursor = Cursors.Default
                            Application.DoEvents()
                        Else
                            ' Declining leaves the existing files untouched and stops before the
                            ' source is opened.
                            Exit Sub
                        End If
                    End If

                    pbrProgressBar.Value = 0
                    ' Orange while running; it becomes gold on completion or dark red when the
                    ' unlicensed cap cut the run short.
                    pbrProgressBar.ForeColor = Color.DarkOrange

                    'Read source file and generate batch files
                    streSourceFile = My.Computer.FileSystem.OpenTextFileReader(gstrSourceFile)
                    Me.Cursor = Cursors.WaitCursor
                    Application.DoEvents()
                    Do While Not streSourceFile.EndOfStream

                        'Check if this should be in a new batch file
                        If lngLineCounter >= glngBatchSize Then
                            lngBatchFileNumber += 1
                            lngLineCounter = 0
                        End If

                        'Start a new batch file
                        lngLineCounter += 1
                        strLine = streSourceFile.ReadLine()
                        ' Only the very first line of the run can be the header: it is kept in
                        ' strHeader, the next line becomes the first data line and the extra read
                        ' is counted in progress but not in lngLineCounter, so each part still
                        ' holds glngBatchSize data lines.
                        If lngBatchFileNumber = 1 AndAlso lngLineCounter = 1 AndAlso gbooHeader Then
                            strHeader = strLine
                            strLine = streSourceFile.ReadLine()
                            lngProgressCounter += 1
                        End If
                        ' Each part opens on its first line with append False, overwriting any
                        ' same-named file: folder "C:\out\", base "data", part 7, padding 3 and
                        ' extension "csv" give "C:\out\data-007.csv".
                        If lngLineCounter = 1 Then
                            streBatchFile = My.Computer.FileSystem.OpenTextFileWriter(gstrBatchFilePath + _
                                gstrBatchFileName + "-" + lngBatchFileNumber.ToString.PadLeft(intBatchFileNamePadding, "0"c) + _
                                "." + gstrSourceFileExt, False)
                            ' strHeader is still "" when the header box is unchecked, but
                            ' chbHeader_CheckedChanged unchecks replication in that case, so no
                            ' empty line is written.
                            If gbooReplicateHeader Then streBatchFile.WriteLine(strHeader)
                        End If

                        'Put a line into this batch file
                        If (lngLineCounter < glngBatchSize) And (Not streSourceFile.EndOfStream) Then
                            streBatchFile.WriteLine(strLine)
                        Else
                            'This line finishes a batch file
                            streBatchFile.Write(strLine)
                            streBatchFile.Close()
                            streBatchFile = Nothing
                        End If

                        'Update progress bar
                        lngProgressCounter += 1
                        ' The bar moves only after a gain of 2 percentage points, limiting
                        ' repaints and DoEvents calls: 10,000 lines updates roughly every 200
                        ' lines.
                        If CInt(100 * (lngProgressCounter / glngNumberOfLines)) >= pbrProgressBar.Value + 2 Then
                            pbrProgressBar.Value = 100 * lngProgressCounter / glngNumberOfLines
                            Application.DoEvents()
                        End If

                        'Check if unregistered
                        If (Not gbooLicensed) AndAlso (lngProgressCounter >= UNREG_LIMIT) Then
                            MsgBox("Unregistered version is limited to " + UNREG_LIMIT.ToString + " lines. Registration is FREE.", vbOKOnly, APP_NAME)
                            pbrProgressBar.Value = 100
                            Exit Do
                        End If

                    Loop
                    streSourceFile.Close()
                    streSourceFile = Nothing
                    ' Repeats the cap test after the loop to choose the closing colour and
                    ' message; And evaluates both sides but gives the same result as AndAlso here.
                    If (Not gbooLicensed) And (lngProgressCounter >= UNREG_LIMIT) Then
                        pbrProgressBar.ForeColor = Color.FromArgb(255, 192, 0, 0)
                        MsgBox(lngBatchFileNumber & " batch files created but only " + UNREG_LIMIT.ToString + " lines were processed because BatchIt! is not registered. Registration is FREE.", vbOKOnly, APP_NAME)
                    Else
                        pbrProgressBar.ForeColor = Color.Gold
                        ' Example: 2,501 lines with a header and size 1,000 consume the header,
                        ' then write parts of 1,000, 1,000 and 500 data lines, reporting 3.
                        MsgBox(lngBatchFileNumber & " batch files have been created.", vbOKOnly, APP_NAME)
                    End If
                Else
                    ' Reached when the file was removed or renamed after it was chosen.
                    MsgBox("Source File does not exist.", vbOKOnly, APP_NAME)
                    txtSourceFile.BackColor = Color.MistyRose
                    txtSourceFile.Focus()
                    cmdGo.Enabled = False
                End If
            Else
                MsgBox("Please select a Source File.", vbOKOnly, APP_NAME)
                txtSourceFile.BackColor = Color.MistyRose
                txtSourceFile.Focus()
                cmdGo.Enabled = False
            End If
            Me.Cursor = Cursors.Default
            Application.DoEvents()
        Catch exception As Exception
            Me.Cursor = Cursors.Default
            MsgBox("Error: " + exception.Message + " Please report it to the vendor.", vbOKOnly, APP_NAME)
        Finally
            ' Closes whichever streams are still open after an exception; the cancel exit at the
            ' delete prompt happens before either is opened.
            If Not streSourceFile Is Nothing Then
                streSourceFile.Close()
                streSourceFile = Nothing
            End If
            If Not streBatchFile Is Nothing Then
                streBatchFile.Close()
                streBatchFile = Nothing
            End If
        End Try

    End Sub

    'Register
    Private Sub cmdRegister_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) Handles cmdRegister.Click

        ' Allows up to three entries of a license code before giving up.
        Dim intCounters As Integer = 3
        Dim strRegistrationCode As String
        Dim strLicenseCode As String
        strRegistrationCode = ""
        strLicenseCode = ""

        Try
            ' Derived from the C: volume serial, so it differs between machines; it is passed as
            ' the InputBox default so the user can copy it.
            strRegistrationCode = GenerateRegistrationCode()
            Do Until intCounters <= 0
                intCounters -= 1
                strLicenseCode = InputBox("Copy the Registration Code below and go to http://vendor.example/index.php?page=batchitreg." + vbNewLine + vbNewLine + _
                    "Enter the Code and your details and click ""Register"". " + _
                    "You will receive a License Code by return email." + vbNewLine + vbNewLine + _
                    "Enter your License Code below to complete Registration.", "Register", strRegistrationCode)
                ' InputBox returns "" both on Cancel and on an empty entry, and both end
                ' registration.
                If strLicenseCode = "" Then
                    Exit Sub
                ElseIf strLicenseCode = strRegistrationCode Then
                    If MsgBox("You seem to have entered the Registration Code instead of the License Code. Please try again.", MsgBoxStyle.OkCancel, APP_NAME) = MsgBoxResult.Ok Then
                        Continue Do
                    Else
                        Exit Sub
                    End If
                ElseIf strLicenseCode = GenerateLicenseCode() Or strLicenseCode = ADMIN_CODE Then
                    gbooLicensed = True
                    My.Computer.Registry.SetValue(REG_KEYPATH, REG_LICENSE, strLicenseCode, RegistryValueKind.String)
                    My.Computer.Registry.SetValue(REG_KEYPATH, REG_VERSION, APP_VERSION, RegistryValueKind.String)
                    MsgBox("Congratulations. You have successfully registered BatchIt!", vbOKOnly, APP_NAME)
                    cmdRegister.Visible = False
                    Exit Sub
                ElseIf intCounters <> 0 Then
                    If MsgBox("Invalid License Code. Please try again or contact the vendor.", MsgBoxStyle.OkCancel, APP_NAME) = MsgBoxResult.Ok Then
                        Continue Do
                    Else
                        Exit Sub
                    End If
                Else
                    MsgBox("Invalid License Code. Please contact the vendor. You can still use BatchIt! in unregistered mode.", vbOKOnly, APP_NAME)
                End If
            Loop
        Catch exception As Exception
            MsgBox("Error: " + exception.Message + " Please report it to the vendor.", vbOKOnly, APP_NAME)
        Finally
        End Try

    End Sub

    'Instructions
    Private Sub Form_HelpButtonClicked(ByVal sender As Object, _
                                  ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked

        Try
            ' Shows the default instance of the Help form without blocking this form.
            My.Forms.Help.Visible = True
        Catch exception As Exception
            MsgBox("Error: " + exception.Message + " Please report it to the vendor.", vbOKOnly, APP_NAME)
        Finally
        End Try

    End Sub

    'Exit
    Private Sub cmdExit_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles cmdExit.Click

        Try
            ' Close raises Closing, so settings are saved by Form_Close on this path too.
            Me.Close()
        Catch exception As Exception
            MsgBox("Error: " + exception.Message + " Please report it to the vendor.", vbOKOnly, APP_NAME)
        Finally
        End Try

    End Sub

    'Cleanup
    Private Sub Form_Close(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Closing

        Dim strSearchPath As String = ""
        Dim intPower As Integer = 0

        Try

            'Save settings in registry
            If txtBatchSize.Text <> "" Then
                ' The size is saved only when it is a positive number; other text leaves the
                ' previous registry value.
                If IsNumeric(txtBatchSize.Text) Then
                    If CInt(txtBatchSize.Text) > 0 Then
                        ' Rounds the size to three significant digits before saving: "12345" gives
                        ' power 2, 123.45 rounds to 123, saved as 12300; "250" gives power 0 and
                        ' stays 250; "5" gives power -2, 500 times 0.01, still 5.
                        intPower = txtBatchSize.Text.Length - 3
                        My.Computer.Registry.SetValue(REG_KEYPATH, REG_BATCHSIZE, CLng(Math.Round(CDbl(txtBatchSize.Text) / (10 ^ intPower), 0) * (10 ^ intPower)).ToString, RegistryValueKind.String)
                    End If
                End If
            End If
            ' Boolean.ToString writes "True" or "False", which Form_Load converts back implicitly.
            My.Computer.Registry.SetValue(REG_KEYPATH, REG_HASHEADER, chbHeader.Checked.ToString, RegistryValueKind.String)
            My.Computer.Registry.SetValue(REG_KEYPATH, REG_ADDHEADER, chbReplicateHeader.Checked.ToString, RegistryValueKind.String)

        Catch exception As Exception
            MsgBox("Error: " + exception.Message + " Please report it to the vendor.", vbOKOnly, APP_NAME)
        Finally
        End Try

    End Sub

    'Set replicate header checkbox
    Private Sub chbHeader_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chbHeader.CheckedChanged
        Try
            ' Replication follows the header box on every change: with no header there is nothing
            ' to copy, so it is cleared and locked, and re-checking the header always re-checks
            ' replication, dropping any earlier choice.
            If chbHeader.CheckState = CheckState.Unchecked Then
                chbReplicateHeader.CheckState = CheckState.Unchecked
                chbReplicateHeader.Enabled = False
            Else
                chbReplicateHeader.CheckState = CheckState.Checked
                chbReplicateHeader.Enabled = True
            End If
            ' The Go button is re-evaluated because the header state changed.
            ValidateForm()
        Catch exception As Exception
            MsgBox("Error: " + exception.Message + " Please report it to the vendor.", vbOKOnly, APP_NAME)
        Finally
        End Try
    End Sub

    'Visit website
    Private Sub lblVisitWebSite_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblVisitWebSite.LinkClicked
        Try
            Process.Start("http://vendor.example/index.php?page=batchit")
        Catch exception As Exception
            MsgBox("Error: " + exception.Message + " Please report it to the vendor.", vbOKOnly, APP_NAME)
        Finally
        End Try
    End Sub

    'Select all on source file box click
    Private Sub txtSourceFile_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSourceFile.Enter
        Try
            ' Places the caret at the end so a long path shows its file name instead of its
            ' folder.
            txtSourceFile.SelectionStart = txtSourceFile.Text.Length
        Catch exception As Exception
            MsgBox("Error: " + exception.Message + " Please report it to the vendor.", vbOKOnly, APP_NAME)
        Finally
        End Try
    End Sub

    'Calc values for source file
    Private Sub txtSourceFile_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSourceFile.Leave
        Try
            RetrieveSourceFileInfo()
        Catch exception As Exception
            MsgBox("Error: " + exception.Message + " Please report it to the vendor.", vbOKOnly, APP_NAME)
        Finally
        End Try
    End Sub

    'Capture Return and Ctrl-A key events
    'Calc values for source file
    Private Sub txtSourceFile_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSourceFile.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                ' SuppressKeyPress keeps Enter and Ctrl+A from reaching the text box; Enter
                ' commits the path at once instead of waiting for Leave.
                e.SuppressKeyPress = True
                e.Handled = True
                txtSourceFile.SelectionStart = txtSourceFile.Text.Length
                RetrieveSourceFileInfo()
            ElseIf (e.Control And (e.KeyCode = Keys.A)) Then
                e.SuppressKeyPress = True
                e.Handled = True
                txtSourceFile.SelectAll()
            Else
                e.Handled = False
            End If
        Catch exception As Exception
            MsgBox("Error: " + exception.Message + " Please report it to the vendor.", vbOKOnly, APP_NAME)
        Finally
        End Try
    End Sub

    'Capture Return and Ctrl-A key events
    Private Sub txtBatchFile_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBatchFile.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                e.SuppressKeyPress = True
                e.Handled = True
                txtBatchFile.SelectionStart = txtBatchFile.Text.Length
            ElseIf (e.Control And (e.KeyCode = Keys.A)) Then
                e.SuppressKeyPress = True
                e.Handled = True
                txtBatchFile.SelectAll()
            Else
                e.Handled = False
            End If
        Catch exception As Exception
            MsgBox("Error: " + exception.Message + " Please report it to the vendor.", vbOKOnly, APP_NAME)
        Finally
        End Try
    End Sub

    'Select all on batch file box click
    Private Sub txtBatchFile_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBatchFile.Enter
        Try
            txtBatchFile.SelectionStart = txtBatchFile.Text.Length
        Catch exception As Exception
            MsgBox("Error: " + exception.Message + " Please report it to the vendor.", vbOKOnly, APP_NAME)
        Finally
        End Try
    End Sub

    'Transfer box value to variable
    Private Sub txtBatchFile_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBatchFile.Leave
        Try
            ' Only non-emptiness is checked here through ValidateForm; whether the folder exists
            ' is only found when Go runs.
            gstrBatchFile = txtBatchFile.Text
            ValidateForm()
        Catch exception As Exception
            MsgBox("Error: " + exception.Message + " Please report it to the vendor.", vbOKOnly, APP_NAME)
        Finally
        End Try
    End Sub

    'Capture Return and Ctrl-A key events
    'Set record counts
    Private Sub txtBatchSize_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBatchSize.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                e.SuppressKeyPress = True
                e.Handled = True
                txtBatchSize.SelectionStart = txtBatchSize.Text.Length
                ' Pressing Enter recalculates now; leaving the box afterwards calls
                ' UpdateBatchFields again with the same text and gives the same result.
                UpdateBatchFields(txtBatchSize.Name)
            ElseIf (e.Control And (e.KeyCode = Keys.A)) Then
                e.SuppressKeyPress = True
                e.Handled = True
                txtBatchSize.SelectAll()
            Else
                e.Handled = False
            End If
        Catch exception As Exception
            MsgBox("Error: " + exception.Message + " Please report it to the vendor.", vbOKOnly, APP_NAME)
        Finally
        End Try
    End Sub

    'Capture Return and Ctrl-A key events
    'Set record counts
    Private Sub txtBatches_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBatches.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                e.SuppressKeyPress = True
                e.Handled = True
                txtBatches.SelectionStart = Len(txtBatches.Text)
                ' Updates the size from the count; UpdateBatchFields skips the work when the count
                ' text is unchanged.
                UpdateBatchFields(txtBatches.Name)
            ElseIf (e.Control And (e.KeyCode = Keys.A)) Then
                e.SuppressKeyPress = True
                e.Handled = True
                txtBatches.SelectAll()
            Else
                e.Handled = False
            End If
        Catch exception As Exception
            MsgBox("Error: " + exception.Message + " Please report it to the vendor.", vbOKOnly, APP_NAME)
        Finally
        End Try
    End Sub

    'Set record counts
    Private Sub txtBatchSize_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBatchSize.Leave
        Try
            UpdateBatchFields(txtBatchSize.Name)
        Catch exception As Exception
            MsgBox("Error: " + exception.Message + " Please report it to the vendor.", vbOKOnly, APP_NAME)
        Finally
        End Try
    End Sub

    'Set record counts
    Private Sub txtBatches_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBatches.Leave
        Try
            UpdateBatchFields(txtBatches.Name)
        Catch exception As Exception
            MsgBox("Error: " + exception.Message + " Please report it to the vendor.", vbOKOnly, APP_NAME)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Counts the lines of a typed source path and refreshes the same fields the browse handler
    ''' does, clearing them when the path is empty, missing or names an empty file.
    ''' </summary>
    Private Sub RetrieveSourceFileInfo()

        Dim streSourceFile As StreamReader = Nothing

        Try
            If txtSourceFile.Text <> "" Then
                ' The file is reread only when the text differs from the stored path, so leaving
                ' the box unchanged, or after a browse set both, does not recount.
                If txtSourceFile.Text <> gstrSourceFile Then
                    ' Stored before the existence check, so the same missing path is not reported
                    ' again until the text changes.
                    gstrSourceFile = txtSourceFile.Text
                    If My.Computer.FileSystem.FileExists(txtSourceFile.Text) Then
                        'Read source file for row count
                        Me.Cursor = Cursors.WaitCursor
                        streSourceFile = My.Computer.FileSystem.OpenTextFileReader(gstrSourceFile)
                        glngNumberOfLines = 0
                        gstrSourceFileFirstLine = ""
                        Do While Not streSourceFile.EndOfStream
                            ' Holds the first non-empty line for the preview label, as the browse does.
                            If gstrSourceFileFirstLine = "" Then gstrSourceFileFirstLine = streSourceFile.ReadLine() Else streSourceFile.ReadLine()
                            glngNumberOfLines += 1
                        Loop
                        streSourceFile.Close()
                        streSourceFile = Nothing
                        Me.Cursor = Cursors.Default
                        If glngNumberOfLines > 0 Then
                            lblRowCount.Text = Format(glngNumberOfLines, "#,##0") + " lines in file"
                            lblFirstLineContent.Text = gstrSourceFileFirstLine
                            ' The literal "Infinity" is rejected separately, as it may pass
                            ' IsNumeric yet cannot be stored in a Long.
                            If IsNumeric(txtBatchSize.Text) And Not (txtBatchSize.Text = "Infinity") Then
                                ' The implicit conversion to Long rounds a fractional size, e.g.
                                ' "1500.6" becomes 1501.
                                glngBatchSize = txtBatchSize.Text
                                If CLng(txtBatchSize.Text) > 0 Then
                                    ' Part count is the lines divided by the size, rounded up:
                                    ' 2,500 / 1,000 = 2.5 gives 3.
                                    txtBatches.Text = Math.Ceiling(glngNumberOfLines / glngBatchSize).ToString
                                    glngBatches = txtBatches.Text
                                Else
                                    txtBatches.Text = ""
                                    glngBatches = 0
                                End If
                            End If
                            ' A newly accepted source always resets the destination to its own
                            ' path.
                            gstrBatchFile = gstrSourceFile
                            txtBatchFile.Text = gstrBatchFile
                            txtSourceFile.BackColor = Color.Empty
                        Else
                            MsgBox("Source File is empty. Please select another file.", vbOKOnly, APP_NAME)
                            lblRowCount.Text = ""
                            lblFirstLineContent.Text = ""
                            glngNumberOfLines = 0
                            txtBatches.Text = ""
                            glngBatches = 0
                            txtBatchFile.Text = ""
                            gstrBatchFile = ""
                            txtSourceFile.BackColor = Color.MistyRose
                            txtSourceFile.Focus()
                        End If
                    Else
                        MsgBox("Source File does not exist. Please re-enter or select a valid text file.", vbOKOnly, APP_NAME)
                        lblRowCount.Text = ""
                        lblFirstLineContent.Text = ""
                        glngNumberOfLines = 0
                        txtBatches.Text = ""
                        glngBatches = 0
                        txtBatchFile.Text = ""
                        gstrBatchFile = ""
                        txtSourceFile.BackColor = Color.MistyRose
                        txtSourceFile.Focus()
                    End If
                End If
            Else
                ' A blank box clears all derived state and marks the box, but leaves focus where
                ' it is.
                gstrSourceFile = ""
                lblRowCount.Text = ""
                lblFirstLineContent.Text = ""
                glngNumberOfLines = 0
                txtBatches.Text = ""
                glngBatches = 0
                txtBatchFile.Text = ""
                gstrBatchFile = ""
                txtSourceFile.BackColor = Color.MistyRose
            End If
            ValidateForm()
        Catch exception As Exception
            Me.Cursor = Cursors.Default
            MsgBox("Error: " + exception.Message + " Please report it to the vendor.", vbOKOnly, APP_NAME)
        Finally
            If Not streSourceFile Is Nothing Then
                streSourceFile.Close()
                streSourceFile = Nothing
            End If
        End Try


    End Sub

    ''' <summary>
    ''' Keeps size and part count consistent in the direction named by strControl: editing the size
    ''' recomputes the count, editing the count recomputes the size; both need a loaded file to
    ''' derive the other value.
    ''' </summary>
    Private Sub UpdateBatchFields(ByVal strControl As String)

        Try
            If strControl = "txtBatchSize" Then
                'Check val
                If IsNumeric(txtBatchSize.Text) And Not (txtBatchSize.Text = "Infinity") Then
                    glngBatchSize = txtBatchSize.Text
                    ' Writes back the converted value, so fractional input shows as the rounded
                    ' Long.
                    txtBatchSize.Text = glngBatchSize.ToString
                    If glngBatchSize > 0 Then
                        ' With no file loaded only the size is stored; the count cannot be derived
                        ' yet.
                        If glngNumberOfLines > 0 Then
                            glngBatches = Math.Ceiling(glngNumberOfLines / glngBatchSize)
                            txtBatches.Text = glngBatches.ToString
                        End If
                    Else
                        txtBatches.Text = ""
                        glngBatches = 0
                    End If
                End If
            Else
                'Check val
                If IsNumeric(txtBatches.Text) And Not (txtBatches.Text = "Infinity") Then
                    ' Skips when the count text is unchanged, so leaving the count box after a
                    ' size edit does not feed the rounded count back: 2,500 lines at size 1,000
                    ' gives 3 parts, and recomputing from 3 would change the size to 834.
                    If txtBatches.Text <> glngBatches.ToString Then
                        glngBatches = txtBatches.Text
                        txtBatches.Text = glngBatches.ToString
                        If glngBatches > 0 Then
                            If glngNumberOfLines > 0 Then
                                ' Size is lines over parts rounded up, e.g. 2,500 / 4 = 625; the
                                ' rounding can make fewer files than requested, as 10 lines in 6
                                ' parts gives size 2 and only 5 files.
                                glngBatchSize = Math.Ceiling(glngNumberOfLines / glngBatches)
                                txtBatchSize.Text = glngBatchSize.ToString
                            End If
                        Else
                            txtBatchSize.Text = ""
                            glngBatchSize = 0
                        End If
                    End If
                End If
            End If
            ' Called on every path so Go follows the new values.
            ValidateForm()
        Catch exception As Exception
            MsgBox("Error: " + exception.Message + " Please report it to the vendor.", vbOKOnly, APP_NAME)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the registry holds a license code equal to the one computed for this
    ''' machine or to ADMIN_CODE; every other outcome shows a message and returns False.
    ''' </summary>
    Private Function LicenseValid() As Boolean

        LicenseValid = False

        'Work out the UID based on drive serial
        'and check if it is registered

        Dim oKey As Object = Nothing

        Try
            ' GetValue gives Nothing when the key or value is missing, which is the unregistered
            ' case.
            oKey = My.Computer.Registry.GetValue(REG_KEYPATH, REG_LICENSE, Nothing)
            If oKey IsNot Nothing Then
                If oKey.ToString = GenerateLicenseCode() Or oKey.ToString = ADMIN_CODE Then
                    LicenseValid = True
                Else
                    MsgBox("License Code is invalid. Please re-register FREE using the Register button and a valid License Code.", vbOKOnly, APP_NAME)
                End If
            Else
                MsgBox("License Code was not found. Please register FREE using the Register button and a valid License Code.", vbOKOnly, APP_NAME)
            End If
        Catch exception As Exception
            MsgBox("Error: " + exception.Message + " Please report it to the vendor.", vbOKOnly, APP_NAME)
        Finally
        End Try

    End Function

    Private Function GenerateLicenseCode() As String

        Dim strCode As String = ""
        Dim strTempCode As String = ""
        Dim strTempCode2 As String = ""

        Try
            ' The registration code is numeric text of at most 10 digits, or "" when the drive
            ' serial lookup failed, which IsNumeric then rejects and an empty code is returned.
            strTempCode = GenerateRegistrationCode()
            If IsNumeric(strTempCode) Then
                ' The / operator divides as Double, and invariant formatting makes "." the decimal
                ' separator that the next lines search for.
                strTempCode = (CULng(strTempCode) / REG_KEY).ToString(Globalization.CultureInfo.InvariantCulture)
                If strTempCode <> "" Then
                    ' When the quotient's text has no ".", IndexOf gives -1, Substring throws and
                    ' the Catch returns an empty code.
                    strTempCode2 = strTempCode.Substring(0, strTempCode.IndexOf("."c))
                    ' Builds 10 characters: the first 9 minus n fractional digits, the n-digit
                    ' integer part, then n itself; "1.2345678901234" gives "23456789" + "1" + "1"
                    ' = "2345678911".
                    strCode = strTempCode.Substring(strTempCode.IndexOf("."c) + 1, 10 - strTempCode2.Length - 1) + strTempCode2 & strTempCode2.Length
                Else
                    MsgBox("License Code could not be checked. Please report this problem to the vendor.", vbOKOnly, APP_NAME)
                End If
            End If
        Catch exception As Exception
            MsgBox("Error: " + exception.Message + " Please report it to the vendor.", vbOKOnly, APP_NAME)
        Finally
        End Try

        Return strCode

    End Function

    Private Function GenerateRegistrationCode() As String

        Dim strCode As String = ""
        Dim lngCode As ULong = 0

        Try
            lngCode = GetDriveSerialNumber("C"c)
            ' Sum of serial and REG_KEY as ULong, keeping only its last 10 digits when it has
            ' more.
            strCode = Strings.Right((lngCode + REG_KEY).ToString, 10)
        Catch exception As Exception
            MsgBox("Error: " + exception.Message + " Please report it to the vendor.", vbOKOnly, APP_NAME)
        Finally
        End Try

        Return strCode

    End Function

    ''' <summary>
    ''' Returns the volume serial of the given drive letter through WMI, or 0 after showing a
    ''' message when the lookup fails.
    ''' </summary>
    Public Function GetDriveSerialNumber(ByVal chrDriveLetter As Char) As ULong

        Dim objVolSerial As Management.ManagementObject = Nothing
        Dim strVolSerial As String = ""
        Dim ulngDriveSerialNumber As ULong = 0

        Try
            ' Binds to the Win32_LogicalDisk instance whose key is the device ID such as "C:"; the
            ' query itself runs when a property is read.
            objVolSerial = New System.Management.ManagementObject("Win32_LogicalDisk=""" + chrDriveLetter.ToString + ":""")
            If Not (objVolSerial Is Nothing) Then
                strVolSerial = objVolSerial.Item("VolumeSerialNumber").ToString()
                ' VolumeSerialNumber is hex text, so it is parsed in base 16.
                If Not strVolSerial Is Nothing And strVolSerial <> "" Then ulngDriveSerialNumber = Convert.ToUInt64(strVolSerial, 16)
            End If
        Catch exception As Exception
            MsgBox("Error: " + exception.Message + " Please report it to the vendor.", vbOKOnly, APP_NAME)
        Finally
        End Try

        Return ulngDriveSerialNumber

    End Function

    ''' <summary>
    ''' Returns whether Go may run and applies that result to cmdGo.Enabled in Finally, so every
    ''' call, even one that throws, updates the button.
    ''' </summary>
    Private Function ValidateForm() As Boolean

        ValidateForm = True

        'Put error highlighting on text boxes with red backcolour and tip
        'Disable Go if invalid fields

        Try
            'Reset everything first
            txtBatchSize.BackColor = Color.Empty
            ' Highlights and tool tips are cleared first so each call rebuilds them from the
            ' current text alone.
            txtBatches.BackColor = Color.Empty
            tip.SetToolTip(txtSourceFile, "")
            tip.SetToolTip(txtBatchFile, "")
            tip.SetToolTip(txtBatchSize, "")
            tip.SetToolTip(txtBatches, "")

            'Batches
            If IsNumeric(txtBatches.Text) AndAlso txtBatches.Text <> "Infinity" Then
                If CLng(txtBatches.Text) <= 0 Then
                    ValidateForm = False
                    txtBatches.BackColor = Color.MistyRose
                    tip.SetToolTip(txtBatches, "Number of Batch Files must be greater than 0")
                End If
            ElseIf txtBatches.Text = "" And glngNumberOfLines > 0 Then
                ValidateForm = False
                txtBatches.BackColor = Color.MistyRose
                tip.SetToolTip(txtBatches, "Number of Batch Files may not be blank")
            ElseIf glngNumberOfLines > 0 Then
                ValidateForm = False
                txtBatches.BackColor = Color.MistyRose
                tip.SetToolTip(txtBatches, "Number of Batch Files must be numeric")
            End If

            'Batch Size
            If IsNumeric(txtBatchSize.Text) And Not (txtBatchSize.Text = "Infinity") Then
                If CLng(txtBatchSize.Text) <= 0 Then
                    ValidateForm = False
                    txtBatchSize.BackColor = Color.MistyRose
                    tip.SetToolTip(txtBatchSize, "Batch File size must be greater than 0")
                End If
            ElseIf txtBatchSize.Text = "" And glngNumberOfLines > 0 Then
                ValidateForm = False
                txtBatchSize.BackColor = Color.MistyRose
                tip.SetToolTip(txtBatchSize, "Batch File size may not be blank")
            ElseIf txtBatchSize.Text <> "" Then
                ValidateForm = False
                txtBatchSize.BackColor = Color.MistyRose
                tip.SetToolTip(txtBatchSize, "Batch File size must be numeric")
            End If

            'File Entry empty checks
            If txtSourceFile.Text = "" Then ValidateForm = False
            If txtBatchFile.Text = "" Then ValidateForm = False

        Catch exception As Exception
            ValidateForm = False
            MsgBox("Error: " + exception.Message + " Please report it to the vendor.", vbOKOnly, APP_NAME)
        Finally
            cmdGo.Enabled = ValidateForm
        End Try

    End Function

End Class
