Module ModQuesRegulation

   '************************************ QuesRegulation *****************************************************************
   ''' <summary>
   ''' The set types offered in FrmSelect. A name that starts with an organisation code and "_" is
   ''' offered to that organisation only, labelled with the text after the first "_", which is also
   ''' the number of questions per set.
   ''' </summary>
   Public Enum EnumRegulationSetType
      Custom
      BQF_Custom
      AG_20
      UPCJR_20
      UPCSR_20
      AACS_20
      CMA_20
   End Enum

   ''' <summary>
   ''' Substitute questions added after the regular questions of a set when AddSubsFlag is set.
   ''' </summary>
   Private Const SubsPerSet As Integer = 5

   Private Enum EnumQuesRegulationPoints
      Cap
      Adjust
      Ignore
   End Enum

   ''' <summary>
   ''' Questions per set of a set type; 0 for BQF_Custom, whose size comes from the combo item.
   ''' </summary>
   Public Function QuesRegulationSetTypeQuesPer(ByVal SetType As EnumRegulationSetType) As Integer
      Select Case SetType
         Case EnumRegulationSetType.Custom
            Return 20
         Case EnumRegulationSetType.BQF_Custom
            Return 0
         Case Else
            Return CInt(Val(SetType.ToString.Split("_"c)(1)))
      End Select
   End Function

   ''' <summary>
   ''' The batch part is what spans all sets (set numbers, ranges, files), the set part the rules
   ''' for each set. The option flags are left as they are.
   ''' </summary>
   Public Sub QuesRegulationInit(ByVal InitializeBatch As Boolean, _
                                 ByVal InitializeSet As Boolean, _
                                 ByRef Regulation As StructQuesRegulation)
      If InitializeBatch Then
         Regulation.Setxs = New List(Of Integer)
         Regulation.SubHeadings = Nothing
         Regulation.Range = Nothing
         Regulation.RangeReview = Nothing
         Regulation.XP5Flag = False
         Regulation.XP5Filex = -1
         Regulation.AppQuesFlag = False
      End If
      If InitializeSet Then
         Regulation.SetType = EnumRegulationSetType.Custom
         Regulation.SetQuesPer = QuesRegulationSetTypeQuesPer(EnumRegulationSetType.Custom)
         Regulation.SetQuesPerText = Regulation.SetQuesPer.ToString
         Regulation.SetDescrip = String.Empty
         Regulation.SelectReviews = 0
         Regulation.SelectBlanks = 0
         Regulation.DistributionType = ModQues.EnumQuesRegulationDistributionType.None
         Regulation.SpecificChapterxLimit = Nothing
         Regulation.TagInfos = Nothing
      End If
   End Sub

   ''' <summary>
   ''' For CMA with a club option, quote and finish-the-verse questions are kept only on club verses:
   ''' Club 150 keeps the 150 verses, Club 300 the 150 and the 300 verses. Other questions pass.
   ''' </summary>
   Public Function QuesRegulationFilterQds(ByVal Regulation As StructQuesRegulation, ByVal Qds() As ModQues.StructQuesQd) As ModQues.StructQuesQd()
      If Qds Is Nothing Then Return Nothing
      If ModInfo.Orgcodex <> EnumOrgcodex.CMA Or Not (Regulation.Club150forQFTVsFlag Or Regulation.Club300forQFTVsFlag) Then Return Qds
      Dim Club300 As Boolean = Regulation.Club300forQFTVsFlag
      Return Array.FindAll(Qds, Function(Qd)
                                   If Qd.Kind <> ModQues.EnumQuesKindCMA.Q_Q And Qd.Kind <> ModQues.EnumQuesKindCMA.F_FT Then Return True
                                   Dim Memory As EnumRangeFilter = TextData.Verses(Qd.RefxLow)._Memory
                                   Return Memory = EnumRangeFilter.Memory Or (Club300 And Memory = EnumRangeFilter.Club300)
                                End Function)
   End Function

   ''' <summary>
   ''' JBQ sets: no unique references, no reviews and no chapter distribution, and substitute
   ''' questions after each set.
   ''' </summary>
   Public Function QuesRegulation_JBQ(ByVal File As String, _
                                      ByVal Sql As String, _
                                      ByRef NFound As Integer, _
                                      ByRef Regulation As StructQuesRegulation) As ModQues.StructQuesQd()
      Dim SetInfos() As ModQues.StructQuesSetInfo = Nothing
      Regulation.UniqueRefsFlag = False
      Regulation.SelectReviews = 0
      Regulation.DistributionType = ModQues.EnumQuesRegulationDistributionType.None
      Regulation.AddSubsFlag = True
      Return QuesRegulationGen(ModQues.EnumQuesOutputMode.SetRegulation, {File}, Sql, String.Empty, Regulation, NFound, SetInfos)
   End Function

   ''' <summary>
   ''' Loads the candidates (Sql, and SqlReview for the review questions; without SqlReview the
   ''' candidates with a reference outside Regulation.Range are the reviews) and builds the sets
   ''' Regulation.Setxs.
   ''' NFound returns the number of sets made. Practice mode keeps a set that could not be filled;
   ''' regulation mode stops at it.
   ''' </summary>
   Public Function QuesRegulationGen(ByVal OutputMode As ModQues.EnumQuesOutputMode, _
                                     ByVal Files() As String, _
                                     ByVal Sql As String, _
                                     ByVal SqlReview As String, _
                                     ByRef Regulation As StructQuesRegulation, _
                                     ByRef NFound As Integer, _
                                     ByRef SetInfos() As ModQues.StructQuesSetInfo) As ModQues.StructQuesQd()
      Dim Mains As List(Of ModQues.StructQuesQd) = QuesRegulationLoad(Files, Sql, Regulation)
      Dim Reviews As List(Of ModQues.StructQuesQd)
      If SqlReview <> "" Then
         Reviews = QuesRegulationLoad(Files, SqlReview, Regulation)
      Else
         Dim Range As ModSt.StructRange = Regulation.Range
         Reviews = Mains.FindAll(Function(Qd) Qd.RefxLow > 0 AndAlso Not RangeRefxIn(Range, Qd.RefxLow, False, True))
         Mains = Mains.FindAll(Function(Qd) Qd.RefxLow <= 0 OrElse RangeRefxIn(Range, Qd.RefxLow, False, True))
      End If

      Dim Qds() As ModQues.StructQuesQd = QuesRegulationSets(Regulation, Mains, Reviews, OutputMode = ModQues.EnumQuesOutputMode.SetPractice, NFound, SetInfos)
      If NFound < Regulation.Setxs.Count Then
         MessageBox.Show(NFound.ToString & " of " & Regulation.Setxs.Count.ToString & " " & OrgcodexVerbiage(EnumVerbiage.RoundSetQuizPlural).ToLower & _
                         " could be generated from the questions available. Widen the selection, or allow repeats where offered.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      End If
      Return Qds
   End Function

   ''' <summary>
   ''' Builds the sets from candidates already loaded, least used first as QuesRangeToQd sorts them.
   ''' Each set has SetQuesPer regular slots: SelectBlanks blank ones, then picked questions in this
   ''' order: tag and application minimums, up to SelectReviews reviews, the chapter quotas of the
   ''' distribution type, then any main question. Substitutes (AddSubsFlag) follow as Extra. Within
   ''' a set no question or (UniqueRefsFlag) low/high reference repeats, and a question of an earlier
   ''' set is taken again only by BruteForceFlag, once nothing else fits. Returns Nothing when no set
   ''' was made.
   ''' </summary>
   Public Function QuesRegulationSets(ByRef Regulation As StructQuesRegulation, _
                                      ByVal Mains As List(Of ModQues.StructQuesQd), _
                                      ByVal Reviews As List(Of ModQues.StructQuesQd), _
                                      ByVal PartialFlag As Boolean, _
                                      ByRef NFound As Integer, _
                                      ByRef SetInfos() As ModQues.StructQuesSetInfo) As ModQues.StructQuesQd()
      NFound = 0
      SetInfos = Nothing
      If Regulation.Setxs Is Nothing OrElse Regulation.Setxs.Count = 0 Then Return Nothing
      Dim SetMax As Integer = IntegerGetMax(Regulation.Setxs.ToArray)
      ReDim SetInfos(SetMax)
      ReDim Regulation.SubHeadings(SetMax)

      Dim Rules As New List(Of StructQuesRegulationRule)
      If Regulation.TagInfos IsNot Nothing Then
         For Each TagInfo As ModQues.StructQuesTagInfo In Regulation.TagInfos
            Dim Text As String = TagInfo.Text
            Rules.Add(New StructQuesRegulationRule With {.Test = Function(Qd) (" " & Qd.AutoTags & " " & Qd.Tags & " ").Contains(" " & Text & " "), .Min = TagInfo.Min, .Max = TagInfo.Max})
         Next
      End If
      If ModInfo.Orgcodex = EnumOrgcodex.AG Then
         ' Application questions: exactly one per set when included, otherwise none.
         Dim AppMax As Integer = If(Regulation.AppQuesFlag, 1, 0)
         Rules.Add(New StructQuesRegulationRule With {.Test = Function(Qd) Qd.ModdCheck(ModQues.EnumQuesModd.AG_Application), .Min = AppMax, .Max = AppMax})
      End If

      Dim Picks As Integer = Math.Max(0, Regulation.SetQuesPer - Regulation.SelectBlanks)
      Dim Repeatses() As Boolean = If(Regulation.BruteForceFlag, {False, True}, {False})
      Dim BatchIds As New HashSet(Of String)
      Dim Result As New List(Of ModQues.StructQuesQd)

      For Each Setx As Integer In Regulation.Setxs
         UpdateMessage(True, "Generating " & OrgcodexVerbiage(EnumVerbiage.RoundSetQuiz).ToLower & " " & Setx.ToString, False)
         Dim Sel As New StructQuesRegulationSel
         Sel.Qds = New List(Of ModQues.StructQuesQd)
         Sel.Ids = New HashSet(Of String)
         Sel.BatchIds = BatchIds
         Sel.UniqueRefs = Regulation.UniqueRefsFlag
         QuesRegulationJeopardyUsedInit(Sel.Used)
         Sel.Rules = Rules
         ReDim Sel.RuleCounts(Rules.Count)
         ' With AdjustPointsFlag, AG and PH sets keep the 40/45/15 point split of
         ' QuesPointsCalcAG_ByPercentage: 8, 9 and 3 of 20.
         If Regulation.AdjustPointsFlag And (ModInfo.Orgcodex = EnumOrgcodex.AG Or ModInfo.Orgcodex = EnumOrgcodex.PH) Then
            Sel.PointsMax = {CInt(0.4 * Picks), CInt(0.45 * Picks), 0}
            Sel.PointsMax(2) = Picks - Sel.PointsMax(0) - Sel.PointsMax(1)
            ReDim Sel.PointsCounts(2)
         End If

         For R As Integer = 0 To Rules.Count - 1
            If Rules(R).Min > 0 Then QuesRegulationPick(Sel, Mains, Math.Min(Rules(R).Min - Sel.RuleCounts(R), Picks - Sel.Qds.Count), Rules(R).Test, False, EnumQuesRegulationPoints.Cap, False)
         Next
         QuesRegulationPick(Sel, Reviews, Math.Min(Regulation.SelectReviews, Picks - Sel.Qds.Count), Nothing, False, EnumQuesRegulationPoints.Cap, True)
         If Regulation.DistributionType <> ModQues.EnumQuesRegulationDistributionType.None Then
            Dim Chapterxs() As Integer = RangeChapterxs(Regulation.Range)
            If Chapterxs IsNot Nothing Then
               Dim Quotas() As Integer = QuesRegulationQuotas(Regulation, Setx, Chapterxs, Picks - Sel.Qds.Count)
               For I As Integer = 0 To Chapterxs.GetUpperBound(0)
                  Dim Chapterx As Integer = Chapterxs(I)
                  QuesRegulationPick(Sel, Mains, Math.Min(Quotas(I), Picks - Sel.Qds.Count), Function(Qd) QuesRegulationChapterx(Qd) = Chapterx, False, EnumQuesRegulationPoints.Cap, False)
               Next
            End If
         End If
         For Each Repeats As Boolean In Repeatses
            QuesRegulationPick(Sel, Mains, Picks - Sel.Qds.Count, Nothing, Repeats, EnumQuesRegulationPoints.Cap, False)
            If Sel.PointsMax IsNot Nothing Then QuesRegulationPick(Sel, Mains, Picks - Sel.Qds.Count, Nothing, Repeats, EnumQuesRegulationPoints.Adjust, False)
         Next

         Dim Regular As Integer = Sel.Qds.Count
         If Regular = 0 Or (Regular < Picks And Not PartialFlag) Then Exit For
         If Regulation.AddSubsFlag Then
            For Each Repeats As Boolean In Repeatses
               QuesRegulationPick(Sel, Mains, SubsPerSet - (Sel.Qds.Count - Regular), Nothing, Repeats, EnumQuesRegulationPoints.Ignore, False)
            Next
         End If

         Dim SetQds As New List(Of ModQues.StructQuesQd)
         SetQds.AddRange(Sel.Qds.GetRange(0, Regular))
         For Blank As Integer = 1 To Regulation.SelectBlanks
            Dim BlankQd As New ModQues.StructQuesQd
            With BlankQd
               .Header = String.Empty : .Question = String.Empty : .Answer = String.Empty : .Author = String.Empty
               .Tags = String.Empty : .AutoTags = String.Empty : .Modds = String.Empty
               .Guids = New List(Of Guid) : .Refxs = New List(Of Integer)
            End With
            SetQds.Add(BlankQd)
         Next
         For Each Qd As ModQues.StructQuesQd In Sel.Qds.Skip(Regular)
            Qd.Extra = True
            SetQds.Add(Qd)
         Next
         For K As Integer = 0 To SetQds.Count - 1
            Dim Qd As ModQues.StructQuesQd = SetQds(K)
            Qd.Setx = Setx
            SetQds(K) = Qd
         Next
         Dim SetArray() As ModQues.StructQuesQd = QuesRegulationJeopardyRenumber(SetQds).ToArray
         QuesRegulationMix(Regulation, SetArray, Setx, False)
         Result.AddRange(SetArray)
         BatchIds.UnionWith(Sel.Ids)
         NFound += 1

         With SetInfos(Setx)
            .Key = Setx
            .Count = SetArray.Length
            For Each Qd As ModQues.StructQuesQd In SetArray
               If Qd.RefxLow > 0 Then
                  If .RefxLow = 0 Or Qd.RefxLow < .RefxLow Then .RefxLow = Qd.RefxLow
                  If Qd.RefxHigh > .RefxHigh Then .RefxHigh = Qd.RefxHigh
               End If
            Next
            .Subheading = (Regular - Sel.Reviews).ToString & " main"
            If Sel.Reviews > 0 Then .Subheading &= ", " & Sel.Reviews.ToString & " review"
            If Regulation.SelectBlanks > 0 Then .Subheading &= ", " & Regulation.SelectBlanks.ToString & " blank"
            If Sel.Qds.Count > Regular Then .Subheading &= ", " & (Sel.Qds.Count - Regular).ToString & " substitute"
            If Regular < Picks Then .Subheading &= " (" & (Picks - Regular).ToString & " short)"
            Regulation.SubHeadings(Setx) = .Subheading
         End With
      Next
      UpdateMessage(True, String.Empty, False)

      If NFound = 0 Then Return Nothing
      Return Result.ToArray
   End Function

   ''' <summary>
   ''' Shuffles the regular questions of set Setx among their own places, keeping the numbers of
   ''' the places; extras (Extra, or numbered beyond Regulation.SetQuesPer when it is set) and
   ''' bonuses stay. Two questions from one chapter follow each other only where the chapters of
   ''' the set leave no other order.
   ''' </summary>
   Public Sub QuesRegulationMix(ByVal Regulation As StructQuesRegulation, _
                                ByRef Qds() As ModQues.StructQuesQd, _
                                ByVal Setx As Integer, _
                                ByVal ShowProgress As Boolean)
      If Qds Is Nothing Then Exit Sub
      UpdateMessage(ShowProgress, "Mixing " & OrgcodexVerbiage(EnumVerbiage.RoundSetQuiz).ToLower & " " & Setx.ToString, False)
      Dim Slots As New List(Of Integer)
      For I As Integer = 0 To Qds.GetUpperBound(0)
         With Qds(I)
            If .Setx = Setx And Not .Extra And Not (Regulation.SetQuesPer > 0 And .Nbr > Regulation.SetQuesPer) _
               And ModQues.QuesQdTubo(Qds(I)) <> ModQues.EnumQuesTubo.Bonus Then Slots.Add(I)
         End With
      Next

      ' Questions are drawn at random, skipping the previous question's chapter; a chapter holding half
      ' or more of what is left is drawn at once, as it could not be spread out later.
      Dim Source() As ModQues.StructQuesQd = Qds
      Dim Left As List(Of Integer) = IntegerRandomizers(Slots.Count).Select(Function(X) Slots(X)).ToList
      Dim Order As New List(Of Integer)
      Dim Prev As Integer = 0
      While Left.Count > 0
         Dim Chapterxs As List(Of Integer) = Left.Select(Function(X) QuesRegulationChapterx(Source(X))).ToList
         Dim Take As Integer = Chapterxs.FindIndex(Function(C) C = 0 Or C <> Prev)
         Dim Crowded = Chapterxs.Where(Function(C) C > 0 And C <> Prev).GroupBy(Function(C) C).OrderByDescending(Function(G) G.Count).FirstOrDefault
         If Crowded IsNot Nothing AndAlso Crowded.Count > (Left.Count - 1) \ 2 Then Take = Chapterxs.IndexOf(Crowded.Key)
         If Take < 0 Then Take = 0
         Order.Add(Left(Take))
         Prev = Chapterxs(Take)
         Left.RemoveAt(Take)
      End While

      Dim Mixed() As ModQues.StructQuesQd = Order.Select(Function(X) Source(X)).ToArray
      For K As Integer = 0 To Slots.Count - 1
         Dim Nbr As Integer = Qds(Slots(K)).Nbr
         Qds(Slots(K)) = Mixed(K)
         Qds(Slots(K)).Nbr = Nbr
      Next
   End Sub

   ''' <summary>
   ''' The files are read one at a time so that XDbx is the file's place in Files, and so that the
   ''' XP5 file itself (XP5Filex) is not checked against the XP5 verses.
   ''' </summary>
   Private Function QuesRegulationLoad(ByVal Files() As String, ByVal Sql As String, ByVal Regulation As StructQuesRegulation) As List(Of ModQues.StructQuesQd)
      Dim Result As New List(Of ModQues.StructQuesQd)
      For Filex As Integer = 0 To Files.GetUpperBound(0)
         Dim Qds() As ModQues.StructQuesQd = QuesRangeToQd({Files(Filex)}, Sql, Regulation.XP5Flag And Filex <> Regulation.XP5Filex, EnumSortOrder.Used, True)
         If Qds IsNot Nothing Then
            For Each Qd As ModQues.StructQuesQd In Qds
               Qd.XDbx = Filex
               Result.Add(Qd)
            Next
         End If
      Next
      Dim Filtered() As ModQues.StructQuesQd = QuesRegulationFilterQds(Regulation, Result.ToArray)
      Array.Sort(Filtered, New ModQues.IComparerSortQuesQd(EnumSortOrder.Used))
      Return Filtered.ToList
   End Function

   ''' <summary>
   ''' How many of Need main questions each chapter of Chapterxs gives the set: the specific-chapter
   ''' picks as they are, otherwise Need shared equally or by chapter size (words for BQF, verses for
   ''' the others), the rest going to the largest remainders, ties drawn at random.
   ''' </summary>
   Private Function QuesRegulationQuotas(ByVal Regulation As StructQuesRegulation, ByVal Setx As Integer, ByVal Chapterxs() As Integer, ByVal Need As Integer) As Integer()
      Dim Quotas(Chapterxs.GetUpperBound(0)) As Integer
      If Regulation.DistributionType = ModQues.EnumQuesRegulationDistributionType.SpecificChapter Then
         Dim Limits(,) As Integer = Regulation.SpecificChapterxLimit
         For I As Integer = 0 To Chapterxs.GetUpperBound(0)
            If Limits IsNot Nothing AndAlso Setx <= Limits.GetUpperBound(0) AndAlso Chapterxs(I) <= Limits.GetUpperBound(1) Then Quotas(I) = Limits(Setx, Chapterxs(I))
         Next
         Return Quotas
      End If

      Dim Weights(Chapterxs.GetUpperBound(0)) As Double
      For I As Integer = 0 To Chapterxs.GetUpperBound(0)
         Select Case True
            Case Regulation.DistributionType = ModQues.EnumQuesRegulationDistributionType.EvenChapter
               Weights(I) = 1
            Case ModInfo.Orgcodex = EnumOrgcodex.BQF
               Weights(I) = TextData.Chapters(Chapterxs(I)).Words
            Case Else
               Weights(I) = TextData.Chapters(Chapterxs(I)).VerseCount
         End Select
      Next
      Dim Total As Double = Weights.Sum
      If Total <= 0 Or Need <= 0 Then Return Quotas
      Dim Fractions(Chapterxs.GetUpperBound(0)) As Double
      For I As Integer = 0 To Chapterxs.GetUpperBound(0)
         Dim Share As Double = Need * Weights(I) / Total
         Quotas(I) = CInt(Math.Floor(Share))
         Fractions(I) = Share - Quotas(I)
      Next
      Dim Order() As Integer = IntegerRandomizers(Chapterxs.Length).OrderByDescending(Function(X) Fractions(X)).ToArray
      For K As Integer = 0 To Need - Quotas.Sum - 1
         Quotas(Order(K)) += 1
      Next
      Return Quotas
   End Function

   ''' <summary>
   ''' Adds up to Need questions of Pool that pass Filter and the set's rules. Points Cap keeps the
   ''' point split, Adjust gives a question whose level is full the level most short.
   ''' </summary>
   Private Function QuesRegulationPick(ByRef Sel As StructQuesRegulationSel, _
                                       ByVal Pool As List(Of ModQues.StructQuesQd), _
                                       ByVal Need As Integer, _
                                       ByVal Filter As Func(Of ModQues.StructQuesQd, Boolean), _
                                       ByVal Repeats As Boolean, _
                                       ByVal Points As EnumQuesRegulationPoints, _
                                       ByVal ReviewFlag As Boolean) As Integer
      Dim Picked As Integer = 0
      For Each Qd As ModQues.StructQuesQd In Pool
         If Picked >= Need Then Exit For
         Dim Id As String = QuesRegulationQdId(Qd)
         If Sel.Ids.Contains(Id) Or (Not Repeats AndAlso Sel.BatchIds.Contains(Id)) Then Continue For
         If Filter IsNot Nothing AndAlso Not Filter(Qd) Then Continue For
         If Sel.UniqueRefs And (Sel.Used.Refxs.Contains(Qd.RefxLow) Or Sel.Used.Refxs.Contains(Qd.RefxHigh)) Then Continue For
         Dim Blocked As Boolean = False
         For R As Integer = 0 To Sel.Rules.Count - 1
            If Sel.Rules(R).Max >= 0 AndAlso Sel.RuleCounts(R) >= Sel.Rules(R).Max AndAlso Sel.Rules(R).Test(Qd) Then Blocked = True
         Next
         If Blocked Then Continue For
         If Sel.PointsMax IsNot Nothing And Points <> EnumQuesRegulationPoints.Ignore Then
            Dim Room As Boolean = Qd.Points >= 0 AndAlso Qd.Points <= Sel.PointsMax.GetUpperBound(0) AndAlso Sel.PointsCounts(Qd.Points) < Sel.PointsMax(Qd.Points)
            If Not Room Then
               If Points = EnumQuesRegulationPoints.Cap Then Continue For
               Dim Level As Integer = -1
               For L As Integer = 0 To Sel.PointsMax.GetUpperBound(0)
                  If Sel.PointsMax(L) - Sel.PointsCounts(L) > 0 And (Level < 0 OrElse Sel.PointsMax(L) - Sel.PointsCounts(L) > Sel.PointsMax(Level) - Sel.PointsCounts(Level)) Then Level = L
               Next
               If Level < 0 Then Continue For
               Qd.Points = Level
            End If
            Sel.PointsCounts(Qd.Points) += 1
         End If

         Sel.Qds.Add(Qd)
         Sel.Ids.Add(Id)
         Sel.Used.Refxs.Add(Qd.RefxLow)
         If Qd.RefxHigh <> Qd.RefxLow Then Sel.Used.Refxs.Add(Qd.RefxHigh)
         For R As Integer = 0 To Sel.Rules.Count - 1
            If Sel.Rules(R).Test(Qd) Then Sel.RuleCounts(R) += 1
         Next
         If ReviewFlag Then Sel.Reviews += 1
         Picked += 1
      Next
      Return Picked
   End Function

   ''' <summary>
   ''' The same question loaded twice, from one file or a copy in another, has the same id.
   ''' </summary>
   Private Function QuesRegulationQdId(ByVal Qd As ModQues.StructQuesQd) As String
      If Qd.Guid <> Guid.Empty Then Return Qd.Guid.ToString
      Return Qd.XDbx.ToString & "|" & Qd.Key.ToString
   End Function

   ''' <summary>
   ''' The chapter of the question's low reference; 0 when it has none.
   ''' </summary>
   Private Function QuesRegulationChapterx(ByVal Qd As ModQues.StructQuesQd) As Integer
      If TextData.Verses Is Nothing OrElse Qd.RefxLow <= 0 OrElse Qd.RefxLow > TextData.Verses.GetUpperBound(0) Then Return 0
      Return TextData.Verses(Qd.RefxLow).ChapterKey
   End Function

   ''' <summary>
   ''' Filled by FrmSelect for QuesRegulationGen; SubHeadings comes back indexed by set number.
   ''' </summary>
   Public Structure StructQuesRegulation
      Public SetType As EnumRegulationSetType
      Public SetDescrip As String
      Public SetQuesPer As Integer
      Public SetQuesPerText As String
      Public Setxs As List(Of Integer)
      Public SubHeadings() As String
      Public Range As ModSt.StructRange
      Public RangeReview As ModSt.StructRange
      Public DistributionType As ModQues.EnumQuesRegulationDistributionType
      ''' <summary>Questions per set number and chapter index for SpecificChapter.</summary>
      Public SpecificChapterxLimit(,) As Integer
      ''' <summary>The most review questions per set.</summary>
      Public SelectReviews As Integer
      Public SelectBlanks As Integer
      ''' <summary>Per-set Min and Max of questions carrying each tag; -1 is no limit.</summary>
      Public TagInfos() As ModQues.StructQuesTagInfo
      Public UniqueRefsFlag As Boolean
      Public AdjustPointsFlag As Boolean
      Public BruteForceFlag As Boolean
      Public Club150forQFTVsFlag As Boolean
      Public Club300forQFTVsFlag As Boolean
      Public BBowlFlag As Boolean
      Public AppQuesFlag As Boolean
      Public AddSubsFlag As Boolean
      Public XP5Flag As Boolean
      ''' <summary>Place of the XP5 file in the generated file list, -1 without it.</summary>
      Public XP5Filex As Integer
   End Structure

   Private Structure StructQuesRegulationRule
      Public Test As Func(Of ModQues.StructQuesQd, Boolean)
      Public Min As Integer
      Public Max As Integer
   End Structure

   ''' <summary>
   ''' One set being picked. Ids and Used.Refxs hold what the set has taken, BatchIds what earlier
   ''' sets took.
   ''' </summary>
   Private Structure StructQuesRegulationSel
      Public Qds As List(Of ModQues.StructQuesQd)
      Public Ids As HashSet(Of String)
      Public BatchIds As HashSet(Of String)
      Public Used As ModQues.StructQuesRegulationUsed
      Public UniqueRefs As Boolean
      Public Rules As List(Of StructQuesRegulationRule)
      Public RuleCounts() As Integer
      Public PointsMax() As Integer
      Public PointsCounts() As Integer
      Public Reviews As Integer
   End Structure

End Module
