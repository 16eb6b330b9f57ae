''' <summary>
''' Checks that GetDiskInfo cuts a path down to its root and fills the drive's details, then clears
''' them for a missing drive.
''' </summary>
Public Class DiskTests

  <Fact>
  Public Sub GetDiskInfo_ReadsDriveCAndResetsForAMissingDrive()
    Dim disk As New OADisks
    Dim drive As String = "C:\temp"
    ' The call rewrites drive in place, so it is passed by reference.
    disk.GetDiskInfo(drive)
    Assert.Equal("C:\", drive)
    Assert.NotEqual(0, disk.SerialNumber)
    For Each text As String In {disk.DiskName, disk.FileSystem}
      Assert.NotEqual("", text)
      Assert.Equal(Trim(text), text)
      Assert.DoesNotContain(vbNullChar, text)
    Next

    disk.GetDiskInfo("Q")
    Assert.Equal(0, disk.SerialNumber)
    Assert.Equal("", disk.DiskName)
    Assert.Equal("", disk.FileSystem)
  End Sub

End Class
