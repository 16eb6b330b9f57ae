' Reads a drive's volume label, serial number and file-system name through the Windows
' GetVolumeInformation call and stores them in three fields exposed as read/write properties. Call
' GetDiskInfo before reading the properties; a failed call leaves them as empty strings and zero.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Friend Class OADisks

    Private Declare Function GetVolumeInformation Lib "kernel32" Alias "GetVolumeInformationA" (ByVal lpRootPathName As String, ByVal lpVolumeNameBuffer As String, ByVal nVolumeNameSize As Integer, ByRef lpVolumeSerialNumber As Integer, ByRef lpMaximumComponentLength As Integer, ByRef lpFileSystemFlags As Integer, ByVal lpFileSystemNameBuffer As String, ByVal nFileSystemNameSize As Integer) As Integer

    Private mvarDiskName As String
    Private mvarSerialNumber As Integer
    Private mvarFileSystem As String

    Public Property FileSystem() As String

        Get
            FileSystem = mvarFileSystem
        End Get
        Set(ByVal value As String)
            mvarFileSystem = value
        End Set

    End Property

    Public Property SerialNumber() As Integer

        Get
            SerialNumber = mvarSerialNumber
        End Get
        Set(ByVal value As Integer)
            mvarSerialNumber = value
        End Set

    End Property

    Public Property DiskName() As String

        Get
            DiskName = mvarDiskName
        End Get
        Set(ByVal Value As String)
            mvarDiskName = Value
        End Set

    End Property

    ''' <summary>
    ''' DiskLetter is ByRef and is rewritten, so the caller's variable ends up as the root path,
    ''' e.g. "Cdrive" becomes "C:\".
    ''' </summary>
    Public Sub GetDiskInfo(ByRef DiskLetter As String)

        Dim tmpDiskName As New VB6.FixedLengthString(50)
        Dim tmpFileSystem As New VB6.FixedLengthString(20)
        Dim tmpSerialNumber As Integer
        Dim tmpMaxCompLen As Integer
        Dim tmpSysFlags As Integer
        Dim retval As Integer
        Dim tmppos As Integer

        ' Only the first character is kept; an empty string stays empty, giving the root ":\".
        If Len(DiskLetter) > 1 Then DiskLetter = Left(DiskLetter, 1)
        DiskLetter = DiskLetter & ":\"
        ' The sizes 50 and 20 passed here match the fixed-length strings declared above.
        retval = GetVolumeInformation(DiskLetter, tmpDiskName.Value, 50, _
                        tmpSerialNumber, tmpMaxCompLen, tmpSysFlags, tmpFileSystem.Value, 20)

        ' A zero return means the call failed, so all three values are reset instead of keeping
        ' those of an earlier drive.
        If retval = 0 Then
            mvarDiskName = ""
            mvarSerialNumber = 0
            mvarFileSystem = ""
        Else
            mvarDiskName = tmpDiskName.Value
            ' The fixed-length buffers are padded, so text is cut at the first null character;
            ' with no null the whole buffer is kept.
            tmppos = InStr(mvarDiskName, vbNullChar)
            If tmppos <> 0 Then mvarDiskName = Left(mvarDiskName, tmppos - 1)

            mvarSerialNumber = tmpSerialNumber

            mvarFileSystem = tmpFileSystem.Value
            tmppos = InStr(mvarFileSystem, vbNullChar)
            If tmppos <> 0 Then mvarFileSystem = Left(mvarFileSystem, tmppos - 1)
        End If

    End Sub

End Class
