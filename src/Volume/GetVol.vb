Namespace Volume

    Public Class GetVol

        'the volume serial number of the drive, from the system's FileSystemObject
        Public Function GetVolumeSerial(ByVal driveLetter As String) As String
            Dim fileSystem As Object = CreateObject("Scripting.FileSystemObject")
            Return CStr(fileSystem.GetDrive(driveLetter).SerialNumber)
        End Function

    End Class

End Namespace
