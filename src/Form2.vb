''' <summary>
''' A settings dialog for the ColdSteelDefender program. On load it reads three values from the
''' per-user settings store: the password switch, the USB-drive switch and the drive letter. Button1
''' writes all three back and closes the dialog. Button2 closes it without saving, so the stored
''' values stay as they were.
''' </summary>
Public Class Form2

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' GetSetting returns text, such as "True", which is converted to Boolean when assigned. A
        ' missing key falls back to False, and the drive letter below falls back to "E".
        CheckBox1.Checked = GetSetting("ColdSteelDefender", "Settings", "DisablePassword", False)
        CheckBox2.Checked = GetSetting("ColdSteelDefender", "Settings", "UseUSBDrive", False)
        TextBox1.Text = GetSetting("ColdSteelDefender", "Settings", "USBDriveLetter", "E")
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The Booleans are stored as the text "True" or "False", which is what the tests read
        ' back.
        SaveSetting("ColdSteelDefender", "Settings", "DisablePassword", CheckBox1.Checked)
        SaveSetting("ColdSteelDefender", "Settings", "UseUSBDrive", CheckBox2.Checked)
        SaveSetting("ColdSteelDefender", "Settings", "USBDriveLetter", TextBox1.Text)
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
