' Stand-in for the Windows Script Runtime's FileSystemObject (COM library "Scripting"), which no
' package registry serves. Only the drive list that DiskSpaceMonitor and its settings control read,
' done over System.IO.DriveInfo.
Namespace Scripting

    Public Class FileSystemObject

        ''' <summary>The drives of this machine (on Linux, its mounted file systems).</summary>
        Public ReadOnly Property Drives() As Drives
            Get
                Return New Drives(System.IO.DriveInfo.GetDrives())
            End Get
        End Property
    End Class

    Public Class Drives
        Implements IEnumerable

        Private ReadOnly Items As New ArrayList

        Friend Sub New(ByVal Infos As System.IO.DriveInfo())
            For Each Info As System.IO.DriveInfo In Infos
                Items.Add(New Drive(Info))
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' One drive. The figures are read when asked for, so a drive that is not ready fails only when
    ''' one of them is read.
    ''' </summary>
    Public Class Drive
        Private ReadOnly Info As System.IO.DriveInfo

        Friend Sub New(ByVal Info As System.IO.DriveInfo)
            Me.Info = Info
        End Sub

        ''' <summary>"C" for "C:\"; where drives have no letters, the mount point, such as "/".</summary>
        Public ReadOnly Property DriveLetter() As String
            Get
                If Info.Name.Length >= 2 AndAlso Info.Name(1) = ":"c Then Return Info.Name.Substring(0, 1)
                Return Info.Name
            End Get
        End Property

        Public ReadOnly Property VolumeName() As String
            Get
                Return Info.VolumeLabel
            End Get
        End Property

        ''' <summary>
        ''' The share behind a network drive, "" for others. DriveInfo does not give it, so it is
        ''' read from the mount table where there is one (/proc/mounts).
        ''' </summary>
        Public ReadOnly Property ShareName() As String
            Get
                If Info.DriveType <> System.IO.DriveType.Network OrElse Not System.IO.File.Exists("/proc/mounts") Then Return ""
                For Each Line As String In System.IO.File.ReadAllLines("/proc/mounts")
                    Dim Fields As String() = Line.Split(" "c)
                    If Fields.Length > 1 AndAlso Fields(1).Replace("\040", " ") = Info.Name Then Return Fields(0).Replace("\040", " ")
                Next
                Return ""
            End Get
        End Property

        ''' <summary>The bytes free for the current user.</summary>
        Public ReadOnly Property FreeSpace() As Long
            Get
                Return Info.AvailableFreeSpace
            End Get
        End Property

        Public ReadOnly Property TotalSize() As Long
            Get
                Return Info.TotalSize
            End Get
        End Property
    End Class

End Namespace
