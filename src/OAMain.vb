' The program's start, its one licence check and the licence file's INI settings.
Module OAMain

  ' The parameters of the PLUS authorization code. LanmeRixSecurity starts from them too: its
  ' start-up check runs in its constructor, before Main can set them.
  Friend Const PlusCode1 As Integer = 918273
  Friend Const PlusCode2 As Integer = 51234567

  Public oaSec As LanmeRixSecurity

  Public Sub Main()
    oaSec = New LanmeRixSecurity
    oaSec.Code1 = PlusCode1
    oaSec.Code2 = PlusCode2
    If Not oaSec.Authorized Then
      oaSec.CheckNewCode(InputBox("Site ID: " & oaSec.SerialTXT & vbCrLf & "Authorization code:", My.Application.Info.Title))
    End If
  End Sub

  ' Returns the value of key in section of an INI file, or "" where the file, section or key is missing.
  Public Function GetINISetting(ByVal fileName As String, ByVal section As String, ByVal key As String) As String
    Dim lines As New List(Of String)
    Dim sectionEnd As Integer
    If System.IO.File.Exists(fileName) Then lines.AddRange(System.IO.File.ReadAllLines(fileName))
    Dim iloc As Integer = FindINIKey(lines, section, key, sectionEnd)
    If iloc < 0 Then Return ""
    Return Trim(Mid(lines(iloc), InStr(lines(iloc), "=") + 1))
  End Function

  ' Replaces the value of key in section, or adds the key, the section or the file; the rest of the file stays.
  Public Sub SaveINISetting(ByVal fileName As String, ByVal section As String, ByVal key As String, ByVal value As String)
    Dim lines As New List(Of String)
    Dim sectionEnd As Integer
    If System.IO.File.Exists(fileName) Then lines.AddRange(System.IO.File.ReadAllLines(fileName))
    Dim iloc As Integer = FindINIKey(lines, section, key, sectionEnd)
    If iloc >= 0 Then
      lines(iloc) = key & "=" & value
    ElseIf sectionEnd >= 0 Then
      lines.Insert(sectionEnd, key & "=" & value)
    Else
      lines.Add("[" & section & "]")
      lines.Add(key & "=" & value)
    End If
    System.IO.File.WriteAllLines(fileName, lines)
  End Sub

  ' Returns the index of the key's line, or -1; sectionEnd is the index after the section's last line, or -1 where there is no section.
  Private Function FindINIKey(ByVal lines As List(Of String), ByVal section As String, ByVal key As String, ByRef sectionEnd As Integer) As Integer
    Dim inSection As Boolean = False
    sectionEnd = -1
    For i As Integer = 0 To lines.Count - 1
      Dim text As String = Trim(lines(i))
      If text.StartsWith("[") And text.EndsWith("]") Then
        inSection = String.Equals(Trim(Mid(text, 2, Len(text) - 2)), section, StringComparison.OrdinalIgnoreCase)
        If inSection Then sectionEnd = i + 1
      ElseIf inSection And text <> "" Then
        sectionEnd = i + 1
        If InStr(text, "=") > 0 AndAlso String.Equals(Trim(Left(text, InStr(text, "=") - 1)), key, StringComparison.OrdinalIgnoreCase) Then Return i
      End If
    Next
    Return -1
  End Function

End Module
