<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The start, the start-up check and entering a code, through the program's own classes. Each test
' removes the licence file and the registry values that the program wrote.
Public Class LicenceTests
  Implements IDisposable

  Private ReadOnly Title As String = Global.ReVisa.My.MyProject.Application.Info.Title
  ''' <summary>
  ''' The licence file that the start-up check writes, in the program's directory.
  ''' </summary>
  Private ReadOnly LicenceFile As String = Global.ReVisa.My.MyProject.Application.Info.DirectoryPath & "\echive.license"

  Public Sub New()
    ' Clearing first removes anything an earlier run left, so each test starts with no licence.
    Dispose()
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    System.IO.File.Delete(LicenceFile)
    ' DeleteSetting raises an error for a missing setting, so the value is checked first.
    If GetSetting(Title, "security", "sernum") <> "" Then DeleteSetting(Title, "security", "sernum")
    Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\echive\Security", True)
      ' With False, DeleteValue does nothing where the value is missing.
      If key IsNot Nothing Then key.DeleteValue("SiteID", False)
    End Using
  End Sub

  <Fact>
  Public Sub Main_WithNoLicence_AsksForTheCodeWithTheSiteId()
    ' Cleared so the reads below use the instance that Main itself creates.
    OAMain.oaSec = Nothing
    Using boxes As New BoxCloser
      OAMain.Main()
      ' The only box is the InputBox. Closing it returns "", which CheckNewCode refuses without
      ' another box.
      Assert.Equal(1, boxes.Shown.Count)
      Assert.StartsWith(Title & "|", boxes.Shown(0))
      Assert.Contains("Site ID: " & OAMain.oaSec.SerialTXT, boxes.Shown(0))
    End Using
    Assert.False(OAMain.oaSec.Authorized)
    Assert.False(System.IO.File.Exists(LicenceFile))
  End Sub

  <Fact>
  Public Sub StartupCheck_MovesTheLicenceIntoTheFileAndParsesIt()
    ' A licence left in the per-user settings; the start-up check moves it into the file.
    SaveSetting(Title, "security", "sernum", "1234-5-7")
    Using boxes As New BoxCloser
      Dim sec As New LanmeRixSecurity
      Assert.Empty(boxes.Shown)
      Assert.Equal("1234-5-7", OAMain.GetINISetting(LicenceFile, Title, "License"))
      Assert.Equal(sec.SerialTXT, OAMain.GetINISetting(LicenceFile, Title, "SiteID"))
      Assert.Equal(sec.SerialTXT, Registry.ReadRegistry(Registry.Hives.HKEY_LOCAL_MACHINE, "SOFTWARE\echive\Security", "SiteID"))
      ' "1234-5-7" splits at the dashes into code 1234, product flags 5 and maintenance flag 7.
      Assert.Equal("1234", sec.AuthorizeCode)
      Assert.Equal(5, sec.ProductFlags)
      Assert.Equal(7, sec.MaintenanceFlag)
      Assert.False(sec.Authorized)

      ' Once the file holds a licence, a new instance reads it from there: "4321-2" gives code
      ' 4321 and flags 2.
      OAMain.SaveINISetting(LicenceFile, Title, "License", "4321-2")
      sec = New LanmeRixSecurity
      Assert.Equal("4321", sec.AuthorizeCode)
      Assert.Equal(2, sec.ProductFlags)
      Assert.Empty(boxes.Shown)
    End Using
  End Sub

  <Fact>
  Public Sub StartupCheck_TakesTheSiteSerialFromDriveC()
    Dim disk As New OADisks
    disk.GetDiskInfo("C:")
    ' The serial is compared as an absolute value, so a negative volume serial still matches.
    Assert.Equal(Math.Abs(disk.SerialNumber), New LanmeRixSecurity().serialnum)
  End Sub

  <Fact>
  Public Sub EnteringACode_RefusesWrongAndEmptyCodes()
    Dim sec As New LanmeRixSecurity
    sec.Code1 = OAMain.PlusCode1
    sec.Code2 = OAMain.PlusCode2
    Using boxes As New BoxCloser
      ' "1234.3" is refused with one failure box, yet its part after the dot still sets
      ' ProductFlags to 3.
      Assert.False(sec.CheckNewCode("1234.3"))
      Assert.Equal(1, boxes.Shown.Count)
      Assert.Contains("Authorization Failed!", boxes.Shown(0))
      Assert.Equal(3, sec.ProductFlags)

      Assert.False(sec.CheckNewCode(""))
      Assert.Equal(1, boxes.Shown.Count)
    End Using
    Assert.False(sec.Authorized)
    Assert.False(System.IO.File.Exists(LicenceFile))
    ' Neither an empty string nor a bare code passes SecurityCheck, and the instance stays
    ' unauthorized.
    Assert.False(sec.SecurityCheck(""))
    Assert.False(sec.SecurityCheck("1234"))
    Assert.False(sec.Authorized)
  End Sub

End Class
