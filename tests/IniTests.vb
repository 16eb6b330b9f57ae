''' <summary>
''' Runs GetINISetting and SaveINISetting on a temporary file through a missing file, section or
''' key, then replacing, inserting and appending, and checks every line.
''' </summary>
Public Class IniTests

  <Fact>
  Public Sub IniSettings_FollowTheIniRules()
    Dim file As String = System.IO.Path.GetTempFileName()
    ' GetTempFileName creates the file, so it is deleted to test a missing file.
    System.IO.File.Delete(file)
    Try
      Assert.Equal("", OAMain.GetINISetting(file, "ReVisa", "License"))
      System.IO.File.WriteAllLines(file, {"; kept", "[ReVisa]", "License=1", "SiteID=2", "", "[Other]", "License=3"})
      Assert.Equal("", OAMain.GetINISetting(file, "None", "License"))
      Assert.Equal("", OAMain.GetINISetting(file, "ReVisa", "None"))

      OAMain.SaveINISetting(file, "revisa", "LICENSE", "4")
      OAMain.SaveINISetting(file, "ReVisa", "Added", "5")
      OAMain.SaveINISetting(file, "New", "Key", "6")

      ' The key keeps the casing it was saved with. Added goes after SiteID and before the blank
      ' line, because blank lines don't extend a section.
      Assert.Equal({"; kept", "[ReVisa]", "LICENSE=4", "SiteID=2", "Added=5", "", "[Other]", "License=3", "[New]", "Key=6"},
                   System.IO.File.ReadAllLines(file))
      Assert.Equal("4", OAMain.GetINISetting(file, "REVISA", "license"))
      Assert.Equal("3", OAMain.GetINISetting(file, "Other", "License"))
    Finally
      System.IO.File.Delete(file)
    End Try
  End Sub

End Class
