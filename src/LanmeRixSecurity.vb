''' <summary>
''' Decides whether this installation is licensed by tying an authorization code to the C drive
''' volume serial number. Construction reads the drive serial, records it in the machine registry,
''' loads the stored license string, splits it into code, product flags and maintenance flag, and
''' hands the code to SecurityCheck. SecurityCheck and CheckNewCode compare the code against values
''' derived from the serial by OAScrypt and OAScryptPLUS, or against the wildcard, and set the
''' shared Authorized, PLUSAuthorized and product-flag fields. CheckNewCode also writes an accepted
''' code to the license file so the next construction finds it.
''' </summary>
Friend Class LanmeRixSecurity
  Private mDebugger As Boolean
  Private loDebugFlag As Boolean
  Private mvarPath As String
  Private mvarDBName As String
  Private mvarSerialNum As Integer
  Private mvarSerialTXT As String
  ''' <summary>
  ''' Mask and offset used by OAScryptPLUS. They start from OAMain values and can be replaced
  ''' through Code1 and Code2, but the check made during construction runs before any setter can be
  ''' called, so it uses the starting values.
  ''' </summary>
  Private mvarCode1 As Integer = OAMain.PlusCode1
  Private mvarCode2 As Integer = OAMain.PlusCode2
  Private mvarWildCard As String
  Private mvarAuthorizeCode As String
  Private mvarAuthorized As Boolean
  Private mvarPlusAuthorized As Boolean
  Private mvarProductFlags As Integer
  Private mvarMaintenanceFlag As Integer

  Public Property serialnum() As Integer
    Get
      serialnum = mvarSerialNum
    End Get
    Set(ByVal value As Integer)
      mvarSerialNum = value
    End Set
  End Property

  Public Property Authorized() As Boolean
    Get
      Return mvarAuthorized
    End Get
    Set(ByVal value As Boolean)
      mvarAuthorized = value
    End Set
  End Property

  Public ReadOnly Property AuthorizeCode() As String
    Get
      AuthorizeCode = mvarAuthorizeCode
    End Get
  End Property

  Public ReadOnly Property MaintenanceFlag() As Integer
    Get
      MaintenanceFlag = mvarMaintenanceFlag
    End Get
  End Property

  Public Property ProductFlags() As Integer
    Get
      ProductFlags = mvarProductFlags
    End Get
    Set(ByVal value As Integer)
      mvarProductFlags = value
    End Set
  End Property

  Public Property PLUSAuthorized() As Boolean
    Get
      PLUSAuthorized = mvarPlusAuthorized
    End Get
    Set(ByVal value As Boolean)
      mvarPlusAuthorized = value
    End Set
  End Property

  Public Property SerialTXT() As String
    Get
      Return mvarSerialTXT
    End Get
    Set(ByVal value As String)
      mvarSerialTXT = value
    End Set
  End Property

  Public WriteOnly Property Code1() As Integer
    Set(ByVal value As Integer)
      mvarCode1 = value
    End Set
  End Property

  Public WriteOnly Property Code2() As Integer
    Set(ByVal value As Integer)
      mvarCode2 = value
    End Set
  End Property

  Public WriteOnly Property WildCard() As String
    Set(ByVal value As String)
      mvarWildCard = value
    End Set
  End Property

  ''' <summary>
  ''' Runs once from New. Any runtime error shows a message box and skips the remaining steps, so
  ''' fields not yet set keep their defaults.
  ''' </summary>
  Private Sub Class_Initialize_Renamed()
    On Error GoTo PROC_ERR
    Dim Item As String
    '
    mvarSerialNum = OASDriveSerial()
    mvarSerialTXT = CStr(mvarSerialNum)
    '
    Dim oldSiteId As String = Registry.ReadRegistry(Registry.Hives.HKEY_LOCAL_MACHINE, "SOFTWARE\echive\Security", "SiteID")
    ' SiteID in the machine registry is rewritten only when it differs from the current drive
    ' serial.
    If oldSiteId <> CStr(mvarSerialNum) Then
      Registry.WriteRegistry(Registry.Hives.HKEY_LOCAL_MACHINE, "SOFTWARE\echive\Security\", "SiteID", Registry.InTypes.ValString, CStr(mvarSerialNum))
    End If
    Dim auth As String = GetSetting(My.Application.Info.Title, "security", "sernum", "")
    '05g16 Force move to file
    If OAFileExists(My.Application.Info.DirectoryPath & "\echive.license") Then
      ' The License entry in the license file takes priority. If the file lacks that entry, or the
      ' file is absent, the per-user setting is used and is copied into the file together with
      ' SiteID.
      auth = OAMain.GetINISetting(My.Application.Info.DirectoryPath & "\echive.license", My.Application.Info.Title, "License")
      If auth = "" Then
        auth = GetSetting(My.Application.Info.Title, "security", "sernum", "")
        If auth <> "" Then
          OAMain.SaveINISetting(My.Application.Info.DirectoryPath & "\echive.license", My.Application.Info.Title, "License", auth)
          OAMain.SaveINISetting(My.Application.Info.DirectoryPath & "\echive.license", My.Application.Info.Title, "SiteID", CStr(mvarSerialNum))
        End If
      End If
    Else
      auth = GetSetting(My.Application.Info.Title, "security", "sernum", "")
      If auth <> "" Then
        OAMain.SaveINISetting(My.Application.Info.DirectoryPath & "\echive.license", My.Application.Info.Title, "License", auth)
        OAMain.SaveINISetting(My.Application.Info.DirectoryPath & "\echive.license", My.Application.Info.Title, "SiteID", CStr(mvarSerialNum))
      End If
    End If
    '
    Dim iloc As Short
    Dim jloc As Short
    '05g16 special revisa security code
    If auth <> "" Then
      'looking for first hyphen
      iloc = InStr(1, auth, "-")
      'if (found hyphen) then
      If iloc > 0 Then
        ' Takes everything after the first hyphen. For "123-4", Item is "4" and becomes the
        ' product flags. For "123-4-7", Item is "4-7", which is not numeric, so the flags come
        ' from the second-hyphen branch below.
        Item = Right(auth, Len(auth) - iloc)
        'Get the product flags
        If IsNumeric(Item) Then
          mvarProductFlags = CInt(Item)
        End If
        mvarAuthorizeCode = Left(auth, iloc - 1)
        'else
      Else
        'ensure stray of 2 without hyphen becomes just authorization code
        mvarAuthorizeCode = auth
      End If
      ' With no hyphen, iloc is 0, so the search starts at position 1 and also finds nothing. For
      ' "123-4-7", jloc is 6: the maintenance flag becomes 7 from the tail, and the product flags
      ' become 4 from Mid(auth, 5, 1).
      jloc = InStr(iloc + 1, auth, "-")
      If jloc > 0 Then
        Item = Right(auth, Len(auth) - jloc)
        'Get the maintenance and product flags
        If IsNumeric(Item) Then
          mvarMaintenanceFlag = CInt(Item)
        End If
        Item = Mid(auth, (iloc + 1), jloc - iloc - 1)
        If IsNumeric(Item) Then
          mvarProductFlags = CInt(Item)
        End If
      End If
      ' Authorized is cleared before the check, so only a matching code sets it. A code that is
      ' neither numeric nor the wildcard never reaches SecurityCheck.
      mvarAuthorized = False
      If IsNumeric(mvarAuthorizeCode) Or (mvarAuthorizeCode = mvarWildCard) Then
        Dim checkCode As String = mvarAuthorizeCode
        ' CInt drops leading zeros, so "00123" is checked as "123". A numeric code outside Integer
        ' range raises an error that is handled by PROC_ERR.
        If IsNumeric(mvarAuthorizeCode) Then checkCode = CStr(CInt(mvarAuthorizeCode))
        If SecurityCheck(checkCode) Then
          mvarAuthorized = True
        End If
      End If
    End If
PROC_EXIT:
    Exit Sub
PROC_ERR:
    MsgBox(" (Server.Class_Initialize)" & Err.Description)
    GoTo PROC_EXIT
  End Sub

  Public Sub New()
    mvarWildCard = "<WILDCARD_CODE>"
    ' The wildcard must be set before initialization, because initialization compares the stored
    ' code with it.
    Call Class_Initialize_Renamed()
  End Sub

  Public Function OAFileExists(ByVal sFilename As String) As Boolean

    'Purpose   : Returns True/False if a file exists
    'Inputs :
    '         sFilename The name of the file to check
    'Returns   : True or False
    'Source    : Access Developers Handbook
    '
    On Error GoTo PROC_ERR
    '
    If sFilename = "" Then Return False
    If System.IO.File.Exists(sFilename) Then
      Return True
    Else
      Return False
    End If
PROC_EXIT:
    Exit Function

PROC_ERR:
    ' An error during the check is reported as False rather than raised.
    Return False
  End Function

  Private Function OASDriveSerial() As Integer
    Dim oaDsk As New OADisks
    On Error GoTo PROC_ERR
    'Get the C drive serial number.
    oaDsk.GetDiskInfo("C:\")
    ' Math.Abs keeps the returned serial non-negative. On an error a message is shown and the
    ' function returns 0, and later checks then use that value.
    Return Math.Abs(oaDsk.SerialNumber)
PROC_EXIT:
    Exit Function

PROC_ERR:
    MsgBox("OASDriveSerial " & Err.Description)
    Resume PROC_EXIT
  End Function

  ''' <summary>
  ''' Accepts a code written as "code" or "code-flags", with "." treated as "-". Because tmpCode is
  ''' ByRef, the replacement is visible to the caller. An empty string returns the default False.
  ''' </summary>
  Public Function SecurityCheck(ByRef tmpCode As String) As Boolean
    ' Purpose   : Authorization code check
    ' Arguments :
    '          tmpCode  [in] The code obtained from the user
    ' Returns   : True or False
    On Error GoTo PROC_ERR
    If tmpCode = "" Then Exit Function
    ' v3h18 tighten this up
    'Has the hyphen
    tmpCode = Replace(tmpCode, ".", "-")
    Dim Item As String
    Dim iloc As Short
    Dim jcode As String
    iloc = InStr(1, tmpCode, "-")
    'if (found hyphen) then[4]
    If iloc > 0 Then
      'GET THE PRODUCT FLAGS[5]
      Item = Right(tmpCode, Len(tmpCode) - iloc)
      If IsNumeric(Item) Then
        mvarProductFlags = CInt(Item)
      End If
      jcode = Left(tmpCode, iloc - 1)
    Else
      jcode = tmpCode
    End If
    ' SerialTXT is reset to the current serial on every check, overwriting any value set through
    ' the property.
    mvarSerialTXT = CStr(mvarSerialNum)
    If jcode = "" Then
      SecurityCheck = False
      mvarAuthorized = False
      mvarPlusAuthorized = False
      Exit Function
    End If
    ' Three accepted forms are tried in order: the standard code for the serial or the wildcard,
    ' then the standard code for the negated serial, then the PLUS code or the wildcard followed
    ' by "p". Only the last form sets PLUSAuthorized.
    If jcode = OAScrypt(mvarSerialNum) Or jcode = mvarWildCard Then
      'Authorized : return=1[14]
      SecurityCheck = True
      mvarAuthorized = True
      mvarPlusAuthorized = False
      Exit Function
    End If
    '11a26
    If jcode = (OAScrypt(-mvarSerialNum)) Then
      'Authorized : return=1[14]
      SecurityCheck = True
      mvarAuthorized = True
      mvarPlusAuthorized = False
      Exit Function
    End If
    If jcode = (OAScryptPLUS(mvarSerialNum)) Or jcode = mvarWildCard + "p" Then
      'Authorized : return=1[14]
      SecurityCheck = True
      mvarAuthorized = True
      mvarPlusAuthorized = True
      Exit Function
    End If
    ' A failed match returns False without clearing Authorized or PLUSAuthorized.
    SecurityCheck = False
PROC_EXIT:
    Exit Function

PROC_ERR:
    Exit Function
  End Function

  ''' <summary>
  ''' Derives the standard code by masking the serial with a fixed bit pattern, adding a fixed
  ''' offset and returning the sum as text. The string constant is converted to Integer on
  ''' assignment, and rounding a whole number leaves it unchanged.
  ''' </summary>
  Private Function OAScrypt(ByRef innum As Integer) As String
    'Obscure the integer v3c04 add in params
    Dim tt As Integer
    Dim Scrambled As Integer
    tt = "827036"
    Scrambled = innum And tt
    OAScrypt = CStr(System.Math.Round(Scrambled, 0) + 76798669)
    Exit Function
  End Function

  Private Function OAScryptPLUS(ByRef innum As Integer) As String
    'Obscure the integer v3c04 add in params
    Dim Scrambled As Integer
    ' Same shape as OAScrypt, but it uses the absolute serial, so +serial and -serial give the
    ' same PLUS code, and it takes its mask from Code1 and its offset from Code2.
    Scrambled = CInt(Math.Abs(innum)) And mvarCode1
    OAScryptPLUS = CStr(Math.Round(Scrambled, 0) + mvarCode2)
    Exit Function

  End Function


  ''' <summary>
  ''' Validates a newly entered code with the same matching order as SecurityCheck. On success it
  ''' saves the whole normalized input, flags included, as the License entry, so the next
  ''' construction loads it. On failure it shows a message box.
  ''' </summary>
  Public Function CheckNewCode(ByRef inCode As String) As Boolean
    ' Purpose   : Authorization code check
    '          inCode  [in] The code obtained from the user
    ' Returns   : True or False
    Dim Item As String
    Dim jcode As String
    Dim iloc As Integer
    inCode = Replace(inCode, ".", "-")
    'Has the hyphen
    iloc = InStr(1, inCode, "-")
    'if (found hyphen) then
    If iloc > 0 Then
      'GET THE PRODUCT FLAGS
      Item = Right(inCode, Len(inCode) - iloc)
      ' Product flags are taken from the suffix before the code is checked, so they change even
      ' when the code is then rejected.
      If IsNumeric(Item) Then
        mvarProductFlags = CInt(Item)
      End If
      jcode = Left(inCode, iloc - 1)
    Else
      jcode = inCode
    End If
    ' An empty code part, as in the input "-5", is rejected without showing the failure message.
    If jcode = "" Then
      CheckNewCode = False
      Exit Function
    End If
    'v3C31 include serial number authentication
    If (jcode = OAScrypt(mvarSerialNum) Or jcode = mvarWildCard) Then
      OAMain.SaveINISetting(My.Application.Info.DirectoryPath & "\echive.license", My.Application.Info.Title, "License", inCode)
      CheckNewCode = True
      mvarAuthorized = True
      Exit Function
    End If
    If jcode = OAScrypt(-mvarSerialNum) Then
      OAMain.SaveINISetting(My.Application.Info.DirectoryPath & "\echive.license", My.Application.Info.Title, "License", inCode)
      CheckNewCode = True
      mvarAuthorized = True
      Exit Function
    End If

    If (jcode = OAScryptPLUS(mvarSerialNum)) Or (inCode = mvarWildCard & "p") Then
      OAMain.SaveINISetting(My.Application.Info.DirectoryPath & "\echive.license", My.Application.Info.Title, "License", inCode)
      CheckNewCode = True
      mvarAuthorized = True
      mvarPlusAuthorized = True
      Exit Function
    Else
      ' The OK/Cancel choice is not read; the result is False either way.
      MsgBox("Authorization Failed!" & vbCr & vbCrLf & _
             "The product will remain in trial mode!" & vbCr & vbCrLf, MsgBoxStyle.OkCancel, My.Application.Info.Title)
      CheckNewCode = False
      Exit Function
    End If
  End Function

End Class
