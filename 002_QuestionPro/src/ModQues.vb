' Fills a ListViewEx selection list with rows for list IDs, question types (toss-up/bonus),
' question kinds and point values, and stores a SQL filter fragment in each row's Tag, such as
' "QuesKind=5". Each routine can add a bold "All" row first, then appends one row per value and
' fills only those named columns that the list view actually has. QuesSellistTubo can call
' QuesSellistPoints and QuesSellistKind, and QuesSellistKind can call QuesSellistCategory, all
' appending to the same list view, so child rows appear directly beneath their parent row.
' Checking Items(0) at the end hits the All row only when the call started on an empty list view.
Partial Module ModQues
  ''' <summary>
  ''' Each routine compares these names with ColumnHeader.Name, and a list view that lacks one of
  ''' these columns simply gets nothing written for it.
  ''' </summary>
  Public Const ColNameSellistSelectable As String = "Selectable"
  Public Const ColNameSellistListid As String = "Listid"
  Public Const ColNameSellistImage As String = "Image"
  Public Const ColNameSellistImage2 As String = "Image2"
  Public Const ColNameSellistRestricted As String = "Restricted"

  ''' <summary>
  ''' Uses InListids when it is given; otherwise it uses the list IDs that ListidsForOrgcodex
  ''' returns for the current ModInfo.Orgcodex.
  ''' </summary>
  Public Sub QuesSellistListid(ByRef LsvEx As ListViewEx, ByVal AllFlag As Boolean, ByVal NoneFlag As Boolean, ByVal InitializeMe As Boolean, ByVal InListids() As Integer)
    Dim ListListid As New List(Of EnumListid)
    If InListids IsNot Nothing Then
      ListListid.AddRange(InListids)
    Else
      ListListid.AddRange(ListidsForOrgcodex(ModInfo.Orgcodex, False, False, True, True, True, False, False, False))
    End If

    ' Inserting at position 0 puts the None row ahead of every other list ID row, though still
    ' after the All row.
    If NoneFlag Then ListListid.Insert(0, EnumListid.None)

    Dim LviItem As ListViewItem
    If AllFlag Then
      LviItem = LsvItemAdd(LsvEx, False, "")
      With LviItem
        .Font = New Font(.Font.Name, .Font.Size, FontStyle.Bold)
        ' Sort "00-00" places the All row ahead of the ID rows, which sort as the padded ID plus
        ' "-00" (ID 7 gives "07-00"), and Index -1 keeps it apart from real IDs.
        LsvSubitem(LviItem, "Sort", "00-00", -1)
        LsvSubitem(LviItem, "Index", "-1", -1)
        LsvSubitem(LviItem, "Title", "All", -1)
        ' This filter matches every list ID, so checking All selects everything.
        .Tag = "QuesListid>=0"
      End With
    End If

    For Each EnumListid As EnumListid In ListListid
      LviItem = LsvItemAdd(LsvEx, False, "")
      With LviItem
        ' Concatenating the enum gives its number, so ID 3 produces the item key "Listid3".
        .Name = ColNameSellistListid & EnumListid
        For Each LsxColumn As ColumnHeader In LsvEx.Columns
          Select Case LsxColumn.Name
            Case ColNameSellistSelectable
              .SubItems(LsxColumn.Index).Text = "0"
            Case "Index"
              .SubItems(LsxColumn.Index).Text = Val(EnumListid).ToString
            Case "Sort"
              .SubItems(LsxColumn.Index).Text = Val(EnumListid).ToString("00") & "-00"
            Case ColNameSellistImage
              LsvSubitem(LviItem, LsxColumn.Index, "", ListidImageKey(EnumListid))
            Case "Title"
              .SubItems(LsxColumn.Index).Text = ListidDescrip(EnumListid, True)
          End Select
        Next
        ' For example, ID 3 produces the filter "QuesListid=3".
        .Tag = "QuesListid=" & Val(EnumListid).ToString
      End With
    Next

    If InitializeMe Then LsvEx.Initialized = True
    If AllFlag Then LsvEx.Items(0).Checked = True
  End Sub

  ''' <summary>
  ''' Passing Tubo = -1 lists every question type; any other value lists only that type and uses its
  ''' SQL as the All filter.
  ''' </summary>
  Public Sub QuesSellistTubo(ByRef LsvEx As ListViewEx, ByVal Tubo As EnumQuesTubo, ByVal AllFlag As Boolean, ByVal ExpandFlag As Boolean, ByVal ShowKindsFlag As Boolean, ByVal ShowPointsFlag As Boolean, ByVal InitializeMe As Boolean)
    Dim LviItem As ListViewItem
    If AllFlag Then
      LviItem = LsvItemAdd(LsvEx, False, "")
      With LviItem
        .Font = New Font(.Font.Name, .Font.Size, FontStyle.Bold)
        For Each LsxColumn As ColumnHeader In LsvEx.Columns
          Select Case LsxColumn.Name
            Case ColNameSellistSelectable
              .SubItems(LsxColumn.Index).Text = "0"
            Case "Index"
              .SubItems(LsxColumn.Index).Text = "-1"
            Case "Sort"
              .SubItems(LsxColumn.Index).Text = "00-00"
            Case "Title"
              .SubItems(LsxColumn.Index).Text = "All"
            Case ColNameSellistRestricted
          End Select
        Next
        ' With all types, the All row matches any kind; with one type, it carries that type's own
        ' SQL condition.
        If Tubo = -1 Then
          .Tag = "QuesKind>=0"
        Else
          .Tag = QuesTuboSql(Tubo)
        End If
      End With
    End If

    Dim ListKind As EnumQuesTubo()
    ListKind = Nothing
    ' QuesTubos(False) supplies the full set of types when Tubo is -1.
    If Tubo = -1 Then
      ListKind = QuesTubos(False)
    Else
      ListKind = {Tubo}
    End If

    For Each Kind As EnumQuesTubo In ListKind
      LviItem = LsvItemAdd(LsvEx, False, "")
      With LviItem
        .Name = "Kind" & Kind
        ' Turning off item styling lets each subitem keep its own font and image.
        .UseItemStyleForSubItems = False
        For Each LsxColumn As ColumnHeader In LsvEx.Columns
          Select Case LsxColumn.Name
            Case ColNameSellistSelectable
              .SubItems(LsxColumn.Index).Text = "0"
            Case "Index"
              .SubItems(LsxColumn.Index).Text = Kind
            Case "Sort"
              .SubItems(LsxColumn.Index).Text = Val(Kind).ToString("00") & "-00"
            Case ColNameSellistImage
              LsvSubitem(LviItem, LsxColumn.Index, "", QuesImageTubo(Kind, False))
            Case ColNameSellistImage2
              LsvSubitem(LviItem, LsxColumn.Index, "", QuesImageTubo(Kind, True))
            Case "Title"
              .SubItems(LsxColumn.Index).Text = QuesTuboTitle(Kind)
            Case ColNameSellistRestricted
          End Select
        Next
        ' Only toss-up and bonus rows get a header text filter, so any other type leaves Tag
        ' unset.
        Select Case Kind
          Case EnumQuesTubo.Tossup
            .Tag = "QuesHeader LIKE '%TOSS-UP%'"
          Case EnumQuesTubo.Bonus
            .Tag = "QuesHeader LIKE '%BONUS%'"
        End Select
      End With

      ' Expansion adds one- and two-part rows under toss-ups, plus point rows under bonuses when
      ' ShowPointsFlag is set, and then kind rows when ShowKindsFlag is set.
      If ExpandFlag Then
        Select Case Kind
          Case EnumQuesTubo.Tossup
            ' The loop covers every enum value from OnePart through TwoPart; these child rows get
            ' no Sort or Selectable text.
            For Parts As EnumQuesParts = EnumQuesParts.OnePart To EnumQuesParts.TwoPart
              LviItem = LsvItemAdd(LsvEx, False, "")
              With LviItem
                For Each LsxColumn As ColumnHeader In LsvEx.Columns
                  Select Case LsxColumn.Name
                    Case "Index"
                      .SubItems(LsxColumn.Index).Text = Parts
                    Case ColNameSellistImage
                      LsvSubitem(LviItem, LsxColumn.Index, "", QuesImageTubo(EnumQuesTubo.Tossup, True))
                    Case ColNameSellistImage2
                      LsvSubitem(LviItem, LsxColumn.Index, "", QuesImageParts(Parts))
                    Case "Title"
                      .SubItems(LsxColumn.Index).Text = Parts.ToString
                  End Select
                Next
                Select Case Parts
                  Case EnumQuesParts.OnePart
                    ' The two filters split toss-ups by whether the question text contains
                    ' "TWO-PART".
                    .Tag = "QuesQuestion NOT LIKE '%TWO-PART%'"
                  Case EnumQuesParts.TwoPart
                    .Tag = "QuesQuestion LIKE '%TWO-PART%'"
                End Select
              End With
            Next
          Case EnumQuesTubo.Bonus
            ' Shift = True swaps the image columns, so the bonus icon comes first and the points
            ' icon second. That call sets Initialized whatever InitializeMe says.
            If ShowPointsFlag Then QuesSellistPoints(LsvEx, False, False, True)
        End Select
        If ShowKindsFlag Then QuesSellistKind(LsvEx, Kind, False, False, False, Nothing, Nothing)
      End If
      ' In a list without checkboxes that shows every type, a blank row separates each type's
      ' group.
      If Tubo = -1 And LsvEx.CheckBoxes = False Then LsvItemAdd(LsvEx, False, "")
    Next Kind
    If InitializeMe Then LsvEx.Initialized = True
    ' This depends on CheckBoxes rather than AllFlag, so without an All row the first type row
    ' gets checked.
    If LsvEx.CheckBoxes Then LsvEx.Items(0).Checked = True
  End Sub

  ''' <summary>
  ''' When Kinds is Nothing, the kinds come from QuesKinds for the current orgcodex and Tubo.
  ''' Categorys is passed through unchanged to QuesSellistCategory.
  ''' </summary>
  Public Sub QuesSellistKind(ByRef LsvEx As ListViewEx, ByVal Tubo As EnumQuesTubo, ByVal CategoryFlag As Boolean, ByVal AllFlag As Boolean, ByVal InitializeMe As Boolean, ByVal Kinds() As Integer, ByVal Categorys() As Integer)
    If Kinds Is Nothing Then
      Kinds = QuesKinds(ModInfo.Orgcodex, Tubo)
    End If

    Dim LviItem As ListViewItem
    If AllFlag Then
      LviItem = LsvItemAdd(LsvEx, False, "")
      With LviItem
        .Font = New Font(.Font.Name, .Font.Size, FontStyle.Bold)
        LsvSubitem(LviItem, "Sort", "00-00", -1)
        LsvSubitem(LviItem, "Index", "-1", -1)
        LsvSubitem(LviItem, "Title", QuesTuboTitle(Tubo).ToUpper, -1)
        ' For Bee and Bowl, All is limited to the given type's SQL; for any other orgcodex, it
        ' matches every kind.
        Select Case ModInfo.Orgcodex
          Case EnumOrgcodex.Bee, EnumOrgcodex.Bowl
            .Tag = QuesTuboSql(Tubo)
          Case Else
            .Tag = "QuesKind>=0"
        End Select
      End With
    End If

    For Each Kind As Integer In Kinds
      LviItem = LsvItemAdd(LsvEx, False, "")
      With LviItem
        .Name = "Kind" & Kind
        For Each LsxColumn As ColumnHeader In LsvEx.Columns
          Select Case LsxColumn.Name
            Case ColNameSellistSelectable
              .SubItems(LsxColumn.Index).Text = "0"
            Case "Index"
              .SubItems(LsxColumn.Index).Text = Kind.ToString
            Case "Sort"
              .SubItems(LsxColumn.Index).Text = Val(Kind).ToString("00") & "-00"
            Case ColNameSellistImage
              LsvSubitem(LviItem, LsxColumn.Index, "", QuesImageKind(Kind))
            Case ColNameSellistImage2
              LsvSubitem(LviItem, LsxColumn.Index, "", QuesImageBlank(Kind))
            Case "Title"
              .SubItems(LsxColumn.Index).Text = QuesKindTitle(Kind)
              ' When category rows are added beneath each kind, the kind title is uppercased and
              ' bolded so it stands out as a group heading.
              If CategoryFlag Then
                .SubItems(LsxColumn.Name).Text = .SubItems(LsxColumn.Name).Text.ToUpper
                .SubItems(LsxColumn.Name).Font = New Font(.SubItems(LsxColumn.Name).Font.Name, .SubItems(LsxColumn.Name).Font.Size, FontStyle.Bold)
                .UseItemStyleForSubItems = False
              End If
            Case ColNameSellistRestricted
              Select Case Kind
                ' Kinds X, Y and BX get text "-1" and the "Restricted" image key in the Restricted
                ' column; other kinds leave that column empty.
                Case EnumQuesKind.X, EnumQuesKind.Y, EnumQuesKind.BX
                  LsvSubitem(LviItem, LsxColumn.Index, "-1", ColNameSellistRestricted)
              End Select
          End Select
        Next
        ' Both branches build the same filter, for example "QuesKind=5".
        Select Case ModInfo.Orgcodex
          Case EnumOrgcodex.Bee, EnumOrgcodex.Bowl
            .Tag = "QuesKind=" & Kind.ToString
          Case Else
            .Tag = "QuesKind=" & Kind.ToString
        End Select
      End With
      ' Category rows for this kind are added right after its row and before the next kind.
      If CategoryFlag Then QuesSellistCategory(LsvEx, Kind, False, True, False, False, False, False, Categorys)
    Next
    If InitializeMe Then LsvEx.Initialized = True
    If AllFlag Then LsvEx.Items(0).Checked = True
  End Sub

  Public Sub QuesSellistPoints(ByVal LsvEx As ListViewEx, ByVal Abbreviate As Boolean, ByVal AllFlag As Boolean, ByVal Shift As Boolean)
    ' Tubo is only set to Bonus for Bee and Bowl, and it is only read in those branches.
    Dim Tubo As EnumQuesTubo
    Select Case ModInfo.Orgcodex
      Case EnumOrgcodex.Bee, EnumOrgcodex.Bowl
        Tubo = EnumQuesTubo.Bonus
    End Select

    Select Case ModInfo.Orgcodex
      ' Only Bee, Bowl and orgcodex values 11, 12, 21 and 22 get any rows; any other value adds
      ' nothing, but the list is still marked initialized.
      Case EnumOrgcodex.Bee, EnumOrgcodex.Bowl, 11, 12, 21, 22
        If AllFlag Then
          Dim LviItem As ListViewItem = LsvItemAdd(LsvEx, False, "")
          With LviItem
            .Font = New Font(.Font.Name, .Font.Size, FontStyle.Bold)
            Select Case ModInfo.Orgcodex
              Case EnumOrgcodex.Bee, EnumOrgcodex.Bowl
                ' For Bee and Bowl, the All filter joins the bonus SQL and the points condition,
                ' giving "(<bonus sql> AND QuesPoints>=0)".
                .Tag = "(" & QuesTuboSql(Tubo) & " AND QuesPoints>=0)"
              Case Else
                .Tag = "QuesPoints>=0"
            End Select
          End With
          ' Title and Index are set after the With block, and this row gets no Sort value.
          LsvSubitem(LviItem, "Title", "ALL", -1)
          LsvSubitem(LviItem, "Index", "-1", -1)
        End If

        ' Point rows run from 0 to length - 1, so a length of 3 gives rows 0, 1 and 2, and a
        ' length of 0 gives none.
        Dim IntegerPoints As Integer = QuesPointsLength(ModInfo.Orgcodex)
        For Points As Integer = 0 To IntegerPoints - 1
          Dim LviItem As ListViewItem = LsvItemAdd(LsvEx, False, "")
          With LviItem
            For Each LsvColumn As ColumnHeader In LsvEx.Columns
              Select Case LsvColumn.Name
                Case "Index"
                  .SubItems(LsvColumn.Index).Text = Points.ToString
                Case ColNameSellistImage
                  ' Shift decides which of the two image columns gets the bonus icon and which
                  ' gets the points icon.
                  If Shift Then
                    LsvSubitem(LviItem, LsvColumn.Index, "", QuesImageTubo(EnumQuesTubo.Bonus, True))
                  Else
                    LsvSubitem(LviItem, LsvColumn.Index, "", QuesImagePoints(Points))
                  End If
                Case ColNameSellistImage2
                  If Shift Then
                    LsvSubitem(LviItem, LsvColumn.Index, "", QuesImagePoints(Points))
                  Else
                    LsvSubitem(LviItem, LsvColumn.Index, "", QuesImageTubo(EnumQuesTubo.Bonus, True))
                  End If
                Case "Title"
                  .SubItems(LsvColumn.Index).Text = QuesPointsTitle(Points, False)
              End Select
            Next
            Select Case ModInfo.Orgcodex
              Case EnumOrgcodex.Bee, EnumOrgcodex.Bowl
                ' With points 2 under Bee or Bowl, the filter becomes "(<bonus sql> AND
                ' QuesPoints=2)".
                .Tag = "(" & QuesTuboSql(Tubo) & " AND QuesPoints=" & Points.ToString & ")"
              Case Else
                .Tag = "QuesPoints=" & Points.ToString
            End Select
          End With
        Next
    End Select
    ' Unlike the other routines, this one sets Initialized every time, even when it is called as a
    ' nested part of QuesSellistTubo.
    LsvEx.Initialized = True
    If AllFlag Then LsvEx.Items(0).Checked = True
  End Sub
End Module
