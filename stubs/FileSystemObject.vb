' Stand-in for the system's Scripting.FileSystemObject, a device that there is no COM for here:
' CreateObject("Scripting.FileSystemObject") makes this class by its ProgId. It holds only
' GetDrive(letter) and the drive's SerialNumber, computed from this machine's identity, the file
' /etc/machine-id: the same on every call on one machine, different on another.
<System.Runtime.InteropServices.ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject

    Public Function GetDrive(ByVal driveSpec As String) As Drive
        Return New Drive
    End Function

End Class

Public Class Drive

    Public ReadOnly Property SerialNumber As Integer
        Get
            Dim machineId As Byte() = File.ReadAllBytes("/etc/machine-id")
            Return BitConverter.ToInt32(MD5.Create().ComputeHash(machineId), 0)
        End Get
    End Property

End Class
