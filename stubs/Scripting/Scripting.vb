' Stand-in for scrrun.dll's Scripting library (FileSystemObject and its drives), which is Windows'
' COM. It answers the drives listed in the FSO_DRIVES setting, e.g. "C:Fixed D:CDRom:ready E:CDRom":
' a letter, a DriveTypeConst name and, for a drive that holds a disc, "ready". Unset means no drives.
Namespace Scripting

    Public Enum DriveTypeConst
        UnknownType = 0
        Removable = 1
        Fixed = 2
        Remote = 3
        CDRom = 4
        RamDisk = 5
    End Enum

    Public Class Drive
        Public DriveLetter As String
        Public DriveType As DriveTypeConst
        Public IsReady As Boolean
    End Class

    Public Class Drives
        Inherits List(Of Drive)
    End Class

    Public Class FileSystemObject
        Public ReadOnly Property Drives As Drives
            Get
                Dim result As New Drives
                For Each entry As String In (Environment.GetEnvironmentVariable("FSO_DRIVES") & "").Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                    Dim parts() As String = entry.Split(":"c)
                    result.Add(New Drive With {.DriveLetter = parts(0), .DriveType = CType([Enum].Parse(GetType(DriveTypeConst), parts(1), True), DriveTypeConst), .IsReady = parts.Length > 2 AndAlso parts(2) = "ready"})
                Next
                Return result
            End Get
        End Property
    End Class

End Namespace
