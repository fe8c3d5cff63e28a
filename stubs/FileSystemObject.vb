' Stand-in for the Scripting Runtime's FileSystemObject (COM), which Mono lacks;
' CreateObject("Scripting.FileSystemObject") finds it by its ProgId. It stands in
' for the machine's drives: each folder in the folder that the environment variable
' FSO_DRIVES names is a drive, its name the drive letter, and the number in its
' file "serial" the volume's serial number.
<System.Runtime.InteropServices.ProgId("Scripting.FileSystemObject")> _
Public Class FileSystemObject

    Public ReadOnly Property Drives() As System.Collections.ArrayList
        Get
            Dim list As New System.Collections.ArrayList
            Dim root As String = Environment.GetEnvironmentVariable("FSO_DRIVES")
            If root = "" OrElse Not System.IO.Directory.Exists(root) Then Return list
            Dim folder As String
            For Each folder In System.IO.Directory.GetDirectories(root)
                list.Add(New Drive(folder))
            Next
            Return list
        End Get
    End Property

    Public Class Drive
        Private folder As String

        Public Sub New(ByVal folder As String)
            Me.folder = folder
        End Sub

        Public ReadOnly Property DriveLetter() As String
            Get
                Return System.IO.Path.GetFileName(folder)
            End Get
        End Property

        Public ReadOnly Property SerialNumber() As Long
            Get
                Return CLng(System.IO.File.ReadAllText(System.IO.Path.Combine(folder, "serial")))
            End Get
        End Property
    End Class

End Class
