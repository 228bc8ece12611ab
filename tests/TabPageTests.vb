''' <summary>
''' Drives the page tab through PageHost the way a person would: it sets control values, clicks
''' buttons, and sends key-up and lost-focus through reflection. It then checks the CLMPage fields
''' and the kernel's recorded Calls that result. Each test builds its own PageHost inside Using, so
''' it starts from a newly shown form, a new kernel and a FakeOpenFile placed in the tab's private
''' OpenFile field. The assembly attribute makes the tests run one at a time. When a test changes
''' the page directly, it calls Reset again so that the controls show the changed values.
''' </summary>
Public Class TabPageTests

    ''' <summary>
    ''' PageHost's constructor has already run Reset on a default page, so this test fills the page
    ''' first and resets a second time. Booleans of the offset and px pairs are expected as combo
    ''' index 1 or 0, and integers as box text. For example, VertiOffsetPX False is expected as
    ''' index 0, and SizeWidthValue 640 as "640".
    ''' </summary>
    <Fact> Public Sub ResetFillsEveryControlFromThePage()
        Using host As New PageHost()
            Dim p = host.Page
            p.FileName = "index.html" : p.CaptionTitle = "Home" : p.BlockRightClick = True : p.WebResLang = "de"
            p.BGColor = "GlobalColor3" : p.BGColor2 = "GlobalColor4" : p.GradientStyle = 2
            p.BackgroundFile = "back.png" : p.Favicon = "fav.ico"
            ' The fifteen values go in the page's order: Repeat, Fixed, HoriMode, VertiMode,
            ' SizeMode, then mode, value and px for the horizontal offset and for the vertical
            ' offset, then value and px for width and for height.
            p.SetBackgroundAdvancedSettings(3, True, 2, 1, 1, True, 7, True, True, 9, False, 640, False, 480, True)
            p.AddMask("m1.png", "GlobalColor5")
            host.Tab.Reset(p)
            Dim t = host.Tab
            Assert.Equal(New Object() {"index.html", "Home", True, "de", "GlobalColor3", "GlobalColor4", 2, "back.png", "fav.ico"},
                         New Object() {t.txtFilename.Text, t.TextTitle.Text, t.chkBlockRightClick.Checked, CType(t.ComboWebResLang.SelectedItem, TabPage.LangItem).m_lang,
                                       t.UcLibBGColor.Couleur, t.UcLibBGColor2.Couleur, t.cbBodyGradientStyle.SelectedIndex, t.LmBackgroundFile.Text, t.LmFaviconFile.Text})
            ' With a background file set, the test expects the image radio chosen and only the
            ' image panel enabled, not the gradient one.
            Assert.True(t.RadioBkFilename.Checked And Not t.RadioColor.Checked And t.PanelGrpBkFile.Enabled And Not t.PanelGradient.Enabled)
            Assert.Equal(New Object() {3, True, 2, 1, 1, 1, "7", 1, 1, "9", 0, "640", 0, "480", 1},
                         New Object() {t.cbRepeatMode.SelectedIndex, t.cbFixed.Checked, t.cbHoriMode.SelectedIndex, t.cbVertiMode.SelectedIndex, t.cbSizeMode.SelectedIndex,
                                       t.cbHoriOffsetMode.SelectedIndex, t.txHoriOffsetValue.Text, t.cbHoriOffsetPX.SelectedIndex,
                                       t.cbVertiOffsetMode.SelectedIndex, t.txVertiOffsetValue.Text, t.cbVertiOffsetPX.SelectedIndex,
                                       t.txSizeWidthValue.Text, t.cbSizeWidthPX.SelectedIndex, t.txSizeHeightValue.Text, t.cbSizeHeightPX.SelectedIndex})
            ' Horizontal mode "right" with "+" leaves the offset editable; the vertical centre locks it; manual size unlocks width and height.
            Assert.True(t.txHoriOffsetValue.Enabled And Not t.cbVertiOffsetMode.Enabled And Not t.txVertiOffsetValue.Enabled And t.txSizeWidthValue.Enabled)
            ' The page holds one mask, so the first mask combo is expected visible and the second
            ' hidden.
            Assert.True(t.FixModeMessageLabel.Visible And t.UcLibColorCombo1.Visible And Not t.UcLibColorCombo2.Visible)
            Assert.Equal("GlobalColor5", t.UcLibColorCombo1.Couleur)
            ' Filling the controls wrote nothing back.
            Assert.Equal(0, host.Pushes())
        End Using
    End Sub

    ''' <summary>
    ''' PageHost.Key calls OnKeyUp, so the tab has to react when the key is released. Enter is
    ''' expected to commit the text and raise RaiseEventPageChanged. A later Escape should bring
    ''' back the committed text in the box and leave CaptionTitle unchanged.
    ''' </summary>
    <Fact> Public Sub TitleCommitsOnEnterAndEscapeRestores()
        Using host As New PageHost()
            host.Tab.TextTitle.Text = "New title"
            PageHost.Key(host.Tab.TextTitle, Keys.Enter)
            Assert.Equal("New title", host.Page.CaptionTitle)
            Assert.Contains("RaiseEventPageChanged()", host.Kernel.Calls)
            host.Tab.TextTitle.Text = "typo"
            PageHost.Key(host.Tab.TextTitle, Keys.Escape)
            Assert.Equal("New title", host.Tab.TextTitle.Text)
            Assert.Equal("New title", host.Page.CaptionTitle)
        End Using
    End Sub

    ''' <summary>
    ''' Reset puts "Same" in the box, so leaving it unedited compares equal and is expected to push
    ''' no undo. Pushes counts recorded calls whose text starts with PushUndoModifyObject.
    ''' </summary>
    <Fact> Public Sub UnchangedTitlePushesNoUndo()
        Using host As New PageHost()
            host.Page.CaptionTitle = "Same"
            host.Tab.Reset(host.Page)
            PageHost.Leave(host.Tab.TextTitle)
            Assert.Equal(0, host.Pushes())
        End Using
    End Sub

    ''' <summary>
    ''' Exactly one push is expected, so one tick of the box must record a single undo step.
    ''' </summary>
    <Fact> Public Sub BlockRightClick()
        Using host As New PageHost()
            host.Tab.chkBlockRightClick.Checked = True
            Assert.True(host.Page.BlockRightClick)
            Assert.Equal(1, host.Pushes())
        End Using
    End Sub

    ''' <summary>
    ''' The list holds TabPage.LangItem objects, so the loop matches on m_lang rather than on
    ''' display text. Selecting "vi" is expected to write WebResLang and call InvalidateWindow.
    ''' </summary>
    <Fact> Public Sub WebResourcesLanguage()
        Using host As New PageHost()
            For Each li As TabPage.LangItem In host.Tab.ComboWebResLang.Items
                If li.m_lang = "vi" Then host.Tab.ComboWebResLang.SelectedItem = li
            Next
            Assert.Equal("vi", host.Page.WebResLang)
            Assert.Contains("InvalidateWindow()", host.Kernel.Calls)
        End Using
    End Sub

    ''' <summary>
    ''' Switching to a colour background is expected to empty BackgroundFile and remove every mask;
    ''' Masks reads them back through GetNMasks and GetMask. Pick sets the inner ComboBox directly,
    ''' and m_blnSetting is False at that point, so the stub combo raises SettingChanged as it would
    ''' for a person.
    ''' </summary>
    <Fact> Public Sub ColourBackgroundClearsImageAndMasks()
        Using host As New PageHost()
            host.Page.BackgroundFile = "back.png"
            host.Page.AddMask("m1.png", "GlobalColor2")
            host.Tab.Reset(host.Page)
            host.Tab.RadioColor.Checked = True
            Assert.Equal("", host.Page.BackgroundFile)
            Assert.Empty(host.Masks())
            Assert.True(host.Tab.PanelGradient.Enabled And Not host.Tab.PanelGrpBkFile.Enabled And Not host.Tab.UcLibColorCombo1.Visible)
            PageHost.Pick(host.Tab.UcLibBGColor, "GlobalColor2")
            Assert.Equal("GlobalColor2", host.Page.BGColor)
            host.Tab.cbBodyGradientStyle.SelectedIndex = 1
            Assert.Equal(1, host.Page.GradientStyle)
            Assert.True(host.Tab.UcLibBGColor2.Enabled)
            PageHost.Pick(host.Tab.UcLibBGColor2, "GlobalColor3")
            Assert.Equal("GlobalColor3", host.Page.BGColor2)
        End Using
    End Sub

    ''' <summary>
    ''' The disk button and the library button both go to FakeOpenFile, so FromDisk = {True, False}
    ''' shows which flag each one passes. A 40×30 image is expected to set width 40 and height 30
    ''' with px False. Skip(11) leaves the last four of the fifteen settings. WriteImage names the
    ''' file by its size, so calling it again rebuilds the same 20×10 path for the comparison.
    ''' </summary>
    <Fact> Public Sub ImageFromDiskOrLibraryTakesItsOwnSize()
        Using host As New PageHost()
            host.Tab.RadioBkFilename.Checked = True
            Assert.True(host.Tab.PanelGrpBkFile.Enabled)
            host.Files.Answer = PageHost.WriteImage(40, 30)
            host.Tab.butFNSelUp.PerformClick()
            Assert.Equal(host.Files.Answer, host.Page.BackgroundFile)
            Assert.Equal(New Object() {40, False, 30, False}, host.Settings().Skip(11).ToArray())
            Assert.Equal("40", host.Tab.txSizeWidthValue.Text)
            host.Files.Answer = PageHost.WriteImage(20, 10)
            host.Tab.btnSelFromLib.PerformClick()
            Assert.Equal(host.Files.Answer, host.Page.BackgroundFile)
            Assert.Equal(New List(Of Boolean) From {True, False}, host.Files.FromDisk)
            ' A cancelled dialog changes neither the box nor the page.
            host.Files.Answer = ""
            host.Tab.butFNSelUp.PerformClick()
            Assert.Equal(PageHost.WriteImage(20, 10), host.Tab.LmBackgroundFile.Text)
            Assert.Equal(host.Tab.LmBackgroundFile.Text, host.Page.BackgroundFile)
        End Using
    End Sub

    ''' <summary>
    ''' Each mask click that gets an answer adds one mask. A new mask is expected to take
    ''' GlobalColor1 and to show its own combo, so the second combo appears only after the second
    ''' click.
    ''' </summary>
    <Fact> Public Sub MasksAreAddedAndRecoloured()
        Using host As New PageHost()
            host.Tab.RadioBkFilename.Checked = True
            host.Files.Answer = "m1.png"
            host.Tab.butMask.PerformClick()
            Assert.True(host.Tab.UcLibColorCombo1.Visible And Not host.Tab.UcLibColorCombo2.Visible)
            host.Files.Answer = "m2.png"
            host.Tab.butMask.PerformClick()
            Assert.True(host.Tab.UcLibColorCombo2.Visible)
            PageHost.Pick(host.Tab.UcLibColorCombo1, "GlobalColor4")
            Assert.Equal(New List(Of String) From {"m1.png=GlobalColor4", "m2.png=GlobalColor1"}, host.Masks())
            ' The second mask gets its new colour and keeps its place.
            PageHost.Pick(host.Tab.UcLibColorCombo2, "GlobalColor6")
            Assert.Equal(New List(Of String) From {"m1.png=GlobalColor4", "m2.png=GlobalColor6"}, host.Masks())
        End Using
    End Sub

    ''' <summary>
    ''' PerformClick on the palette button blocks in ShowDialog. The Timer's Tick runs on the same
    ''' UI thread in the meantime, finds a button captioned OK among Application.OpenForms and
    ''' clicks it in place of a person. The stub palette is one Shared list for every combo in the
    ''' process, so before is counted at run time instead of being fixed. Growing by one shows the
    ''' tab reloading the other mask combo after the palette changes.
    ''' </summary>
    <Fact> Public Sub PaletteChangeInOneMaskComboReachesTheOther()
        Using host As New PageHost()
            host.Page.BackgroundFile = "back.png"
            host.Page.AddMask("m1.png", "GlobalColor1")
            host.Page.AddMask("m2.png", "GlobalColor2")
            host.Tab.Reset(host.Page)
            Dim answer As New Timer() With {.Interval = 300}
            ' A person takes the dialog's colour with OK.
            AddHandler answer.Tick, Sub()
                                        Dim ok = Application.OpenForms.Cast(Of Form)().SelectMany(Function(f) f.Controls.OfType(Of Button)()).FirstOrDefault(Function(b) b.Text = "OK")
                                        If ok IsNot Nothing Then answer.Stop() : ok.PerformClick()
                                    End Sub
            answer.Start()
            Dim before = host.Tab.UcLibColorCombo2.Controls.OfType(Of ComboBox)().First().Items.Count
            host.Tab.UcLibColorCombo1.Controls.OfType(Of Button)().First().PerformClick()
            Assert.Equal(before + 1, host.Tab.UcLibColorCombo2.Controls.OfType(Of ComboBox)().First().Items.Count)
        End Using
    End Sub

    ''' <summary>
    ''' Text boxes are committed by both routes, Enter on key-up and lost focus. Traced, the combo
    ''' indices become the stored values, for example HoriOffsetMode index 1 becoming True and text
    ''' "12" becoming 12. Horizontal mode 2 with offset mode 1 is expected to leave the offset box
    ''' editable.
    ''' </summary>
    <Fact> Public Sub AdvancedPlacement()
        Using host As New PageHost()
            Dim t = host.Tab
            t.RadioBkFilename.Checked = True
            t.cbRepeatMode.SelectedIndex = 3
            t.cbFixed.Checked = True
            Assert.True(t.FixModeMessageLabel.Visible)
            t.cbHoriMode.SelectedIndex = 2
            t.cbHoriOffsetMode.SelectedIndex = 1
            Assert.True(t.txHoriOffsetValue.Enabled)
            t.txHoriOffsetValue.Text = "12"
            PageHost.Key(t.txHoriOffsetValue, Keys.Enter)
            t.cbHoriOffsetPX.SelectedIndex = 1
            t.cbVertiMode.SelectedIndex = 2
            t.cbVertiOffsetMode.SelectedIndex = 1
            t.txVertiOffsetValue.Text = "5"
            PageHost.Leave(t.txVertiOffsetValue)
            t.cbVertiOffsetPX.SelectedIndex = 1
            t.cbSizeMode.SelectedIndex = 1
            Assert.True(t.txSizeWidthValue.Enabled)
            t.txSizeWidthValue.Text = "300"
            PageHost.Leave(t.txSizeWidthValue)
            t.cbSizeWidthPX.SelectedIndex = 1
            t.txSizeHeightValue.Text = "200"
            PageHost.Key(t.txSizeHeightValue, Keys.Enter)
            t.cbSizeHeightPX.SelectedIndex = 1
            Assert.Equal(New Object() {3, True, 2, 2, 1, True, 12, True, True, 5, True, 300, True, 200, True}, host.Settings())
            ' Escape puts back the stored value.
            t.txHoriOffsetValue.Text = "99"
            PageHost.Key(t.txHoriOffsetValue, Keys.Escape)
            Assert.Equal("12", t.txHoriOffsetValue.Text)
            Assert.Equal(12, host.Settings()(6))
        End Using
    End Sub

    ''' <summary>
    ''' "12px" is not a plain integer, and the test expects 0 to be stored rather than the earlier
    ''' 25 or the leading digits.
    ''' </summary>
    <Fact> Public Sub BadOffsetTextStoresZero()
        Using host As New PageHost()
            host.Page.SetBackgroundAdvancedSettings(0, False, 0, 0, 0, True, 15, False, True, 25, False, 0, False, 0, False)
            host.Tab.Reset(host.Page)
            host.Tab.txVertiOffsetValue.Text = "12px"
            PageHost.Leave(host.Tab.txVertiOffsetValue)
            Assert.Equal(0, host.Settings()(9))
        End Using
    End Sub

    ''' <summary>
    ''' SizeMode 1 with 100×100 stored: entering 0 for width and for height is expected to store the
    ''' image's own 64 and 48. Indexes 11 and 13 are SizeWidthValue and SizeHeightValue. The stub
    ''' CBmp reads the size from the file with System.Drawing.
    ''' </summary>
    <Fact> Public Sub ZeroWidthOrHeightTakesTheImagesOwn()
        Using host As New PageHost()
            host.Page.BackgroundFile = PageHost.WriteImage(64, 48)
            host.Page.SetBackgroundAdvancedSettings(0, False, 0, 0, 1, False, 0, False, False, 0, False, 100, False, 100, False)
            host.Tab.Reset(host.Page)
            host.Tab.txSizeWidthValue.Text = "0"
            PageHost.Leave(host.Tab.txSizeWidthValue)
            host.Tab.txSizeHeightValue.Text = "0"
            PageHost.Key(host.Tab.txSizeHeightValue, Keys.Enter)
            Assert.Equal(New Object() {64, 48}, New Object() {host.Settings()(11), host.Settings()(13)})
        End Using
    End Sub

    ''' <summary>
    ''' The offset mode is set to 1 first, so the test checks that centre (horizontal mode 1)
    ''' disables all three offset controls whatever the offset mode is. It also checks that mode 0
    ''' enables them again.
    ''' </summary>
    <Fact> Public Sub CentreDisablesTheOffsetControls()
        Using host As New PageHost()
            host.Tab.RadioBkFilename.Checked = True
            host.Tab.cbHoriOffsetMode.SelectedIndex = 1
            host.Tab.cbHoriMode.SelectedIndex = 1
            Assert.False(host.Tab.cbHoriOffsetMode.Enabled Or host.Tab.txHoriOffsetValue.Enabled Or host.Tab.cbHoriOffsetPX.Enabled)
            host.Tab.cbHoriMode.SelectedIndex = 0
            Assert.True(host.Tab.cbHoriOffsetMode.Enabled And host.Tab.txHoriOffsetValue.Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' A new PageHost builds a new tab, and that tab is expected to show the panel as the last
    ''' click left it, so the state has to be kept outside the tab instance. The "-" caption means
    ''' the panel is shown. The test works from either starting state and clicks twice, so the
    ''' stored state ends as it was found.
    ''' </summary>
    <Fact> Public Sub AdvancedPanelStateSurvivesIntoANewTab()
        Using host As New PageHost()
            host.Tab.RadioBkFilename.Checked = True
            Dim shown As Boolean = host.Tab.PanelAdvanced.Visible
            host.Tab.ButShowAdvanced.PerformClick()
            Assert.Equal(Not shown, host.Tab.PanelAdvanced.Visible)
            Assert.Equal(If(shown, "+", "-"), host.Tab.ButShowAdvanced.Text)
            Using again As New PageHost()
                Assert.Equal(Not shown, again.Tab.ButShowAdvanced.Text = "-")
            End Using
            host.Tab.ButShowAdvanced.PerformClick()
            Using again As New PageHost()
                Assert.Equal(shown, again.Tab.ButShowAdvanced.Text = "-")
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Choosing a favicon is expected to fill both the page and the path box, and removing it is
    ''' expected to empty both.
    ''' </summary>
    <Fact> Public Sub FaviconChosenAndRemoved()
        Using host As New PageHost()
            host.Files.Answer = "fav.ico"
            host.Tab.FaviconSelectorButton.PerformClick()
            Assert.Equal("fav.ico", host.Page.Favicon)
            Assert.Equal("fav.ico", host.Tab.LmFaviconFile.Text)
            host.Tab.RemoveFaviconButton.PerformClick()
            Assert.Equal("", host.Page.Favicon)
            Assert.Equal("", host.Tab.LmFaviconFile.Text)
        End Using
    End Sub
End Class
