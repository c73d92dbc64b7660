' Stand-in for the Scripting runtime's FileSystemObject (COM, not here): only GetDrive(x).SerialNumber.
' The serial is the id of the file system that holds the path, read with statvfs (Mono.Posix); a
' drive letter, which is no path here, means "/".
Namespace Global.Scripting

    Public Class FileSystemObject
        Public Function GetDrive(ByVal DriveSpec As String) As Drive
            Return New Drive(If(DriveSpec.StartsWith("/"), DriveSpec, "/"))
        End Function
    End Class

    Public Class Drive
        Private ReadOnly Path As String

        Friend Sub New(ByVal path As String)
            Me.Path = path
        End Sub

        Public ReadOnly Property SerialNumber() As Integer
            Get
                Dim info As Mono.Unix.Native.Statvfs
                If Mono.Unix.Native.Syscall.statvfs(Path, info) <> 0 Then Throw New IO.IOException("No drive at " & Path)
                Return BitConverter.ToInt32(BitConverter.GetBytes(info.f_fsid), 0)
            End Get
        End Property
    End Class

End Namespace
