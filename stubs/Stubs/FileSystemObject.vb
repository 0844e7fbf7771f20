' Stand-in for the COM object Scripting.FileSystemObject, which HSysInfo creates with CreateObject
' to read each drive's type and size. Mono's CreateObject finds this class by its ProgId. The
' answers come from the real drive through System.IO.DriveInfo.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Scripting

    <ProgId("Scripting.FileSystemObject")>
    Public Class FileSystemObject
        ' GetDrive gets the first character of each entry of Environment.GetLogicalDrives(): on
        ' this machine the mount points, so "/" names the root file system.
        Public Function GetDrive(ByVal DriveSpec As String) As Drive
            Return New Drive(New DriveInfo(DriveSpec))
        End Function
    End Class

    Public Class Drive
        Private ReadOnly _Info As DriveInfo

        Friend Sub New(ByVal info As DriveInfo)
            _Info = info
        End Sub

        ' FileSystemObject codes: 0 unknown, 1 removable, 2 fixed, 3 network, 4 CD-ROM, 5 RAM disk.
        Public ReadOnly Property DriveType() As Integer
            Get
                Select Case _Info.DriveType
                    Case IO.DriveType.Removable : Return 1
                    Case IO.DriveType.Fixed : Return 2
                    Case IO.DriveType.Network : Return 3
                    Case IO.DriveType.CDRom : Return 4
                    Case IO.DriveType.Ram : Return 5
                    Case Else : Return 0
                End Select
            End Get
        End Property

        Public ReadOnly Property TotalSize() As Long
            Get
                Return _Info.TotalSize
            End Get
        End Property

        Public ReadOnly Property FreeSpace() As Long
            Get
                Return _Info.AvailableFreeSpace
            End Get
        End Property
    End Class

End Namespace
