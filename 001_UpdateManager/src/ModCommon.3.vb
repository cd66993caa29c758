' Shared Windows Forms and file helpers: list view checking, grouping and lookup; rich text box
' selection by word or paragraph under a window-update lock; image list lookup for tool strip
' items; keypress filtering and scroll clamping; and file comparison, reading, filtering, deletion
' and name editing. RtxLock stores a caret and selection in module fields when it locks and
' restores them when it unlocks, so each lock call must be paired with an unlock before another
' box is locked. RtxSelword moves the selection with RtxChar and RtxSel and reads SelectedText at
' each step to decide where a word starts and ends. The image list functions try a key with a png
' suffix, then a bmp suffix, then the key as it is, so StripImage finds an image whichever way it
' was keyed.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.FileIO
Imports System.Text.RegularExpressions
Imports System.Reflection
Imports System.Net.Http

Partial Public Module ModCommon
    ''' <summary>
    ''' RtxSelword treats this pair of dashes as a word boundary and handles it differently
    ''' depending on whether punctuation is allowed.
    ''' </summary>
    Public Const DashTwo As String = "--"
    ''' <summary>
    ''' FileElipses puts this prefix in place of the directory part of a path.
    ''' </summary>
    Public Const FileElipsesBase As String = "...\"

#Region "List View"
    ''' <summary>
    ''' An Index of -1 checks every item; any other index up to the last one checks only that item.
    ''' An empty list is left unchanged.
    ''' </summary>
    Public Sub LsvCheck(ByRef Lsv As ListView, ByVal Index As Integer)
        If Lsv.Items.Count > 0 Then
            Select Case Index
                Case -1
                    For Each Item As ListViewItem In Lsv.Items
                        Item.Checked = True
                    Next
                Case Is <= Lsv.Items.Count - 1
                    Lsv.Items(Index).Checked = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Unchecks every item except the one at Index and resets its back color to white. Passing -1
    ''' clears all items, because no item has that index.
    ''' </summary>
    Public Sub LsvCheckboxClear(ByRef Lsv As ListView, ByVal Index As Integer)
        If Lsv.Items.Count > 0 Then
            For Each Item As ListViewItem In Lsv.Items
                If Item.Index <> Index Then
                    Item.Checked = False
                    Item.BackColor = Color.White
                End If
            Next
        End If
    End Sub

    Public Sub LsvRemove(ByRef Lsv As ListView, ByVal Arg As String)
        Dim Item As ListViewItem
        ' Removes only the first item that FindItemWithText returns; nothing happens when it finds
        ' none.
        Item = Lsv.FindItemWithText(Arg)
        If Item IsNot Nothing Then
            Lsv.Items.Remove(Item)
        End If
    End Sub

    Public Function LsvFindItem(Lsv As ListView, Col As String, Arg As String) As ListViewItem
        Dim ReturnItem As ListViewItem = Nothing
        For Each Item As ListViewItem In Lsv.Items
            ' With an empty Col the item's Tag is compared with Arg; otherwise the subitem whose
            ' Name is Col is compared. The first match is returned, or Nothing when there is none.
            If (Col = "" And Item.Tag = Arg) Or (Col <> "" AndAlso Item.SubItems(Col).Text = Arg) Then
                ReturnItem = Item
                Exit For
            End If
        Next
        Return ReturnItem
    End Function

    Public Sub LsvGroupsAddExt(ByRef Lsv As ListView, ByVal Exts() As EnumExt)
        ' A missing array is replaced by the default set of extensions. The group order set here
        ' is the order in which LsvGroupTagFind and LsvGroupxFindByTag test the groups.
        If Exts Is Nothing Then Exts = {EnumExt.exe, EnumExt.ques, EnumExt.qused, EnumExt.qpro, _
                                EnumExt.qwriter, EnumExt.qshare, EnumExt.datadb, EnumExt.None}
        For Each Ext As EnumExt In Exts
            Lsv.Groups.Add(New ListViewGroup(ExtDescrip(Ext), HorizontalAlignment.Left))
            ' The tag is a dot plus the enum name, so EnumExt.exe gives the tag ".exe", which the
            ' tag finders look for inside a file name.
            Lsv.Groups(Lsv.Groups.Count - 1).Tag = "." & Ext.ToString()
        Next
    End Sub


    Public Sub LsvGroupTagFind(ByRef Item As ListViewItem, ByVal Arg As String)
        If Item.ListView.Groups.Count > 0 Then
            For intC As Integer = 0 To Item.ListView.Groups.Count - 1
                ' This is a substring test on the lowercased name, not a test of how the name
                ' ends. For "Setup.EXE" the result is "setup.exe", which contains ".exe";
                ' "a.exe.bak" matches too. The first matching group in order wins, and a group
                ' with an empty tag takes any item that reaches it.
                If Arg.ToLower.Contains(Item.ListView.Groups(intC).Tag) Or Item.ListView.Groups(intC).Tag = "" Then
                    Item.Group = Item.ListView.Groups(intC)
                    Exit For
                End If
            Next
        End If
    End Sub

    Public Function LsvGroupKeyFindByKey(Lsv As ListView, Key As String) As Integer
        Dim Index As Integer = -1
        If Lsv.Groups.Count > 0 Then
            For intC As Integer = 0 To Lsv.Groups.Count - 1
                ' Returns the index of the first group whose Name equals Key, or -1.
                If Lsv.Groups(intC).Name = Key Then
                    Index = intC
                    Exit For
                End If
            Next
        End If
        Return Index
    End Function

    Public Function LsvGroupxFindByTag(LsvEx As ListViewEx, Tag As String) As Integer
        Dim Index As Integer = -1
        With LsvEx
            If .Groups.Count > 0 Then
                For intC As Integer = 0 To .Groups.Count - 1
                    ' Uses the same matching rule as LsvGroupTagFind but returns the group index,
                    ' or -1 when no group matches, instead of assigning a group.
                    If Tag.ToLower.Contains(.Groups(intC).Tag) Or .Groups(intC).Tag = "" Then
                        Index = intC
                        Exit For
                    End If
                Next
            End If
        End With
        Return Index
    End Function

    Public Function LsvGroupTextFind(Lsv As ListView, Arg As String) As Integer
        Dim Index As Integer = -1
        If Lsv.Groups.Count > 0 Then
            For intC As Integer = 0 To Lsv.Groups.Count - 1
                ' Compares the whole header text with Arg and returns the first matching index, or
                ' -1.
                If Lsv.Groups(intC).Header = Arg Then
                    Index = intC
                    Exit For
                End If
            Next
        End If
        Return Index
    End Function

    Public Function LsvSelectedIndexes(ByVal Lsv As ListView) As Integer()
        Dim iArr() As Integer = Nothing
        ' Returns Nothing, not an empty array, when nothing is selected. Otherwise the array grows
        ' by one slot for each selected item, in SelectedItems order.
        If Lsv.SelectedItems.Count > 0 Then
            Dim i As Integer
            For Each Item As ListViewItem In Lsv.SelectedItems
                ReDim Preserve iArr(i)
                iArr(i) = Item.Index
                i += 1
            Next
        End If
        Return iArr
    End Function
#End Region

#Region "ListViewEx"
    Sub LsvHeight(ByVal Lsv As ListView)
        ' Allows 18 pixels per row plus 4, so 5 items give a height of 94. An empty list keeps its
        ' current height.
        If Lsv.Items.Count > 0 Then Lsv.Height = Lsv.Items.Count * 18 + 4
    End Sub
#End Region

#Region "Rich Text Box"
    Public Function RtxXySelstart(ByVal Rtx As RichTextBox, ByVal x As Single, ByVal y As Single) As Integer
        Dim PT As Point
        ' CInt rounds each coordinate to the nearest pixel. GetCharIndexFromPosition then returns
        ' the character nearest that point.
        PT = New Point(CInt(x), CInt(y))
        RtxXySelstart = Rtx.GetCharIndexFromPosition(PT)
    End Function

    Public Function RtxLine(ByVal Rtx As RichTextBox) As Integer
        RtxLine = Rtx.GetLineFromCharIndex(Rtx.SelectionStart)
        ' Clamps the line of the caret to the last index in Lines, so callers can use the result
        ' as an index into Lines.
        If RtxLine > Rtx.Lines.GetUpperBound(0) Then
            RtxLine = Rtx.Lines.GetUpperBound(0)
        End If
    End Function

    Public Sub RtxInit(ByRef Rtx As RichTextBox, ByVal FontTemp As Font, ByVal ColorTemp As Color)
        ' Clears the text first, so the formatting applied by RtxReset starts on an empty box.
        Rtx.Clear()
        RtxReset(Rtx, FontTemp, ColorTemp)
    End Sub

    ''' <summary>
    ''' These fields form one saved selection for every RichTextBox. Locking a second box before
    ''' unlocking the first overwrites the saved selection.
    ''' </summary>
    Private intRtxSelstart As Integer
    Private intRtxSellength As Integer
    Private intRtxLocked As Integer
    Public Sub RtxLock(ByVal Rtx As RichTextBox, Optional ByVal Locked As Boolean = False, Optional ByVal KeepSelstart As Boolean = True)
        ' LockWindowUpdate stops the box from repainting while the caller changes its selection or
        ' text.
        If Locked Then
            Dll.LockWindowUpdate(Rtx.Handle)
            Select Case KeepSelstart
                Case False
                    intRtxSelstart = 0
                    intRtxSellength = 0
                Case True
                    intRtxSelstart = Rtx.SelectionStart
                    intRtxSellength = Rtx.SelectionLength
                    intRtxLocked = -1
            End Select
            ' CInt(True) is -1 and CInt(False) is 0, so this records whether the selection was
            ' saved.
            intRtxLocked = CInt(KeepSelstart)
        Else
            ' For both saved states the stored start and length are restored. When KeepSelstart
            ' was False the stored values are 0, so the caret returns to the start of the text
            ' with no selection.
            Select Case intRtxLocked
                Case -1, 0
                    Rtx.SelectionStart = intRtxSelstart
                    Rtx.SelectionLength = intRtxSellength
                Case 1
                    If Rtx.SelectionLength = 0 Then
                        Rtx.SelectionStart = 0
                    End If
            End Select
            ' Passing IntPtr.Zero to LockWindowUpdate releases the lock, and the box can repaint
            ' again.
            Dll.LockWindowUpdate(IntPtr.Zero)
        End If
    End Sub


    Public Sub RtxReset(ByRef Rtx As RichTextBox, ByVal FontTemp As Font, ByVal ColorTemp As Color)
        With Rtx
            ' Both the control font and the selection font are rebuilt from the name and size of
            ' FontTemp by FontSet, with all three of its flags False.
            .Font = FontSet(FontTemp.Name, FontTemp.Size, False, False, False)
            .SelectionFont = FontSet(FontTemp.Name, FontTemp.Size, False, False, False)
            .SelectionProtected = False
            .SelectionCharOffset = 0
            .SelectionIndent = 0
            .SelectionHangingIndent = 0
            .SelectionRightIndent = 0
            .SelectionAlignment = HorizontalAlignment.Left
            .SelectionColor = Color.Black
        End With
    End Sub

    'If on punctuation, returns punctuation or the word it leads
    '    if on the 2nd, 3rd, etc. word in sentence (i.e., a word preceded by ' ' or punctuation, 
    '       except "'-+_" , it returns the preceding word";
    Public Sub RtxSelword(ByRef Rtx As RichTextBox, ByVal AllowPunctFlag As Boolean)
        ' Returns before taking the window lock, so an empty box needs no unlock.
        If Rtx.Text = "" Then
            Exit Sub
        End If
        Dll.LockWindowUpdate(Rtx.Handle)
        Dim AnsiSelstart As Long
        Dim AnsiSellength As Long
        Dim Selstart As Long
        Dim Sellength As Long
        Dim Chr As String

        ' When the selection is a single typographic apostrophe that is not at either end of the
        ' text, the caret steps back one character onto the word it belongs to.
        If Rtx.SelectedText = "’" Then
            If Rtx.SelectionStart > 0 AndAlso Rtx.SelectionStart < Rtx.Text.Length - 1 Then
                Rtx.SelectionStart -= 1
            End If
        End If

        ' The original start and length are kept so the forward scan can begin from the original
        ' caret.
        AnsiSelstart = Rtx.SelectionStart
        AnsiSellength = Rtx.SelectionLength

        Selstart = Rtx.SelectionStart
        Dim NewSelStart As Long

        NewSelStart = Rtx.SelectionStart
        Do Until Selstart < 0
            ' RtxChar selects from Selstart through NewSelStart + 1, so the first selected
            ' character is always the one being tested as the scan moves left.
            RtxChar(Rtx, Selstart, NewSelStart + 1)
            If Rtx.SelectedText = "" Then
                Exit Do
            End If

            Chr = Rtx.SelectedText.Substring(0, 1)
            ' Digits never stop the scan. A tab, space or line feed stops it. When punctuation is
            ' not allowed, any character that fails IsAlpha and is not one of ' - + _ also stops
            ' it.
            If Not IsNumeric(Chr) And (Chr = vbTab Or Chr = " " Or Chr = vbLf Or (Not AllowPunctFlag And Not IsAlpha(Chr, "") And "'-+_".IndexOf(Chr) = -1)) Then
                Exit Do
            End If

            'dash surrounded by spaces
            If Rtx.SelectedText.Length >= 2 AndAlso Rtx.SelectedText.Substring(0, 2) = DashTwo Then
                If AllowPunctFlag Then
                    Selstart -= 1
                Else
                    Selstart += 1
                End If
                Exit Do
            End If

            ' Keeps moving left until a boundary is found or the scan passes the start of the
            ' text.
            Selstart -= 1
        Loop
        ' Selstart points at the boundary character, so the word starts one character after it.
        ' Only the resulting SelectionStart is used from here on.
        RtxChar(Rtx, Selstart + 1, NewSelStart)
        Dim Selstart1 As Long
        Selstart1 = Rtx.SelectionStart

        ' For example, with the caret at 7, no selection and the word starting at 4, the result is
        ' 0 + 7 - 4 - 1 = 2. The first forward test then covers 3 characters, 4 to 6, which ends
        ' just before the caret.
        Sellength = AnsiSellength + (AnsiSelstart - Selstart1 - 1)

        Do
            RtxSel(Rtx, Selstart1, Sellength + 1)
            ' When the box cannot give the requested length, such as at the end of the text, the
            ' returned length differs from the request and the loop stops.
            If Rtx.SelectedText = String.Empty Or Sellength + 1 <> Rtx.SelectionLength Then 'run-away exit condition
                Exit Do
            End If

            ' The forward scan tests the last selected character. Its boundaries are a space,
            ' carriage return or line feed; unlike the backward scan, a tab is not one of them.
            Chr = Rtx.SelectedText.Substring(Rtx.SelectedText.Length - 1)
            If Not IsNumeric(Chr) And (Chr = " " Or Chr = vbCr Or Chr = vbLf Or (Not AllowPunctFlag And Not IsAlpha(Chr, "") And "'-+_".IndexOf(Chr) = -1)) Then
                Exit Do
            End If

            'dash at end of selection
            If Rtx.SelectionLength >= 2 Then
                If AllowPunctFlag And Rtx.SelectedText = DashTwo Then
                    Sellength += 1
                    Exit Do
                End If

                If Not AllowPunctFlag And Rtx.SelectedText.Substring(Rtx.SelectedText.Length - 2) = DashTwo Then
                    Sellength -= 1
                    Exit Do
                End If
            End If
            ' Sellength counts the characters before the one being tested, so when a boundary ends
            ' the loop the boundary itself is not selected.
            Sellength += 1
        Loop While Selstart1 + Sellength < Rtx.Text.Length
        ' Keeps the length from being -1, which RtxSel would read as the whole text.
        If Sellength < 0 Then Sellength = 0
        RtxSel(Rtx, Selstart1, Sellength)
        ' The lock taken at the start is held through every selection step above, so the
        ' in-between selections are never painted.
        Dll.LockWindowUpdate(IntPtr.Zero)
    End Sub

    Public Sub RtxChar(ByRef rtx As RichTextBox, ByVal Character As Long, ByVal ToCharacter As Long)
        ' The length is cleared before the start is set, so an old selection length does not carry
        ' over to the new start.
        rtx.SelectionLength = 0
        rtx.SelectionStart = Character
        ' The range is inclusive: RtxChar(r, 4, 6) selects 3 characters. When ToCharacter is not
        ' greater than Character, only the caret moves.
        If ToCharacter > Character Then
            rtx.SelectionLength = ToCharacter - Character + 1
        End If
    End Sub


    Public Sub RtxSel(ByRef Rtx As RichTextBox, ByVal Selstart As Long, ByVal Sellength As Long)
        ' -1 means the end of the text, and any other negative start leaves the current start as
        ' it is. The length follows the same pattern, with -1 meaning the text length.
        If Selstart = -1 Then
            Rtx.SelectionStart = Rtx.Text.Length
        ElseIf Selstart >= 0 Then
            Rtx.SelectionStart = Selstart
        End If
        If Sellength = -1 Then
            Rtx.SelectionLength = Rtx.Text.Length
        ElseIf Sellength >= 0 Then
            Rtx.SelectionLength = Sellength
        End If
    End Sub

    Public Sub RtxPar(ByVal Rtx As RichTextBox, ByVal Selstart As Integer)
        Dim curPos As Integer
        If Selstart >= 0 Then
            If Selstart > 0 Then
                ' InStrRev is 1-based, so this finds the last line feed at or before 0-based index
                ' Selstart - 1. A caret sitting on a line feed therefore belongs to the paragraph
                ' before it.
                curPos = InStrRev(Rtx.Text, vbLf, Selstart)
            End If
            curPos += 1
            Dim iPos As Integer
            iPos = (-1)
            If Rtx.Text.Length >= (Selstart + 1) Then
                iPos = Rtx.Text.IndexOf(ControlChars.Lf, Selstart)
            End If
            ' With no line feed after the caret, the end is placed past the last character so the
            ' last paragraph reaches the end of the text.
            If iPos = -1 Then iPos = Rtx.Text.Length + 1
            Dim Length As Integer
            Length = iPos - curPos

            If Length >= 0 Then
                ' In "ab" + LF + "cd" with Selstart 0, curPos is 1 and iPos is 2, so RtxSel(0, 2)
                ' selects "ab" without its line feed.
                RtxSel(Rtx, curPos - 1, iPos - curPos + 1)
            Else
                'Empty paragraphs
                Rtx.SelectionLength = 0
            End If
        End If
    End Sub

    Public Function RtxParText(Rtx As RichTextBox, Selstart As Integer) As String
        Dim txt As String = String.Empty
        Dim strA() As String = Rtx.Text.Split(vbLf)
        Dim Pos As Integer
        If strA IsNot Nothing Then
            Dim Par As Integer = -1
            For intC As Integer = 0 To strA.Length - 1
                Par += 1
                ' Each part adds its length plus one for the line feed that split it off. In "ab"
                ' + LF + "cd", Selstart 2 stops at "ab" with Pos 3, and Selstart 3 stops at "cd"
                ' with Pos 6. A Selstart past the end returns the last paragraph.
                Pos += strA(intC).Length + 1
                If Pos > Selstart Then Exit For
            Next
            txt = strA(Par)
        End If
        Return txt
    End Function
#End Region

#Region "Strips"
    Public Sub StripImage(ByRef Tsm As ToolStripItem, ByRef Tsb As ToolStripItem, ByRef Iml As ImageList, ByVal Key As String, Optional ByVal Text As String = "")
        Dim Index As Integer
        If Iml IsNot Nothing Then
            Index = ImageListGetIndex(Iml, Key)
            If Index >= 0 Then
                ' The same image is given to both the menu item and the button, when each one
                ' exists.
                If Tsm IsNot Nothing Then Tsm.Image = Iml.Images(Index)
                If Tsb IsNot Nothing Then Tsb.Image = Iml.Images(Index)
            End If
        End If
        Dim Stripped As String = String.Empty
        If Tsm IsNot Nothing Then
            ' The tooltip comes from the menu item's text before it is replaced, with the ellipsis
            ' and the mnemonic ampersand removed; "&Open..." becomes "Open". With no menu item the
            ' tooltip is empty.
            Stripped = Tsm.Text.Replace("...", "") : Stripped = Stripped.Replace("&", "")
            If Text <> "" Then Tsm.Text = Text
        End If
        If Tsb IsNot Nothing Then
            Tsb.ToolTipText = Stripped
            If Text <> "" Then Tsb.Text = Text
        End If
    End Sub

    Public Function ImageListGetKey(Iml As ImageList, Key As String) As String
        Dim KeyFound As String = String.Empty
        ' Truncate is applied to the key with "." first. Then the png suffix, the bmp suffix and
        ' finally the bare key are tried in that order. An extension whose value is zero adds no
        ' suffix.
        Key = Truncate(Key, ".", "")
        For Each Ext As EnumExt In {EnumExt.png, EnumExt.bmp, EnumExt.None}
            Dim NewKey As Object = Key
            If Ext <> 0 Then
                NewKey &= ExtWithDot(Ext)
            End If
            Dim Index As Integer = Iml.Images.IndexOfKey(NewKey)
            If Index >= 0 Then
                KeyFound = NewKey
                Exit For
            End If
        Next
        ' Returns the first key that exists in the list, or an empty string when none of them
        ' does.
        Return KeyFound
    End Function

    Public Function ImageListGetIndex(Iml As ImageList, Key As String) As Integer
        Dim iFound As Integer = -1
        Key = Truncate(Key, ".", "")
        For Each Ext As EnumExt In {EnumExt.png, EnumExt.bmp, EnumExt.None}
            Dim NewKey As String = Key
            If Ext <> 0 Then
                NewKey &= ExtWithDot(Ext)
            End If
            Dim Index As Integer = Iml.Images.IndexOfKey(NewKey)
            If Index >= 0 Then
                iFound = Index
                Exit For
            End If
        Next
        ' Uses the same key order as ImageListGetKey but returns the image index, or -1.
        Return iFound
    End Function

    Public Function ImageListGetImage(Iml As ImageList, Key As String) As Image
        Dim imgBest As Image = Nothing
        Dim Index As Integer = ImageListGetIndex(Iml, Key)
        If Index >= 0 Then
            imgBest = Iml.Images(Index)
        End If
        ' Nothing is returned when no key form matches.
        Return imgBest
    End Function
#End Region

#Region "Texbox"
    Public Sub TxtNumeric(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyChar As Char = e.KeyChar
        'digits and control keys (Tab, Enter, BackSpace, Escape, Delete) pass
        If Not (Char.IsDigit(KeyChar) Or Char.IsControl(KeyChar)) Then
            ' Called from a KeyPress handler: setting Handled keeps the rejected character out of
            ' the box.
            e.Handled = True
            Beep()
        End If
    End Sub

    Public Sub TxtSelect(ByRef Txt As TextBox)
        Txt.SelectionStart = 0
        Txt.SelectionLength = Txt.Text.Length
    End Sub
#End Region

#Region "Panel"
    Public Sub PanVerticalScrollSet(Pan As Panel, Arg As Integer, Visible As Boolean)
        ' The value is clamped to the range 0 to Maximum before it is assigned, because assigning
        ' Value outside Minimum to Maximum throws ArgumentOutOfRangeException.
        If Arg < 0 Then Arg = 0
        With Pan.VerticalScroll
            .Minimum = 0
            If Arg > .Maximum Then Arg = .Maximum
            .Value = Arg
            .Visible = Visible
        End With
    End Sub
#End Region

#Region "ToolStrip"
    Public Function TspKeyIndex(ByVal Tsp As ToolStrip, ByVal Key As String) As Integer
        Dim Index As Integer = -1
        For intC = 0 To Tsp.Items.Count - 1
            ' Matches on the item's Name, not its text, and returns -1 when no item matches.
            If Tsp.Items(intC).Name = Key Then
                Index = intC
                Exit For
            End If
        Next
        Return Index
    End Function
#End Region

#Region "File"
    Public Function FilesCompare(ByVal FileFullPath1 As String, ByVal FileFullPath2 As String) As Boolean
        '
        ' Creates an instance of the default implementation of the MD5CryptoServiceProvider
        '
        Dim MD5Obj As New MD5CryptoServiceProvider
        Dim Hash1 As String
        Dim Hash2 As String
        Dim ConvertedBytes1() As Byte
        Dim ConvertedBytes2() As Byte
        Dim Stream As FileStream
        '
        '
        If Not File.Exists(FileFullPath1) Then
            ' Both files are checked before either is opened, so a missing file throws before any
            ' reading starts.
            Throw New Exception(FileFullPath1 & " doesn't exist")
        End If
        If Not File.Exists(FileFullPath2) Then
            Throw New Exception(FileFullPath2 & " doesn't exist")
        End If

        '
        ' Put the code that might generate an exception inside try catch block
        '
        Try
            '
            '1. Read the File1 and convert it to byte array
            '2. Compute Hash 
            '
            Stream = New FileStream(FileFullPath1, FileMode.Open, FileAccess.Read)

            ' The whole file is read into memory. A file longer than Int32.MaxValue bytes makes
            ' CInt throw OverflowException.
            ConvertedBytes1 = New BinaryReader(Stream).ReadBytes(CInt(Stream.Length))
            Hash1 = BitConverter.ToString(MD5Obj.ComputeHash(ConvertedBytes1))

            Stream.Close()
            '
            '1. Read the File2 and convert it to byte array
            '2. Compute Hash 
            '3. Compare Hash1 and Hash2 
            '
            Stream = New FileStream(FileFullPath2, FileMode.Open, FileAccess.Read)

            ConvertedBytes2 = New BinaryReader(Stream).ReadBytes(CInt(Stream.Length))
            Hash2 = BitConverter.ToString(MD5Obj.ComputeHash(ConvertedBytes2))

            ' Each file's bytes are hashed with MD5, and the two hashes are compared as strings.
            FilesCompare = (Hash1 = Hash2)

            Stream.Close()

            ConvertedBytes1 = Nothing
            ConvertedBytes2 = Nothing

        Catch exc As Exception
            Throw exc
        End Try

    End Function

    Public Function FileGetVersionInfo(ByVal Filename As String) As System.Version
        Dim asmSoft As New System.Reflection.AssemblyName
        ' Retries with no limit unless the file is missing or is not an assembly, which throw;
        ' otherwise this returns only once the file can be read as an assembly name.
        While True
            Try
                asmSoft = System.Reflection.AssemblyName.GetAssemblyName(Filename)
            Catch exc As Exception
                ' A bad image or a missing file is rethrown. Any other failure, such as a file
                ' still in use, leads to a wait and another attempt.
                If TypeOf exc Is BadImageFormatException OrElse Not File.Exists(Filename) Then Throw
                Wait(1, True)
                Continue While
            End Try
            Exit While
        End While
        Return asmSoft.Version
    End Function

    Public Function FileRead(File As String, TargetStartsWithTag As String, RemoveTag As Boolean) As List(Of String)
        Dim texts As New List(Of String)
        Dim f As New FileInfo(File)
        If f.Exists Then
            ' Only CRLF line breaks split the text, and empty lines are dropped. The returned list
            ' is what ArrayFilter makes of the lines, the tag and RemoveTag. A missing file gives
            ' an empty list.
            Dim strA As String() = My.Computer.FileSystem.ReadAllText(f.FullName).Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            texts = ArrayFilter(strA, TargetStartsWithTag, RemoveTag, 0)
        End If
        Return texts
    End Function

    Public Function FileReadCSV(File As String, HasHeadings As Boolean) As List(Of String())
        Dim csvArr As New List(Of String())
        Dim Read As New TextFieldParser(File)
        Read.TextFieldType = FieldType.Delimited
        Read.Delimiters = New String() {","}
        Read.HasFieldsEnclosedInQuotes = True
        Dim i As Integer
        While Not Read.EndOfData
            Try
                Dim fields() As String = Read.ReadFields
                ' The first record read is skipped when HasHeadings is set. The counter only
                ' advances after a successful read, so if the first line is malformed, the next
                ' good line is the one skipped.
                If Not HasHeadings Or i > 0 Then
                    csvArr.Add(fields)
                End If
                i += 1
            Catch ex As Exception
            End Try
        End While
        Read.Close()
        Return csvArr
    End Function

    Public Function FileFilter(ByVal Exts() As EnumExt, ByVal TypeDescrip As String) As String
        Dim Exts1 As String = String.Empty
        For Each e As EnumExt In Exts
            StringAddDelim(Exts1, ";")
            ' Each pattern is "*" plus ExtWithDot's text, joined by StringAddDelim with ";". The
            ' result is the "description (patterns)|patterns" pair used by a file dialog's Filter
            ' property.
            Exts1 &= "*" & ExtWithDot(e)
        Next
        FileFilter = TypeDescrip & " (" & Exts1 & ")|" & Exts1
    End Function

    Public Function FileFilter(ByVal Ext As EnumExt) As String
        ' Builds a one-extension filter pair labelled with ExtDescrip's text.
        FileFilter = ExtDescrip(Ext) & "|*" & ExtWithDot(Ext)
    End Function

    Public Sub FileDeleteAllWithPattern(ByVal Path As String, ByVal Pattern As String)
        Dim Dir As New DirectoryInfo(Path)
        ' Only the top level of the folder is searched. The first file that fails to delete
        ' throws, and the files after it are left in place.
        For Each File As FileInfo In Dir.GetFiles(Pattern)
            File.Delete()
        Next
    End Sub

    Public Sub FileDelete(ByVal File As String)
        Dim counter As Integer
        UpdateCursor(True, Cursors.WaitCursor)
        ' The counter starts at 0 and the loop runs while it is 5 or less, so there are up to six
        ' attempts half a second apart. A success resets the counter to 0; after six failures it
        ' is 6 and the message is shown. A missing file also fails and ends with the message.
        While counter <= 5
            Try
                My.Computer.FileSystem.DeleteFile(File)
                counter = 0
                Exit While
            Catch ex As Exception
            End Try
            counter += 1
            Wait(0.5, True)
        End While
        UpdateCursor(True, Cursors.Default)
        If counter > 0 Then
            MessageBox.Show("Cannot delete file.", ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

    End Sub

    Public Function FileGetVersionFromSettings(ByVal FileName As String) As Integer
        Dim iVersion As Integer = -1
        ' A one-element settings array is filled in with the file name as the key and the integer
        ' type. SettingsRead then fills its Int field from the FileVersions store, and that value
        ' is returned.
        Dim SettingsArr(0, 0) As ModSettingsFile.StructSettings
        With SettingsArr(0, 0)
            .Key = FileName
            .Type = ModSettingsFile.EnumSettingsType.Int
        End With
        ModSettingsFile.SettingsRead(0, ModCommon.FileVersions, SettingsArr)
        iVersion = SettingsArr(0, 0).Int
        Return iVersion
    End Function

    Public Function FilenameRemoveInvalid(ByVal Arg As String) As String
        '47 /, 92 \, 58 :, 42 *, 63 ?, 34 Quote, 62 >, 60 <, 124 |
        FilenameRemoveInvalid = Arg
        Dim strInvalid() As String = {"\", "/", ":", "*", "?", "<", ">", "|", """"}
        For Each str As String In strInvalid
            FilenameRemoveInvalid = FilenameRemoveInvalid.Replace(str, "")
        Next
        ' All dots except the last are removed from the left. When IndexOfCount gives 3 for
        ' "a.b.c.txt", two dots go and the result is "abc.txt".
        Dim intTally As Integer = IndexOfCount(FilenameRemoveInvalid, ".")
        If intTally > 1 Then
            For intC As Integer = 1 To intTally - 1
                Dim intIndex As Integer = FilenameRemoveInvalid.IndexOf(".")
                FilenameRemoveInvalid = FilenameRemoveInvalid.Remove(intIndex, 1)
            Next
        End If
    End Function

    Public Function FileGetName(ByVal Arg As String) As String
        Dim fi As FileInfo
        FileGetName = String.Empty
        ' Only a backslash marks a path; a name without one, including one with forward slashes,
        ' is returned as it is.
        If Arg.Contains("\") Then
            fi = New FileInfo(Arg)
            FileGetName = fi.Name
        Else
            FileGetName = Arg
        End If
    End Function

    Public Function FileGetDirectory(ByVal Arg As String) As String
        Dim fi As FileInfo
        FileGetDirectory = String.Empty
        fi = New FileInfo(Arg)
        ' DirectoryName is Nothing when the path has no parent directory.
        FileGetDirectory = fi.DirectoryName
    End Function

    Public Function FileIsLocked(filename As String, file_access As FileAccess) As Boolean
        Dim test_file As FileStream = Nothing
        Dim err_num As Integer
        Try
            test_file = New FileStream(filename, FileMode.Open, file_access)
            test_file.Close()
        Catch e As Exception
            ' Err.Number is read from the failed open. Zero means the file opened and closed, 57
            ' gives True, and any other number is raised again.
            err_num = Err.Number
        End Try
        If err_num = 0 Then
            Return False
        ElseIf err_num = 57 Then
            Return True
        Else
            Err.Raise(err_num)
        End If
    End Function

    Public Function FilenameEdit(ByVal Arg As String, ByVal RemoveExtensionFlag As Boolean) As String
        Dim _FileInfo As FileInfo
        Dim iPos As Integer
        FilenameEdit = String.Empty
        If Arg <> "" Then
            _FileInfo = New FileInfo(Arg)
            FilenameEdit = _FileInfo.Name
            If RemoveExtensionFlag Then
                ' Only the text from the last dot onward is removed, so "C:\x\report.v2.txt" gives
                ' "report.v2". An empty Arg gives an empty string.
                iPos = _FileInfo.Name.LastIndexOf(".")
                If iPos >= 0 Then
                    FilenameEdit = _FileInfo.Name.Substring(0, iPos)
                End If
            End If
        End If
    End Function

    Public Function FileWithOrgcode(ByVal Arg As String) As String
        ' Adds a space and the text of ModInfo.Orgcodex to the name.
        FileWithOrgcode = Arg & " " & ModInfo.Orgcodex.ToString
    End Function

    Public Function FileElipses(ByVal Directory As String, ByVal File As String)
        Dim FileStripped As String = String.Empty
        If File <> "" Then
            ' The prefix test ignores case. Directory must be given without a trailing backslash,
            ' since one more character after it is skipped. "C:\Data" with "C:\Data\a.txt" gives
            ' "...\a.txt"; a path outside the directory is returned unchanged, and an empty File
            ' gives an empty string.
            If File.Length > Directory.Length AndAlso File.Substring(0, Directory.Length).ToLower = Directory.ToLower Then
                FileStripped = FileElipsesBase & File.Substring(Directory.Length + 1)
            Else
                FileStripped = File
            End If
        End If
        Return FileStripped
    End Function
#End Region

End Module
