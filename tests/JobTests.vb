Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' Each test gets a fresh folder named "My Files" inside a unique GUID directory, so every dropped
''' path contains a space. The constructor and Dispose together reset the program's stored settings
''' around each test.
''' </summary>
Public Class JobTests
    Implements IDisposable

    ''' <summary>
    ''' Returns the number of bytes written into target, without a terminating NUL, or -1 on
    ''' failure.
    ''' </summary>
    Private Declare Function readlink Lib "libc" (ByVal path As String, ByVal target() As Byte, ByVal size As Integer) As Integer
    ''' <summary>
    ''' Set by the timer in CloseNextDialog and checked by the tests once the drop returns.
    ''' </summary>
    Private closedTitle As String
    Private folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "My Files")

    Public Sub New()
        Directory.CreateDirectory(folder)
        ' With the password disabled, drops run without a prompt;
        ' CancellingThePasswordLeavesTheFile turns it back on.
        SaveSetting("ColdSteelDefender", "Settings", "DisablePassword", True)
        SaveSetting("ColdSteelDefender", "Settings", "UseUSBDrive", False)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Removes the whole application section, so the next test sees only the defaults, such as
        ' the missing USBDriveLetter that SettingsCancelSavesNothing relies on.
        DeleteSetting("ColdSteelDefender")
        Environment.SetEnvironmentVariable("FSO_DRIVES", Nothing)
        ' Deleting the GUID parent also removes the Drives folder made by the USB test.
        Directory.Delete(Path.GetDirectoryName(folder), True)
    End Sub

    Private Function WriteFile(ByVal name As String, ByVal text As String) As String
        WriteFile = Path.Combine(folder, name)
        File.WriteAllText(WriteFile, text)
    End Function

    ' Does the shell's part of a drop: a DROPFILES block naming the files, handed to the window.
    Private Sub Drop(ByVal form As ColdSteel.Form1, ByVal ParamArray files() As String)
        ' Names are separated by NUL, and the list ends with two NULs: one closes the last name
        ' and one ends the list.
        Dim names() As Byte = System.Text.Encoding.UTF8.GetBytes(String.Join(Chr(0), files) & Chr(0) & Chr(0))
        ' An upper bound of 19 + n gives 20 + n bytes: a 20-byte DROPFILES header, then the names
        ' at offset 20. For example, 30 name bytes give a 50-byte block.
        Dim block(19 + names.Length) As Byte
        ' pFiles = 20 points at the names. The header's other fields stay zero, including fWide,
        ' so the names are read as narrow characters.
        block(0) = 20
        names.CopyTo(block, 20)
        Dim hdrop As IntPtr = Marshal.AllocHGlobal(block.Length)
        Marshal.Copy(block, 0, hdrop, block.Length)
        ' Calls the form's message filter directly with the block as wParam, and requires it to
        ' report the message as handled.
        Assert.True(form.PreFilterMessage(Message.Create(form.Handle, ColdSteel.Form1.WM_DROPFILES, hdrop, IntPtr.Zero)))
    End Sub

    ' The files that the program holds open: the targets of its file descriptors.
    Private Function OpenFiles() As String()
        ' One 4096-byte buffer is reused for each descriptor. Math.Max turns a readlink failure of
        ' -1 into an empty name, and the returned count bounds the decoded text.
        Dim target(4095) As Byte
        Return Directory.GetFiles("/proc/self/fd").Select(Function(fd) System.Text.Encoding.UTF8.GetString(target, 0, Math.Max(0, readlink(fd, target, target.Length)))).ToArray()
    End Function

    ' Closes the next message box or password prompt, as its Cancel would, and keeps its title.
    Private Sub CloseNextDialog()
        ' This is a Forms timer, so its ticks run while the modal dialog's own message loop is
        ' pumping. That is why it can find and close the dialog.
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   For Each dialog As Form In Application.OpenForms
                                       If dialog.Modal Then
                                           ' The timer is disposed first so it does not close a
                                           ' later dialog.
                                           timer.Dispose()
                                           closedTitle = dialog.Text
                                           dialog.Close()
                                           Exit For
                                       End If
                                   Next
                               End Sub
        ' It must be started before the drop, because the drop blocks until the dialog closes.
        timer.Start()
    End Sub

    <Fact()> Public Sub DroppedFilesAreEncryptedAndComeBackUnderTheirOwnNames()
        Dim report As String = WriteFile("Report.txt", "first file")
        Dim notes As String = WriteFile("Notes.DOC", "second file")
        Dim form As New ColdSteel.Form1

        Drop(form, report, notes)
        ' Each original is replaced by its name plus ".csd". Sorted, Notes.DOC.csd comes before
        ' Report.txt.csd.
        Assert.Equal(New String() {notes & ".csd", report & ".csd"}, Directory.GetFiles(folder).OrderBy(Function(f) f))
        Assert.NotEqual("first file", File.ReadAllText(report & ".csd"))

        ' Dropping the .csd files reverses the step: the suffix is removed and the original names,
        ' with their case, return.
        Drop(form, report & ".csd", notes & ".csd")
        Assert.Equal(New String() {notes, report}, Directory.GetFiles(folder).OrderBy(Function(f) f))
        Assert.Equal("first file", File.ReadAllText(report))
        Assert.Equal("second file", File.ReadAllText(notes))
    End Sub

    <Fact()> Public Sub UsbDriveSerialNumberJoinsTheKey()
        Dim drives As String = Path.Combine(Path.GetDirectoryName(folder), "Drives")
        Directory.CreateDirectory(Path.Combine(drives, "E"))
        ' The stub FileSystemObject reads this folder as drive E with serial number -1234567.
        File.WriteAllText(Path.Combine(drives, "E", "serial"), "-1234567")
        Environment.SetEnvironmentVariable("FSO_DRIVES", drives)
        SaveSetting("ColdSteelDefender", "Settings", "UseUSBDrive", True)
        Dim secret As String = WriteFile("Secret.txt", "third file")
        Dim form As New ColdSteel.Form1

        ' Letter matching ignores case, and an absent drive yields "".
        Assert.Equal("-1234567", form.DriveSerialNumber("e"))
        Assert.Equal("", form.DriveSerialNumber("F"))
        Drop(form, secret)
        Assert.Equal(New String() {secret & ".csd"}, Directory.GetFiles(folder))
        Drop(form, secret & ".csd")
        Assert.Equal("third file", File.ReadAllText(secret))
    End Sub

    <Fact()> Public Sub DropReplacesLongerFilesOfTheOutputName()
        Dim report As String = WriteFile("Report.txt", "new")
        ' A 1000-byte file already holds the output name, and the drop must replace it.
        WriteFile("Report.txt.csd", New String("x"c, 1000))
        Dim form As New ColdSteel.Form1

        Drop(form, report)
        ' A 24-byte file now holds the decryption's output name. The result must be exactly the 3
        ' bytes "new", with no leftover tail.
        WriteFile("Report.txt", "an older and longer file")
        Drop(form, report & ".csd")
        Assert.Equal(New String() {report}, Directory.GetFiles(folder))
        Assert.Equal("new", File.ReadAllText(report))
    End Sub

    <Fact()> Public Sub DroppingALockedFileShowsTheErrorAndLeavesNothingOpen()
        Dim report As String = WriteFile("Report.txt", "first file")
        Dim form As New ColdSteel.Form1

        ' FileShare.None makes the program's own open fail, which leads to the error box the timer
        ' closes.
        Using New FileStream(report, FileMode.Open, FileAccess.Read, FileShare.None)
            CloseNextDialog()
            Drop(form, report)
        End Using
        Assert.Equal("Error", closedTitle)
        Assert.Equal(New String() {report}, Directory.GetFiles(folder))
        ' StartsWith also catches the program holding Report.txt.csd open.
        Assert.DoesNotContain(OpenFiles(), Function(name) name.StartsWith(report))
    End Sub

    <Fact()> Public Sub CancellingThePasswordLeavesTheFile()
        ' With the password enabled, a prompt titled "Password" appears. Cancelling it must leave
        ' the file unencrypted.
        SaveSetting("ColdSteelDefender", "Settings", "DisablePassword", False)
        Dim report As String = WriteFile("Report.txt", "first file")
        Dim form As New ColdSteel.Form1

        CloseNextDialog()
        Drop(form, report)
        Assert.Equal("Password", closedTitle)
        Assert.Equal(New String() {report}, Directory.GetFiles(folder))
    End Sub

    <Fact()> Public Sub SettingsOkSavesWhatIsSetAndShowsItAgain()
        Dim form As New ColdSteel.Form1
        form.MenuItem9.PerformClick()
        Assert.True(form.frm2.Visible)
        ' Checked because the constructor stored DisablePassword as True.
        Assert.True(form.frm2.CheckBox1.Checked)
        form.frm2.CheckBox1.Checked = False
        form.frm2.CheckBox2.Checked = True
        form.frm2.TextBox1.Text = "G"
        form.frm2.Button1.PerformClick()

        Assert.Equal("False", GetSetting("ColdSteelDefender", "Settings", "DisablePassword"))
        Assert.Equal("True", GetSetting("ColdSteelDefender", "Settings", "UseUSBDrive"))
        Assert.Equal("G", GetSetting("ColdSteelDefender", "Settings", "USBDriveLetter"))
        Dim again As New ColdSteel.Form2
        ' Showing the form raises Load, which reads the values saved above.
        again.Show()
        Assert.False(again.CheckBox1.Checked)
        Assert.True(again.CheckBox2.Checked)
        Assert.Equal("G", again.TextBox1.Text)
        again.Close()
    End Sub

    <Fact()> Public Sub SettingsCancelSavesNothing()
        Dim settings As New ColdSteel.Form2
        settings.Show()
        ' "E" is the default, since nothing stores USBDriveLetter before this.
        Assert.Equal("E", settings.TextBox1.Text)
        settings.CheckBox1.Checked = False
        settings.TextBox1.Text = "G"
        settings.Button2.PerformClick()

        Assert.True(settings.IsDisposed)
        Assert.Equal("True", GetSetting("ColdSteelDefender", "Settings", "DisablePassword"))
        ' Without a default, GetSetting returns "" for a missing key, showing that Button2 saved
        ' nothing.
        Assert.Equal("", GetSetting("ColdSteelDefender", "Settings", "USBDriveLetter"))
    End Sub

    <Fact()> Public Sub FileExitClosesTheMainWindow()
        Dim form As New ColdSteel.Form1
        form.MenuItem5.PerformClick()
        ' The menu handler closes the form, which leaves it disposed.
        Assert.True(form.IsDisposed)
    End Sub

End Class
