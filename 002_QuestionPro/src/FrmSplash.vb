''' <summary>
''' Shows the program's splash screen in one of two modes chosen by PublicStartup, which must be set
''' before the form loads. Load hides the form, then builds it: a background colour picked by season
''' and organisation, a logo fetched by FTP and cached locally, title, version and licence details,
''' and the final size. In startup mode it starts a stopwatch, and FormClosing waits on that
''' stopwatch so the splash stays up for a minimum time. Otherwise the form shows the licence text
''' and a Close button, then centres itself and reappears.
''' </summary>
Public Class FrmSplash
    ''' <summary>
    ''' True selects startup mode; false selects the licence view with a Close button.
    ''' </summary>
    Public PublicStartup As Boolean
    Dim ShowSeconds As Integer = 3
    ''' <summary>
    ''' Created only in startup mode, which is why FormClosing exits early when PublicStartup is
    ''' false.
    ''' </summary>
    Dim ShowTimer As Stopwatch
    Dim FormRoundedCornersFlag As Boolean

    Private Sub FrmSplash_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Pumps messages in a busy loop until the stopwatch started in Load reaches ShowSeconds,
        ' so closing by key or button cannot cut the splash short.
        If Not (PublicStartup) Then Exit Sub
        Do While ShowTimer.Elapsed.Seconds < ShowSeconds
            Application.DoEvents()
        Loop
    End Sub

    Private Sub FrmSplash_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Me.Close()
    End Sub

    Private Sub FrmSplash_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Hide()
        ' Admin mode shortens the minimum display time from 3 seconds to 1.
        If AdminMode Then ShowSeconds = 1
        Call ButtonExInit(Me)
        ' Enter and Esc both close the form through the same button.
        Me.AcceptButton = ButExClose
        Me.CancelButton = ButExClose

        PanMain.BackgroundImage = Nothing

        FormRoundedCornersFlag = True


        LabTitle.ForeColor = Color.White
        LabVersion.ForeColor = Color.White

        If True Then
            ' Season and organisation combinations not listed here keep the designer's background
            ' colour.
            Select Case ModInfo.SeasonAndSub
                Case "2026"
                    Select Case ModInfo.Orgcodex
                        Case EnumOrgcodex.BBT
                            Me.BackColor = Color.SaddleBrown
                        Case EnumOrgcodex.BBB
                            Me.BackColor = Color.SaddleBrown
                        Case EnumOrgcodex.AG
                            Me.BackColor = Color.Gray
                        Case EnumOrgcodex.PH
                            Me.BackColor = Color.SaddleBrown
                        Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                            Me.BackColor = ColorTranslator.FromHtml("#4c4c4c")
                        Case EnumOrgcodex.AACS
                            Me.BackColor = Color.SaddleBrown
                        Case EnumOrgcodex.MACSA
                            Me.BackColor = Color.Purple
                        Case EnumOrgcodex.OVBQ
                            Me.BackColor = Color.Blue
                        Case EnumOrgcodex.FM
                            Me.BackColor = ColorTranslator.FromHtml("#4c4c4c")
                        Case EnumOrgcodex.BQF, EnumOrgcodex.CMA, EnumOrgcodex.NAZ
                            Me.BackColor = Color.DarkGreen
                    End Select
                Case "2026fall"
                    Select Case ModInfo.Orgcodex
                        Case EnumOrgcodex.BBT
                            Me.BackColor = Color.Purple
                        Case EnumOrgcodex.BBB
                            Me.BackColor = Color.Purple
                    End Select
                Case "2027"
                    Select Case ModInfo.Orgcodex
                        Case EnumOrgcodex.BBT
                            Me.BackColor = Color.SaddleBrown
                        Case EnumOrgcodex.BBB
                            Me.BackColor = Color.SaddleBrown
                        Case EnumOrgcodex.AG
                            Me.BackColor = Color.SlateGray
                        Case EnumOrgcodex.PH
                            Me.BackColor = Color.SaddleBrown
                        Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                            Me.BackColor = ColorTranslator.FromHtml("#4c4c4c")
                        Case EnumOrgcodex.AACS
                            Me.BackColor = Color.SlateGray
                        Case EnumOrgcodex.MACSA
                            Me.BackColor = Color.SlateGray
                        Case EnumOrgcodex.OVBQ
                            Me.BackColor = Color.Blue
                        Case EnumOrgcodex.FM
                            Me.BackColor = ColorTranslator.FromHtml("#4c4c4c")
                        Case EnumOrgcodex.BQF, EnumOrgcodex.CMA, EnumOrgcodex.NAZ
                            Me.BackColor = Color.DarkGreen
                    End Select
            End Select

        End If

        LabExLicensedBy.ForeColor = LabVersion.ForeColor
        LabExRegisteredBy.ForeColor = LabVersion.ForeColor
        LabExValCode.ForeColor = LabVersion.ForeColor

        ' For example, SeasonAndSub "2026" with Orgcodex BBT gives "2026_bbt.jpg", which is used
        ' both as the remote file name and as the image list key.
        Dim ImageName As String = ModInfo.SeasonAndSub & "_" & ModInfo.Orgcodex.ToString.ToLower & ".jpg"

        Dim PicFi As New IO.FileInfo(PathAppCommon & "\" & ImageName)
        Dim FtpFile As New StructFtpFile
        FtpFile.ConnectTo = EnumFtpConnectTo.BrideRexCom
        FtpFile.RemoteRoute = "/app/splash/" & ModInfo.SeasonAndSub
        FtpFile.RemoteFilename = ImageName
        ' The download goes to temp.jpg first and is copied over the cached file only on success,
        ' so a failed download leaves any earlier cached copy in use; copy errors are ignored.
        FtpFile.LocalFi = New IO.FileInfo(PathAppCommon & "\temp.jpg")
        If FtpDownload(FtpFile, "") Then
            Try
                FtpFile.LocalFi.CopyTo(PicFi.FullName, True)
                FtpFile.LocalFi.Delete()
            Catch ex As Exception
            End Try
        End If
        If PicFi.Exists Then
            Try
                ' The file image is disposed after a Bitmap copy is added to the image list, so
                ' the cached file is not held open.
                Using Img As Image = Image.FromFile(PicFi.FullName)
                    FrmBitmaps.ImlSplash.Images.Add(ImageName, New Bitmap(Img))
                End Using
            Catch ex As Exception
            End Try
        End If
        ' IndexOfKey returns -1 when the key is absent, and the generic "Splash.jpg" entry is then
        ' used instead.
        Dim PicIndex As Integer = FrmBitmaps.ImlSplash.Images.IndexOfKey(ImageName)
        If PicIndex >= 0 Then
        Else
            PicIndex = FrmBitmaps.ImlSplash.Images.IndexOfKey("Splash.jpg")
        End If

        Dim LogoImage As Image = FrmBitmaps.ImlSplash.Images(PicIndex)

        If FormRoundedCornersFlag Then
            PicLogo.Image = ImageRoundedCorners(LogoImage, 25, Color.Transparent)
        Else
            PicLogo.Image = LogoImage
        End If

        LabTitle.Text = ProgTitle()
        LabVersion.Text = ProgInfo.Version

        ' Licence lines appear only for a user who is not expired and is validated; the purchaser
        ' line is also skipped when its value is "UNKNOWN".
        If Not UserCurrent.Expired Then
            If UserCurrent.Validated Then

                If UserCurrent.PurchaserEmail <> "UNKNOWN" Then
                    LabExLicensedBy.LabText = UserCurrent.PurchaserEmail
                    LabExLicensedBy.Visible = True
                End If
                LabExRegisteredBy.LabText = UserCurrent.Email
                LabExRegisteredBy.Visible = True

                LabExValCode.LabText = UserCurrent.ValCode
                LabExValCode.Visible = True

            End If
        End If

        If PublicStartup Then
            ' The panel is inset equally at top and bottom; for example, PanMain.Top 10 gives a
            ' panel height of 265.
            Me.Height = 285
            PanMain.Height = Me.Height - PanMain.Top * 2
            ShowTimer = New Stopwatch
            ShowTimer.Start()
        Else
            Dim LicenseFolder As String = String.Empty
            If DevelopmentMode Then
                LicenseFolder = PathProgFilesCommonInstallFiles & "\License"
            Else
                LicenseFolder = PathProgFiles
            End If
            Dim LicenseFi As String = String.Empty
            ' ScoreMaster always uses the proprietary licence file; other programs use an
            ' organisation-specific name built by FileWithOrgcode.
            Select Case ProgInfo.Id
                Case ModCommon.EnumProgId.ScoreMaster
                    LicenseFi = LicenseFolder & "\License Proprietary.rtf"
                Case Else
                    LicenseFi = LicenseFolder & "\" & FileWithOrgcode("License") & ".rtf"
            End Select
            With RtxLicense
                ' The box is made writable only while the text before the first "1." is removed,
                ' then locked again.
                .ReadOnly = False
                .LoadFile(LicenseFi)
                Dim Pos As Integer = .Find("1.")
                .SelectionStart = 0
                .SelectionLength = Pos
                .SelectedText = ""
                .ReadOnly = True
                .Visible = True
            End With
            ButExClose.Visible = True
        End If

        ' The width is the title label's right edge plus a 25-pixel margin, for example Left 100
        ' and Width 400 give 525, and IntegerCheckMin then applies 550 to it.
        Dim NewWidth As Integer = LabTitle.Left + LabTitle.Width + 25

        NewWidth = IntegerCheckMin(NewWidth, 550)
        Me.Width = NewWidth
        PanMain.Width = NewWidth - PanMain.Left * 2

        ' Called only after the final height and width have been set.
        If FormRoundedCornersFlag Then RoundCorners(Me)

        ' These labels fill the panel with a 5-pixel right margin, and AutoSize is turned off so
        ' the title keeps that width.
        LabOrg.Width = PanMain.Width - LabOrg.Left - 5
        LabTitle.Width = LabOrg.Width
        LabTitle.AutoSize = False
        LabVersion.Width = LabOrg.Width

        ' The organisation label appears only for the organisations listed; BBT and BBB are left
        ' out under ScoreMaster, and PH uses fixed text.
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                If ProgInfo.Id <> EnumProgId.ScoreMaster Then
                    LabOrg.Text = OrgcodexName(ModInfo.Orgcodex, True)
                    LabOrg.Visible = True
                End If
            Case EnumOrgcodex.AG
                LabOrg.Text = OrgcodexName(ModInfo.Orgcodex, False)
                LabOrg.Visible = True
            Case EnumOrgcodex.PH
                LabOrg.Text = "Bible Quest"
                LabOrg.Visible = True
            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                LabOrg.Text = OrgcodexName(ModInfo.Orgcodex, True)
                LabOrg.Visible = True
        End Select

        ' The active modes are prefixed to the label's existing text; for example, demo and admin
        ' modes give "DEMO / ADMIN " followed by the original text.
        Dim Modes As New List(Of String)
        If DemoMode Then Modes.Add("DEMO")
        If DevelopmentMode Then Modes.Add("DEVELOPMENT")
        If AdminMode Then Modes.Add("ADMIN")

        If Modes.Count > 0 Then
            LabModes.Text = Join(Modes.ToArray, " / ") & " " & LabModes.Text
            LabModes.Visible = True
        End If
        ' The validation code label stretches to 5 pixels short of the Close button.
        LabExValCode.Width = ButExClose.Left - LabExValCode.Left - 5

        ' The form was hidden at the start of Load, so it is centred at its final size before it
        ' is shown.
        Me.CenterToScreen()
        Me.Show()
    End Sub

    Private Sub ButExClose_Click(sender As Object, e As EventArgs) Handles ButExClose.Click
        Me.Close()
    End Sub

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            ' Adds an extended window style bit to the base parameters, which take effect when the
            ' window handle is created.
            Dim Parms As CreateParams = MyBase.CreateParams
            Parms.ExStyle = Parms.ExStyle Or &H2000000
            Return Parms
        End Get
    End Property

    Private Sub PreVentFlicker()
        ' Turns on double buffering and full user painting, and UpdateStyles applies them to the
        ' existing window.
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.UpdateStyles()
    End Sub

End Class
