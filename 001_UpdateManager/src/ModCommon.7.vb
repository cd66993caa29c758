' Shared helper routines for the program: region-code lookups, tilde-separated tag lists,
' query-string parsing, timed waits, clipboard writes, log files, user-role assignment, HTML
' fragment building and cover-art file names. Most functions are independent and work only on
' their arguments. A few read or write module-level state: UserSet fills UserIs and AdminMode,
' UserIsWho reads UserIs, and Commandline can set PathCurrent. UserSet therefore has to run before
' UserIsWho returns a useful answer.
Imports System.Security

Partial Module ModCommon

  ''' <summary>
  ''' Codes that UserSet matches exactly; the last two both map to the MomOrDad role.
  ''' </summary>
  Public Const UserCodeKEITHER As String = "DLARSEN"
  Public Const UserCodeJGORMAN As String = "PHOLT"
  Public Const UserCodeRSMITH As String = "TMARSH"
  Public Const UserCodeJSMITH As String = "AMARSH"

  ''' <summary>
  ''' Maps a two-letter code to a US state, DC or Canadian province or territory name, and "IT" to
  ''' "International". The match is case-sensitive, so "ca" or any unknown code returns "NONE".
  ''' </summary>
  Public Function State(Code As String) As String
    Select Case Code
      Case "AL" : Return "Alabama"
      Case "AK" : Return "Alaska"
      Case "AZ" : Return "Arizona"
      Case "AR" : Return "Arkansas"
      Case "CA" : Return "California"
      Case "CO" : Return "Colorado"
      Case "CT" : Return "Connecticut"
      Case "DE" : Return "Delaware"
      Case "DC" : Return "District of Columbia"
      Case "FL" : Return "Florida"
      Case "GA" : Return "Georgia"
      Case "HI" : Return "Hawaii"
      Case "ID" : Return "Idaho"
      Case "IL" : Return "Illinois"
      Case "IN" : Return "Indiana"
      Case "IA" : Return "Iowa"
      Case "KS" : Return "Kansas"
      Case "KY" : Return "Kentucky"
      Case "LA" : Return "Louisiana"
      Case "ME" : Return "Maine"
      Case "MD" : Return "Maryland"
      Case "MA" : Return "Massachusetts"
      Case "MI" : Return "Michigan"
      Case "MN" : Return "Minnesota"
      Case "MS" : Return "Mississippi"
      Case "MO" : Return "Missouri"
      Case "MT" : Return "Montana"
      Case "NE" : Return "Nebraska"
      Case "NV" : Return "Nevada"
      Case "NH" : Return "New Hampshire"
      Case "NJ" : Return "New Jersey"
      Case "NM" : Return "New Mexico"
      Case "NY" : Return "New York"
      Case "NC" : Return "North Carolina"
      Case "ND" : Return "North Dakota"
      Case "OH" : Return "Ohio"
      Case "OK" : Return "Oklahoma"
      Case "OR" : Return "Oregon"
      Case "PA" : Return "Pennsylvania"
      Case "RI" : Return "Rhode Island"
      Case "SC" : Return "South Carolina"
      Case "SD" : Return "South Dakota"
      Case "TN" : Return "Tennessee"
      Case "TX" : Return "Texas"
      Case "UT" : Return "Utah"
      Case "VT" : Return "Vermont"
      Case "VA" : Return "Virginia"
      Case "WA" : Return "Washington"
      Case "WV" : Return "West Virginia"
      Case "WI" : Return "Wisconsin"
      Case "WY" : Return "Wyoming"
      Case "AB" : Return "Alberta"
      Case "BC" : Return "British Columbia"
      Case "MB" : Return "Manitoba"
      Case "NB" : Return "New Brunswick"
      Case "NL" : Return "Newfoundland"
      Case "NS" : Return "Nova Scotia"
      Case "NT" : Return "Northwest Territories"
      Case "NU" : Return "Nunavut"
      Case "ON" : Return "Ontario"
      Case "PE" : Return "Prince Edward Island"
      Case "QC" : Return "Quebec"
      Case "SK" : Return "Saskatchewan"
      Case "YT" : Return "Yukon"

      Case "IT" : Return "International"
      Case Else : Return "NONE"
    End Select
  End Function

  ''' <summary>
  ''' Runs CInt(Seconds * 100) + 1 sleeps of 10 ms with message pumping between them when DoDoevents is True, so 1.5 seconds
  ''' gives 151 passes, about 1.51 s plus the time spent in DoEvents. A negative value gives no
  ''' passes.
  ''' </summary>
  Public Sub Wait(Seconds As Single, DoDoevents As Boolean)
    For count As Integer = 0 To CInt(Seconds * 100)
      Threading.Thread.Sleep(10)

      ' Pumping messages on each pass keeps the UI responsive during the wait.
      If DoDoevents Then Application.DoEvents()
    Next
  End Sub

  ''' <summary>
  ''' Treats the whole argument string as one path after removing every double quote. With no
  ''' arguments it returns an empty string and leaves PathCurrent unchanged.
  ''' </summary>
  Public Function Commandline(Makecurrentdirectory As Boolean) As String
    Dim S As String = String.Empty
    If Command() <> "" Then
      S = Command().Replace(Chr(34), "")
      If Makecurrentdirectory = True Then PathCurrent = FileGetDirectory(S)
    End If
    Return S
  End Function

  ''' <summary>
  ''' Returns the label for argument 0 (depends on ModInfo.Orgcodex), "Adult" for 1, and an empty
  ''' string for any other value.
  ''' </summary>
  Public Function PersonDescrip(Arg As Integer) As String
    Dim S As String = String.Empty
    Select Case Arg
      Case 0
        Select Case ModInfo.Orgcodex
          Case EnumOrgcodex.EducationalConnections, EnumOrgcodex.LibraryConnection
            S = "Player"
          Case Else
            S = "Quizzer"
        End Select
      Case 1
        S = "Adult"
    End Select
    Return S
  End Function

  Public Function QuerystringValue(Arg As String, Targ As String) As String
    Dim S As String = String.Empty
    'Target String is like 'type'
    Dim sAry() As String = Arg.Split(New String() {"?", "&"}, StringSplitOptions.RemoveEmptyEntries)
    For Each Part As String In sAry
      'Part is like 'type=poem'
      If Part.Length >= Targ.Length Then
        ' Matches the part whose name before "=" equals Targ, and the first such part wins. If the part has no
        ' "=", IndexOf returns -1 and the whole part is returned.
        If Part.Split("="c)(0) = Targ Then
          Dim Ix As Integer = Part.IndexOf("=")
          S = Part.Substring(Ix + 1)
          Exit For
        End If
      End If
    Next
    Return S
  End Function


  ''' <summary>
  ''' ToWin32 keeps only red, green and blue, so colors that differ only in alpha compare equal.
  ''' Unequal colors fall off the end and return the default False.
  ''' </summary>
  Public Function ColorCompare(Color1 As Color, Color2 As Color) As Boolean
    'example:             If ColorCompare(Color1, Color2) = True Then
    Dim I1 As Integer = ColorTranslator.ToWin32(Color1)
    Dim I2 As Integer = ColorTranslator.ToWin32(Color2)
    If I1 = I2 Then Return True
  End Function

  ''' <summary>
  ''' Returns a count, not a top index: an array of 3 gives 3. Non-arrays are asked for Count
  ''' through late binding, and Nothing or an object without Count returns the default 0.
  ''' </summary>
  Public Function ArrayMax(Obj As Object) As Integer
    If Obj IsNot Nothing Then
      If IsArray(Obj) Then
        Return Obj.Length
      Else
        Try
          Return Obj.Count
        Catch ex As Exception

        End Try
      End If
    End If
  End Function

  ''' <summary>
  ''' Keeps lines that start with the tag and strips that prefix. When RemoveTag is set, it also
  ''' removes later occurrences of the tag. Ix receives the position in Lines of the first kept
  ''' line, or -1 if none is kept. Example: {"a","#b","#c#d"} with "#" and RemoveTag True gives
  ''' {"b","cd"} and Ix 1. An empty tag keeps every line unchanged.
  ''' </summary>
  Public Function ArrayFilter(Lines() As String, TargetStartsWithTag As String, RemoveTag As Boolean, ByRef Ix As Integer) As List(Of String)
    Dim KeepLines As New List(Of String)
    Ix = -1
    Dim ctr As Integer
    For Each Line As String In Lines
      If TargetStartsWithTag = "" Or Line.StartsWith(TargetStartsWithTag) Then
        If TargetStartsWithTag <> "" Then
          Line = Line.Substring(TargetStartsWithTag.Length)
        End If
        If RemoveTag = True AndAlso TargetStartsWithTag <> "" Then
          Line = Line.Replace(TargetStartsWithTag, "")
        End If
        KeepLines.Add(Line)
        If Ix = -1 Then
          Ix = ctr
        End If
      End If
      ctr += 1
    Next
    Return KeepLines
  End Function

  ''' <summary>
  ''' Builds an array of the same length, filling each slot from an index chosen by RandomGetUsed.
  ''' The same UsedList is passed on every call. Nothing in gives Nothing out.
  ''' </summary>
  Public Function ArrayRandomize(Arg() As Integer) As Integer()
    Dim A() As Integer = Nothing
    If Arg IsNot Nothing Then
      ReDim A(Arg.GetUpperBound(0))
      Dim UsedList(Arg.GetUpperBound(0)) As Boolean
      For Ix = 0 To Arg.Length - 1
        Dim aRandomIx As Integer = RandomGetUsed(0, Arg.Length - 1, UsedList, -1)
        A(Ix) = Arg(aRandomIx)
      Next
    End If
    Return A
  End Function

  ''' <summary>
  ''' For "a~b~c" and index 1, returns "b". An index past the last part, or an empty Arg, returns an
  ''' empty string.
  ''' </summary>
  Public Function TagItemDataFromIndex(Arg As String, Index As Integer) As String
    'This applies to Combo Boxes (control) and anytime an object is created with an array of tags separated by ~ (tildes)
    Dim S As String = String.Empty
    If Arg <> "" Then
      Dim Parts() As String = Arg.Split("~")
      If Index <= Parts.Length - 1 Then
        S = Parts(Index)
      End If
    End If
    Return S
  End Function


  ''' <summary>
  ''' Returns the index of the first part equal to ItemData, or -1 when there is no match or Arg is
  ''' empty. For "a~b~c" and "c", it returns 2.
  ''' </summary>
  Public Function TagIndexFromItemData(Arg As String, ItemData As String) As Integer
    'This applies to Combo Boxes (control) and anytime an object is created with an array of tags separated by ~ (tildes)
    Dim Ix As Integer = -1
    If Arg <> "" Then
      Dim Parts() As String = Arg.Split("~")
      For ctr = 0 To Parts.Length - 1
        If Parts(ctr) = ItemData Then
          Ix = ctr
          Exit For
        End If
      Next
    End If
    Return Ix
  End Function

  ''' <summary>
  ''' Only the Georg program does anything here: it puts a full .pdf path ending in Arg onto the
  ''' clipboard.
  ''' </summary>
  Public Sub PdfSetName(Arg As String)
    If ProgInfo.Id = EnumProgId.Georg Then
      ClipboardSetText("C:\Users\DLarsen\Documents\" & Arg & ".pdf")
    End If
  End Sub

  Public Sub ClipboardSetText(Arg As String, Optional TextDataFormatTemp As TextDataFormat = TextDataFormat.Text)
    ' Clear and SetText each get up to 10 attempts, with messages pumped after every failure.
    ' After 10 failures the step gives up without raising. An empty Arg leaves the clipboard
    ' cleared.
    Dim ctr As Integer
    'due to a weird bug, the clipboard must be cleared immediately before setting its text
    Do Until ctr >= 10
      Try
        Clipboard.Clear()
      Catch ex As Exception
        Application.DoEvents()
        ctr += 1
        Continue Do
      End Try
      Exit Do
    Loop

    If Arg <> "" Then
      ctr = 0
      Do Until ctr >= 10
        Try
          Clipboard.SetText(Arg, TextDataFormatTemp)
        Catch ex As Exception
          Application.DoEvents()
          ctr += 1
          Continue Do
        End Try
        Exit Do
      Loop
    End If
  End Sub

  Public Function ComputerNameGet() As String
    Dim S As String = String.Empty
    Dim CurrentWindowsIdentity As Principal.WindowsIdentity = Principal.WindowsIdentity.GetCurrent
    S = CurrentWindowsIdentity.Name
    S = S.Replace("\", "~")
    S = S.Replace("/", "~")
    Dim Parts() As String = S.Split("~")
    S = Parts(0)
    'Quality Control
    Dim S2 As String = String.Empty
    ' Keeps only characters accepted by IsAlpha or IsNumeric, so other symbols are dropped from
    ' the name.
    For ctr = 0 To S.Length - 1
      Dim C As String = S.Substring(ctr, 1)
      If IsAlpha(C, "") Or IsNumeric(C) Then
        S2 &= C
      End If
    Next
    S = S2
    Return S
  End Function

  Public Sub LogFilePurge()
    Dim Di As New System.IO.DirectoryInfo(PathAppDataLogs)
    ' Only files whose names begin with the program id followed by a space are considered.
    Dim a As IO.FileInfo() = Di.GetFiles(ProgInfo.Id.ToString & " *")
    For Each CurrentFi As IO.FileInfo In a
      Dim DaysOld As Integer = DateDiff(DateInterval.Day, CurrentFi.LastWriteTime, DateTime.Now)
      ' A file last written 8 days ago is deleted, while one written exactly 7 days ago is kept.
      If DaysOld > 7 Then
        CurrentFi.Delete()
      End If
    Next
  End Sub

  Public Sub LogFileWrite(Arg As String)
    If DevelopmentMode = False Then
      ' The invariant format keeps timestamps identical across regional settings. Each entry is
      ' one line: timestamp, tab, message.
      Dim DateTimeString As String = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
      FileWriteAllText(FileLog, DateTimeString & vbTab & Arg & vbCrLf, True)
    End If
  End Sub

  ''' <summary>
  ''' Returns the default False when UserIs differs, so it is only meaningful after UserSet has run.
  ''' </summary>
  Public Function UserIsWho(IsItThisUser As EnumUserIs) As Boolean
    'This is for quick reference
    'Example "UserIsWho(EnumUserIs.Talsalio)"
    If UserIs = IsItThisUser Then
      Return True
    End If
  End Function

  Public Sub UserSet(ValCode As String)


    If AdminMode = True Then
      UserIs = EnumUserIs.Belvabex
    End If

    Select Case ValCode
      Case UserCodeKEITHER
        UserIs = EnumUserIs.Belvabex
      Case UserCodeJGORMAN
        UserIs = EnumUserIs.Talsalio
      Case UserCodeRSMITH, UserCodeJSMITH
        UserIs = EnumUserIs.MomOrDad
      Case Else
        ' Select Case True takes the first true branch, so a "QWRITER-" code outranks
        ' DevelopmentMode.
        Select Case True
          Case ValCode.StartsWith("QWRITER-")
            UserIs = EnumUserIs.OfficialWriter
          Case DevelopmentMode = True
            UserIs = EnumUserIs.Belvabex
          Case Else
            UserIs = EnumUserIs.OrdinaryPerson
        End Select
    End Select

    ' Outside org mode, the three roles listed turn AdminMode on. Any other role leaves AdminMode
    ' as it was instead of turning it off.
    If UseOrgForModes = True Then
      AdminMode = AdminModeFromOrg
    Else
      Select Case UserIs
        Case EnumUserIs.Talsalio, EnumUserIs.Belvabex, EnumUserIs.MomOrDad
          AdminMode = True
      End Select
    End If

  End Sub

  ''' <summary>
  ''' Args are read as name/value pairs, so an even count is required. ("color","red","width","5px")
  ''' gives "color:red; width:5px;".
  ''' </summary>
  Public Function HtmlStyle(ParamArray Args() As String) As String
    Dim S As String = String.Empty
    For ctr = 0 To Args.Length - 1 Step 2
      If ctr <> 0 Then
        S &= " "
      End If
      S &= Args(ctr) & ":" & Args(ctr + 1) & ";"
    Next
    Return S
  End Function

  ''' <summary>
  ''' Args are name/value pairs, and each value passes through Quotes. A space always follows the
  ''' tag name, so a call with no pairs gives "&lt;br &gt;".
  ''' </summary>
  Public Function HtmlTag(Tag As String, ParamArray Args() As String) As String
    Dim S As String = "<" & Tag & " "
    For ctr = 0 To Args.Length - 1 Step 2
      If ctr <> 0 Then
        S &= " "
      End If
      S &= Args(ctr) & "=" & Quotes(Args(ctr + 1))
    Next
    S &= ">"
    Return S
  End Function

  ''' <summary>
  ''' The path is a fixed covers folder, then a SeasonAndSub subfolder, then the name from
  ''' CoverArtFilename.
  ''' </summary>
  Public Function CoverArtFile(SeasonAndSub As String, Orgcode As String, Driver As String) As String
    Dim Filename As String = CoverArtFilename(SeasonAndSub, Orgcode, Driver)
    Dim Filespec As String = "C:\Users\DLarsen\Documents\Studio Projects\Graphics\Covers\" & SeasonAndSub & "\" & Filename
    Return Filespec
  End Function

  ''' <summary>
  ''' Driver is appended only when the org code maps to CMA and Driver is non-empty. The result is
  ''' lower-cased: "S12", "ABC", "Red" gives "s12_abc_red.jpg" for CMA and "s12_abc.jpg" otherwise.
  ''' </summary>
  Public Function CoverArtFilename(SeasonAndSub As String, Orgcode As String, Driver As String) As String
    Dim S As String = SeasonAndSub & "_" & Orgcode

    Select Case OrgcodeOrgcodex(Orgcode)
      Case EnumOrgcodex.USQS, EnumOrgcodex.WMC
        Driver = ""
      Case EnumOrgcodex.CMA
        If Driver <> "" Then
          S &= "_" & Driver
        End If
    End Select
    S &= ".jpg"
    Return S.ToLower
  End Function

End Module
