Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Public Class Form1
    Implements System.Windows.Forms.IMessageFilter
    ''' <summary>
    ''' Windows message sent to a window that accepted drag-and-drop when files are dropped on it;
    ''' the message filter below intercepts it.
    ''' </summary>
    Public Const WM_DROPFILES As Integer = &H233
    Private Declare Function DragAcceptFiles Lib "shell32.dll" (ByVal hwnd As IntPtr, ByVal accept As Boolean) As Long
    Private Declare Function DragQueryFile Lib "shell32.dll" Alias "DragQueryFile" (ByVal hdrop As IntPtr, ByVal ifile As Integer, ByVal fname As System.Text.StringBuilder, ByVal fnsize As Integer) As Integer
    Private Declare Sub DragFinish Lib "Shell32.dll" Alias "DragFinish" (ByVal hdrop As IntPtr)
    ''' <summary>
    ''' Single settings window reused by MenuItem9; once it has been closed, showing it again fails,
    ''' and the click handler falls back to a new instance.
    ''' </summary>
    Public frm2 As New Form2()
    ''' <summary>
    ''' Shared cipher object whose Key and IV are overwritten by SetKey before every encrypt or
    ''' decrypt, so SetKey must run before CreateEncryptor or CreateDecryptor is called.
    ''' </summary>
    Private Shared tripleDESProvider As TripleDESCryptoServiceProvider

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Application.AddMessageFilter(Me)
        ' Registering the filter first and then enabling drops on the form's handle makes
        ' WM_DROPFILES reach PreFilterMessage before normal form processing.
        DragAcceptFiles(Me.Handle, True)

        tripleDESProvider = New TripleDESCryptoServiceProvider()
    End Sub

    ''' <summary>
    ''' Shared path for one dropped file: it asks for the password, optionally appends the USB drive
    ''' serial, then decrypts names containing ".csd" and encrypts everything else.
    ''' </summary>
    Public Sub HandleDroppedFiles(ByVal file As String)
        Dim s, dec, enc, pwd, fin As String
        ' Blank paths are ignored, which also covers empty buffers returned by DragQueryFile.
        If file.Trim = "" Then Exit Sub
        fin = file.Trim
        ' GetSetting reads the per-user VB settings store in the registry; when DisablePassword is
        ' true, no prompt appears and the key comes from the drive serial alone.
        If GetSetting("ColdSteelDefender", "Settings", "DisablePassword", False) = False Then
            pwd = InputBox("Enter a Password", "Password")
            If pwd = "" Then Exit Sub
        End If
        If GetSetting("ColdSteelDefender", "Settings", "UseUSBDrive", False) = True Then
            ' Only the first character of the stored drive letter is used, defaulting to "E"; the
            ' serial it returns becomes part of the key material.
            s = DriveSerialNumber(Mid(GetSetting("ColdSteelDefender", "Settings", "USBDriveLetter", "E"), 1, 1))
            If s.Trim = "" And GetSetting("ColdSteelDefender", "Settings", "UseUSBDrive", False) = True Then
                MsgBox("USB Drive is not connected or is using a different drive letter.  Please check your USB Drive and Cold Steel Settings.", MsgBoxStyle.Exclamation, "USB Drive Error")
                Exit Sub
            End If
        End If
        ' Appending the serial ties the derived key to that drive, so the same drive must be
        ' present to decrypt.
        pwd = pwd & s
        If InStr(file.Trim.ToLower, ".csd") Then
            Try
                ' Output name is everything before the first ".csd", case-insensitive; e.g.
                ' "C:\a\doc.txt.csd" gives "C:\a\doc.txt".
                dec = Mid(fin, 1, InStr(fin.ToLower, ".csd") - 1)
                DecFile(pwd, fin, dec)
                ' The source is deleted only after the transform finished without throwing; on
                ' failure the partly written output is deleted instead.
                System.IO.File.Delete(fin)
            Catch ex As Exception
                System.IO.File.Delete(dec)
                MessageBox.Show("Error decrypting file.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Else
            Try
                enc = fin & ".csd"
                EncFile(pwd, fin, enc)
                System.IO.File.Delete(fin)
            Catch ex As Exception
                System.IO.File.Delete(enc)
                MessageBox.Show("Error encrypting file.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Generates a fresh random 8-byte salt for each encryption, derives the key from it, and
    ''' returns the salt so EncFile can store it at the start of the output.
    ''' </summary>
    Private Function SetEncKey(ByVal pwd As String) As Byte()
        Dim rng As New RNGCryptoServiceProvider
        Dim salt(7) As Byte
        rng.GetBytes(salt)
        SetKey(pwd, salt)
        SetEncKey = salt
    End Function

    Private Sub SetDecKey(ByVal pwd As String, ByVal salt() As Byte)
        SetKey(pwd, salt)
    End Sub

    ''' <summary>
    ''' Key and IV come from one PasswordDeriveBytes stream: 192-bit max key size gives 24 key
    ''' bytes, then the 64-bit block size gives 8 IV bytes. Decryption must request them in the same
    ''' order and sizes to get the same values.
    ''' </summary>
    Private Sub SetKey(ByVal pwd As String, ByVal salt() As Byte)
        Dim pdb As New PasswordDeriveBytes(pwd, salt)
        tripleDESProvider.Key = pdb.GetBytes(tripleDESProvider.LegalKeySizes(0).MaxSize \ 8)
        tripleDESProvider.IV = pdb.GetBytes(tripleDESProvider.BlockSize \ 8)
    End Sub

    ''' <summary>
    ''' Output file layout: 8 salt bytes written in plain form, followed by the Triple DES
    ''' ciphertext of the whole input.
    ''' </summary>
    Private Sub EncFile(ByVal pwd As String, ByVal fin As String, ByVal feout As String)
        Dim foutstream As System.IO.FileStream
        ' File.Create overwrites any existing file of the output name.
        foutstream = System.IO.File.Create(feout)

        Dim fbyte As Byte
        Dim outbin As New System.IO.BinaryWriter(foutstream)
        Dim salt() As Byte = SetEncKey(pwd)
        Try
            Dim bc As Integer
            For bc = 0 To salt.Length - 1
                outbin.Write(salt(bc))
            Next
            outbin.Flush()
        Catch
        End Try
        ' Create an encryptor to perform the stream transform.
        Dim desencrypt As ICryptoTransform = tripleDESProvider.CreateEncryptor()
        ' Create the streams used for encryption.
        Dim encStream As New CryptoStream(foutstream, desencrypt, CryptoStreamMode.Write)

        Dim infile As System.IO.BinaryReader
        Try
            ' If the input cannot be opened, the output stream is closed before rethrowing so the
            ' caller can delete the output file.
            infile = New System.IO.BinaryReader(System.IO.File.OpenRead(fin))
        Catch
            foutstream.Close()
            Throw
        End Try

        Try
            Try
                While True
                    ' BinaryReader.ReadByte throws EndOfStreamException at end of input, which
                    ' ends this loop; an empty input yields only salt plus one padding block.
                    fbyte = infile.ReadByte()
                    encStream.WriteByte(fbyte)
                End While
            Catch ex As System.IO.EndOfStreamException
                ' FlushFinalBlock pads and writes the last partial block; without it the tail of
                ' the data would be lost.
                encStream.FlushFinalBlock()
                encStream.Flush()
            End Try
        Finally
            Try
                encStream.Close()
            Finally
                foutstream.Close()
                infile.Close()
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Reverses EncFile: reads the 8-byte salt, re-derives key and IV with the password, then
    ''' streams the rest through a decrypting CryptoStream.
    ''' </summary>
    Private Sub DecFile(ByVal pwd As String, ByVal fin As String, ByVal fdout As String)
        Dim finstream As System.IO.FileStream
        finstream = System.IO.File.OpenRead(fin)

        Dim fbyte As Byte
        Dim salt(7) As Byte
        Try
            Dim i As Integer
            For i = 0 To 7
                ' FileStream.ReadByte returns -1 past end of file, and CByte(-1) throws
                ' OverflowException, so files shorter than 8 bytes fail here and the stream is
                ' closed.
                salt(i) = CByte(finstream.ReadByte())
            Next
            SetDecKey(pwd, salt)
        Catch
            finstream.Close()
            Throw
        End Try

        Dim desdecrypt As ICryptoTransform = tripleDESProvider.CreateDecryptor()
        ' Create the streams used for decryption.
        Dim decStream As New CryptoStream(finstream, desdecrypt, CryptoStreamMode.Read)

        ' A wrong password or serial yields wrong key bytes; the padding check at the final block
        ' then normally throws a CryptographicException, which reaches the caller's error message.
        Dim infile As New System.IO.BinaryReader(decStream)
        Dim outfile As System.IO.BinaryWriter
        Try
            outfile = New System.IO.BinaryWriter(System.IO.File.Create(fdout))
        Catch
            finstream.Close()
            Throw
        End Try

        Try
            Try
                While True
                    fbyte = infile.ReadByte()
                    outfile.Write(fbyte)
                End While
            Catch ex As System.IO.EndOfStreamException
                outfile.Flush()
            End Try
        Finally
            outfile.Close()
            finstream.Close()
            infile.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Encrypt command: the same prompt and serial steps as a drop, but the file is chosen from a
    ''' dialog and always encrypted to name + ".csd".
    ''' </summary>
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Dim fin, fout, pwd, s As String
        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            fin = OpenFileDialog1.FileName
            If GetSetting("ColdSteelDefender", "Settings", "DisablePassword", False) = False Then
                pwd = InputBox("Enter a Password", "Password")
                If pwd = "" Then Exit Sub
            End If
            If GetSetting("ColdSteelDefender", "Settings", "UseUSBDrive", False) = True Then
                s = DriveSerialNumber(Mid(GetSetting("ColdSteelDefender", "Settings", "USBDriveLetter", "E"), 1, 1))
                If s.Trim = "" And GetSetting("ColdSteelDefender", "Settings", "UseUSBDrive", False) = True Then
                    MsgBox("USB Drive is not connected or is using a different drive letter.  Please check your USB Drive and Cold Steel Settings.", MsgBoxStyle.Exclamation, "USB Drive Error")
                    Exit Sub
                End If
                pwd = pwd & s
            End If
            fout = fin & ".csd"
            Try
                EncFile(pwd, fin, fout)
                System.IO.File.Delete(fin)
            Catch ex As Exception
                System.IO.File.Delete(fout)
                MessageBox.Show("Error encrypting file.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        Dim fin, dout, pwd, s As String
        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            fin = OpenFileDialog1.FileName
            ' Rejects any name without ".csd" (case-insensitive), since the decrypted name is
            ' derived by cutting at that suffix.
            If InStr(fin.ToLower, ".csd") = 0 Then
                MessageBox.Show("File is not a defender file.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            If GetSetting("ColdSteelDefender", "Settings", "DisablePassword", False) = False Then
                pwd = InputBox("Enter a Password", "Password")
                If pwd = "" Then Exit Sub
            End If
            If GetSetting("ColdSteelDefender", "Settings", "UseUSBDrive", False) = True Then
                s = DriveSerialNumber(Mid(GetSetting("ColdSteelDefender", "Settings", "USBDriveLetter", "E"), 1, 1))
                If s.Trim = "" And GetSetting("ColdSteelDefender", "Settings", "UseUSBDrive", False) = True Then
                    MsgBox("USB Drive is not connected or is using a different drive letter.  Please check your USB Drive and Cold Steel Settings.", MsgBoxStyle.Exclamation, "USB Drive Error")
                    Exit Sub
                End If
                pwd = pwd & s
            End If
            dout = Mid(fin, 1, InStr(fin.ToLower, ".csd") - 1)
            Try
                DecFile(pwd, fin, dout)
                System.IO.File.Delete(fin)
            Catch ex As Exception
                MessageBox.Show("Error decrypting file.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    Public Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements System.Windows.Forms.IMessageFilter.PreFilterMessage
        Dim i, n As Integer
        Dim file As System.Text.StringBuilder
        If m.Msg = WM_DROPFILES Then
            ' Index -1 asks DragQueryFile for the number of dropped files instead of a name.
            n = DragQueryFile(m.WParam, -1, Nothing, 0)
            For i = 0 To n
                file = New System.Text.StringBuilder(256)
                ' Each name is copied into a 256-character buffer before being handed to
                ' HandleDroppedFiles.
                DragQueryFile(m.WParam, i, file, 256)
                HandleDroppedFiles(file.ToString)
            Next
            ' DragFinish releases the drop handle; returning True keeps the message from being
            ' dispatched further.
            DragFinish(m.WParam)
            Return True
        End If

        Return False
    End Function

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim s, sp, fin, enc, dec, pwd As String
        Dim i, total As Integer
        Dim eval As String = "This copy of Cold Steel Defender is unregisterd.  In the registered non-evaluation version this message is removed.  Thank you for evaluating our software!"
        total = 0
        ' Adds up the character codes of the evaluation text and compares the sum with a fixed
        ' total; any edit that changes the sum ends the program.
        For i = 1 To Len(eval)
            total = total + Asc(Mid$(eval, i, 1))
        Next
        If total <> 14491 Then
            MsgBox("Program has been tampered with, please redownload a new copy.", MsgBoxStyle.Critical, "Error")
            End
        End If
        total = 0
        ' Same sum check applied to Label2's text.
        For i = 1 To Len(Label2.Text)
            total = total + Asc(Mid$(Label2.Text, i, 1))
        Next
        If total <> 2788 Then
            MsgBox("Program has been tampered with, please redownload a new copy.", MsgBoxStyle.Critical, "Error")
            End
        End If
        MsgBox(eval, MsgBoxStyle.Information, "Evaluation")
        ' Command() returns the raw command-line arguments; quotes are stripped so a quoted path
        ' can be used as a file name.
        s = Command()
        fin = s.Trim
        fin = fin.Replace(Chr(34), "")
        If s.Trim = "" Then Exit Sub
        If GetSetting("ColdSteelDefender", "Settings", "DisablePassword", False) = False Then
            pwd = InputBox("Enter a Password", "Password")
            If pwd = "" Then Exit Sub
        End If
        If GetSetting("ColdSteelDefender", "Settings", "UseUSBDrive", False) = True Then
            sp = DriveSerialNumber(Mid(GetSetting("ColdSteelDefender", "Settings", "USBDriveLetter", "E"), 1, 1))
            If sp.Trim = "" And GetSetting("ColdSteelDefender", "Settings", "UseUSBDrive", False) = True Then
                MsgBox("USB Drive is not connected or is using a different drive letter.  Please check your USB Drive and Cold Steel Settings.", MsgBoxStyle.Exclamation, "USB Drive Error")
                Exit Sub
            End If
            pwd = pwd & sp
        End If
        ' Decides direction from ".csd" appearing anywhere in the argument; every branch ends with
        ' End, so a launch with a file argument processes one file and exits.
        If InStr(s.ToLower, ".csd") Then 'decrypt
            Try
                dec = Mid(fin, 1, InStr(fin.ToLower, ".csd") - 1)
                DecFile(pwd, fin, dec)
                System.IO.File.Delete(fin)
                End
            Catch ex As Exception
                MessageBox.Show("Error decrypting file.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                System.IO.File.Delete(dec)
                End
            End Try
        Else 'encrypt
            Try
                enc = fin & ".csd"
                EncFile(pwd, fin, enc)
                System.IO.File.Delete(fin)
                End
            Catch ex As Exception
                MessageBox.Show("Error encrypting file.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                System.IO.File.Delete(enc)
                End
            End Try
        End If
    End Sub

    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        Me.Close()
    End Sub

    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        MsgBox("Cold Steel - Defender" & vbCrLf & vbCrLf & "Copyright (c)2003 by MelmeTro", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' If frm2 has been closed and disposed, Show throws, and the catch shows a new Form2 held only
    ''' in a local variable.
    ''' </summary>
    Private Sub MenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem9.Click
        Try
            frm2.Show()
            frm2.Focus()
        Catch ex As Exception
            Dim frm2 As New Form2
            frm2.Show()
            frm2.Focus()
        End Try
    End Sub

    ''' <summary>
    ''' Enumerates drives through the late-bound Scripting.FileSystemObject, comparing letters
    ''' case-insensitively and returning the serial as a string. Drives that throw, such as those
    ''' not ready, are skipped; "" means no match.
    ''' </summary>
    Public Function DriveSerialNumber(ByVal Drive As String) As String
        Dim fs As Object, d As Object, letter As String, sn As String
        fs = CreateObject("Scripting.FileSystemObject")
        For Each d In fs.Drives
            Try
                letter = d.DriveLetter
                sn = d.SerialNumber
                If Drive.ToUpper.Trim = letter.ToUpper.Trim Then Return sn
            Catch
            End Try
        Next
        Return ""
    End Function

End Class
