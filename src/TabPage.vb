' Edits the page-level settings of an LMPage wrapper: title, right-click blocking, web resource
' language, a plain or gradient background colour or a background image with colour masks, the
' image's placement and size, and the favicon. Reset stores the page and Init copies its values
' into the controls while m_blnInitDone is False, so change events raised during that fill return
' at once. After that, each handler records an undo step through m_kernel, writes the change to
' m_objwrp, then asks the kernel to regenerate, redraw or report the change. The placement and
' size settings travel together as one fifteen-value group through GetBackgroundAdvancedSettings
' and SetBackgroundAdvancedSettings, so every edit reads the whole group, replaces one value and
' writes it all back. Whether the advanced panel is open is stored per user in the registry.
Imports LMWebCreatorKernelRes10

Partial Public Class TabPage
    Inherits System.Windows.Forms.UserControl

    'Description : control for the properties of the background of a LMPage
    '
    Private m_blnInitDone As Boolean
    ''' <summary>
    ''' The page being edited. Every handler reads and writes this object, so Reset must have
    ''' assigned it before any control event is allowed through.
    ''' </summary>
    Public m_objwrp As LMHypPageWRP10.CLMPage
    ''' <summary>
    ''' Kernel that owns undo, regeneration and redraw. Only the registry methods test it for
    ''' Nothing; every other handler calls it directly, so it must be assigned before the user can
    ''' change anything.
    ''' </summary>
    Public m_kernel As LMHypKernelWrp10.CLMKernel
    Public lang As String, slang As String, param As String
    ''' <summary>
    ''' One file-picker helper shared by the background image, mask and favicon buttons.
    ''' </summary>
    Private OpenFile As LMWebCreatorKernelRes10.ClassOpenFile
    ''' <summary>
    ''' Taken from the strings resources in the constructor and read by LangItem.ToString to give
    ''' each language its display name.
    ''' </summary>
    Private ResMan As System.Resources.ResourceManager

#Region "  Class Item"

    ''' <summary>
    ''' Pairs a display name with an integer; ToString returns the name, so a list control that
    ''' holds an Item shows the name while Value keeps the number.
    ''' </summary>
    Public Class Item
        Public Sub New(ByVal name As String, ByVal value As Integer)
            mValue = value
            mName = name
        End Sub
        Private mValue As Integer
        Public Property Value() As Integer
            Get
                Return mValue
            End Get
            Set(ByVal Value As Integer)
                mValue = Value
            End Set
        End Property
        Private mName As String
        Public Property Name() As String
            Get
                Return mName
            End Get
            Set(ByVal Value As String)
                mName = Value
            End Set
        End Property
        Public Overrides Function ToString() As String

            Return mName
        End Function

    End Class

    ''' <summary>
    ''' Entry of the web resource language combo. The two-letter code is what gets stored on the
    ''' page, and ToString gives the name the combo shows.
    ''' </summary>
    Public Class LangItem
        Public m_lang As String
        ''' <summary>
        ''' Back reference used only to reach the owning control's ResMan.
        ''' </summary>
        Private m_ctrl As TabPage
        Public Sub New(ByVal ctrl As TabPage, ByVal lang As String)

            m_lang = lang
            m_ctrl = ctrl
        End Sub

        Public Overrides Function ToString() As String

            ' Each known code maps to its own resource string. A code outside these six gets the
            ' French name, so the combo never shows a blank entry.
            Select Case m_lang
                Case "nl"
                    Return m_ctrl.ResMan.GetString("RES_DUTCH")
                Case "en"
                    Return m_ctrl.ResMan.GetString("RES_ENGLISH")
                Case "fr"
                    Return m_ctrl.ResMan.GetString("RES_FRENCH")
                Case "de"
                    Return m_ctrl.ResMan.GetString("RES_GERMAN")
                Case "es"
                    Return m_ctrl.ResMan.GetString("RES_SPANISH")
                Case "vi"
                    Return m_ctrl.ResMan.GetString("RES_VIETNAMESE")
            End Select
            Return m_ctrl.ResMan.GetString("RES_FRENCH")
        End Function
    End Class
#End Region

#Region "  Public Methods"
    Public Sub New()
        InitializeComponent()
        ' Must be set before the LangItem entries below are shown, because their ToString reads
        ' it.
        ResMan = strings.ResourceManager
        OpenFile = New ClassOpenFile()
        ' The index of each entry is the value that the handlers store.
        cbRepeatMode.Items.AddRange(New Object() {strings.RES_REPEAT, strings.RES_REPEATX, strings.RES_REPEATY, strings.RES_NOREPEAT})
        ' Index 1 is the centre entry. The offset handlers and Init disable the offset controls on
        ' exactly that index.
        cbHoriMode.Items.AddRange(New Object() {strings.RES_LEFT, strings.RES_CENTER, strings.RES_RIGHT})
        cbVertiMode.Items.AddRange(New Object() {strings.RES_TOP, strings.RES_CENTER, strings.RES_BOTTOM})
        ' Index 1 is the manual entry. Only that index enables the width and height boxes.
        cbSizeMode.Items.AddRange(New Object() {strings.RES_AUTO, strings.RES_MANUAL, strings.RES_CONTAIN, strings.RES_COVER})
        ' Index 0 is the empty entry (no offset) and index 1 is "+". Handlers test Text = "+", and
        ' SetBackgroundValue stores the index as the Boolean index <> 0.
        cbHoriOffsetMode.Items.AddRange(New Object() {"", "+"})
        cbVertiOffsetMode.Items.AddRange(New Object() {"", "+"})
        For Each cb As ComboBox In New ComboBox() {cbHoriOffsetPX, cbVertiOffsetPX, cbSizeWidthPX, cbSizeHeightPX}
            ' Index 0 is "px" and index 1 is "%". The unit flags map True to index 1, so True
            ' means a percentage and False means pixels.
            cb.Items.AddRange(New Object() {"px", "%"})
        Next
        ' Entries are added once in this fixed order. Init later selects the entry whose code
        ' matches the page.
        For Each code As String In New String() {"nl", "en", "fr", "de", "es", "vi"}
            ComboWebResLang.Items.Add(New LangItem(Me, code))
        Next
    End Sub

    ''' <summary>
    ''' Clears the guard before swapping the page, so events raised while Init refills the controls
    ''' do not write the old screen values into the new page. Init sets the guard back to True when
    ''' it finishes.
    ''' </summary>
    Public Sub Reset(ByVal pg As LMHypPageWRP10.CLMPage)

        m_blnInitDone = False
        m_objwrp = pg
        Me.Init()

    End Sub

    ''' <summary>
    ''' Has no body; callers may invoke it when editing ends.
    ''' </summary>
    Public Sub Finish()
    End Sub
#End Region

    ''' <summary>
    ''' Fills every control from m_objwrp and sets the Enabled and Visible states as the change
    ''' handlers would. True is index 1 in the Boolean combos.
    ''' </summary>
    Private Sub Init()
        ' The fifteen locals receive the advanced settings through ByRef arguments, in the same
        ' order the wrapper's Get and Set methods use everywhere in this class.
        Dim Fixed, HoriOffsetMode, HoriOffsetPX, VertiOffsetMode, VertiOffsetPX, SizeWidthPX, SizeHeightPX As Boolean
        Dim Repeat, HoriMode, VertiMode, SizeMode, HoriOffsetValue, VertiOffsetValue, SizeWidthValue, SizeHeightValue As Integer

        txtFilename.Text = m_objwrp.FileName
        TextTitle.Text = m_objwrp.CaptionTitle
        chkBlockRightClick.Checked = m_objwrp.BlockRightClick
        ' If no entry matches the page's code, the previous selection is left as it was.
        For Each li As LangItem In ComboWebResLang.Items
            If li.m_lang = m_objwrp.WebResLang Then ComboWebResLang.SelectedItem = li
        Next
        UcLibBGColor.Couleur = m_objwrp.BGColor
        UcLibBGColor2.Couleur = m_objwrp.BGColor2
        cbBodyGradientStyle.SelectedIndex = m_objwrp.GradientStyle
        ' A gradient style of 0 leaves the second colour unused, so its picker is disabled. The
        ' style handler applies the same rule.
        UcLibBGColor2.Enabled = (m_objwrp.GradientStyle <> 0)
        LmBackgroundFile.Text = m_objwrp.BackgroundFile
        ' A non-empty image path selects image mode; an empty path selects colour mode. Exactly
        ' one radio ends up checked, and each panel is enabled only with its radio.
        RadioBkFilename.Checked = (m_objwrp.BackgroundFile <> "")
        RadioColor.Checked = Not RadioBkFilename.Checked
        PanelGrpBkFile.Enabled = RadioBkFilename.Checked
        PanelGradient.Enabled = RadioColor.Checked

        m_objwrp.GetBackgroundAdvancedSettings(Repeat, Fixed, HoriMode, VertiMode, SizeMode, HoriOffsetMode, HoriOffsetValue, HoriOffsetPX, VertiOffsetMode, VertiOffsetValue, VertiOffsetPX, SizeWidthValue, SizeWidthPX, SizeHeightValue, SizeHeightPX)
        cbRepeatMode.SelectedIndex = Repeat
        cbFixed.Checked = Fixed
        FixModeMessageLabel.Visible = Fixed
        cbHoriMode.SelectedIndex = HoriMode
        ' Booleans become combo indexes: True selects "+" at index 1, False the empty entry at
        ' index 0.
        cbHoriOffsetMode.SelectedIndex = If(HoriOffsetMode, 1, 0)
        txHoriOffsetValue.Text = HoriOffsetValue.ToString()
        cbHoriOffsetPX.SelectedIndex = If(HoriOffsetPX, 1, 0)
        cbHoriOffsetMode.Enabled = (HoriMode <> 1)
        ' The value box and unit are usable only when the placement is not centred and an offset
        ' is switched on. For example, HoriMode 0 with HoriOffsetMode True enables both; HoriMode
        ' 1 disables them whatever the offset mode.
        txHoriOffsetValue.Enabled = (HoriMode <> 1) And HoriOffsetMode
        cbHoriOffsetPX.Enabled = txHoriOffsetValue.Enabled
        cbVertiMode.SelectedIndex = VertiMode
        cbVertiOffsetMode.SelectedIndex = If(VertiOffsetMode, 1, 0)
        txVertiOffsetValue.Text = VertiOffsetValue.ToString()
        cbVertiOffsetPX.SelectedIndex = If(VertiOffsetPX, 1, 0)
        cbVertiOffsetMode.Enabled = (VertiMode <> 1)
        txVertiOffsetValue.Enabled = (VertiMode <> 1) And VertiOffsetMode
        cbVertiOffsetPX.Enabled = txVertiOffsetValue.Enabled
        cbSizeMode.SelectedIndex = SizeMode
        txSizeWidthValue.Text = SizeWidthValue.ToString()
        cbSizeWidthPX.SelectedIndex = If(SizeWidthPX, 1, 0)
        txSizeHeightValue.Text = SizeHeightValue.ToString()
        cbSizeHeightPX.SelectedIndex = If(SizeHeightPX, 1, 0)
        ' Only size mode 1 (manual) lets the user type a width and height. Mode 2, for example,
        ' leaves all four controls disabled while still showing the stored numbers.
        txSizeWidthValue.Enabled = (SizeMode = 1)
        cbSizeWidthPX.Enabled = (SizeMode = 1)
        txSizeHeightValue.Enabled = (SizeMode = 1)
        cbSizeHeightPX.Enabled = (SizeMode = 1)
        LmFaviconFile.Text = m_objwrp.Favicon

        ' Mask combos are refreshed before the guard is lifted, so any change event they raise is
        ' still ignored.
        UpdateMaskColors()
        m_blnInitDone = True
    End Sub

    ''' <summary>
    ''' One handler serves two buttons; the third argument of GetImageFile is True only when
    ''' butFNSelUp raised the click.
    ''' </summary>
    Private Sub butFNSelUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butFNSelUp.Click, btnSelFromLib.Click
        ' butFNSelUp chooses from disk, btnSelFromLib from the image library.
        Dim file As String = OpenFile.GetImageFile(Me, LmBackgroundFile.Text, sender Is butFNSelUp)
        ' An empty result leaves the path box and the page untouched and records no undo step.
        If file = "" Then Exit Sub
        LmBackgroundFile.Text = file
        m_kernel.UndoPropertyMarkBegin(False)
        m_kernel.PushUndoModifyObject(m_objwrp)
        m_objwrp.BackgroundFile = LmBackgroundFile.Text

        Try
            Dim newbmp As LMUtilRes10.CBmp
            newbmp = New LMUtilRes10.CBmp(m_objwrp.BackgroundFile)
            ' When the chosen file loads as a bitmap, the stored size is reset to the image's own
            ' dimensions in pixels. For example, an 800 by 600 image stores width 800 and height
            ' 600 with both unit flags False, which is index 0, "px".
            If newbmp.Active Then
                Dim Fixed, HoriOffsetMode, HoriOffsetPX, VertiOffsetMode, VertiOffsetPX, SizeWidthPX, SizeHeightPX As Boolean
                Dim Repeat, HoriMode, VertiMode, SizeMode, HoriOffsetValue, VertiOffsetValue, SizeWidthValue, SizeHeightValue As Integer
                m_objwrp.GetBackgroundAdvancedSettings(Repeat, Fixed, HoriMode, VertiMode, SizeMode, HoriOffsetMode, HoriOffsetValue, HoriOffsetPX, VertiOffsetMode, VertiOffsetValue, VertiOffsetPX, SizeWidthValue, SizeWidthPX, SizeHeightValue, SizeHeightPX)
                SizeWidthValue = newbmp.Width
                SizeWidthPX = False
                SizeHeightValue = newbmp.Height
                SizeHeightPX = False

                ' The other thirteen settings are written back unchanged from the Get above.
                m_objwrp.SetBackgroundAdvancedSettings(Repeat, Fixed, HoriMode, VertiMode, SizeMode, HoriOffsetMode, HoriOffsetValue, HoriOffsetPX, VertiOffsetMode, VertiOffsetValue, VertiOffsetPX, SizeWidthValue, SizeWidthPX, SizeHeightValue, SizeHeightPX)
                txSizeWidthValue.Text = SizeWidthValue
                ' The Boolean False converts to index 0 ("px"). If the index changes, this raises
                ' cbSizeWidthPX_SelectedIndexChanged, which stores the same value again through
                ' SetBackgroundValue.
                cbSizeWidthPX.SelectedIndex = SizeWidthPX
                txSizeHeightValue.Text = SizeHeightValue
                cbSizeHeightPX.SelectedIndex = SizeHeightPX

            End If
        Catch ex As Exception
        End Try

        ' Runs even when loading the bitmap failed: the new path is already stored, so the undo
        ' group is closed and the page regenerated with the old size values.
        m_kernel.UndoPropertyMarkEnd(False)
        m_kernel.RegenerateObjects()
    End Sub

#Region "  Gestion du background du LMPage"

#Region "  Background color"

    Private Sub RadioColor_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioColor.CheckedChanged
        ' The guard keeps Init and Reset from recording undo steps or clearing the image while
        ' they set the radios.
        If Not m_blnInitDone Then Exit Sub
        If RadioColor.Checked Then

            m_kernel.PushUndoModifyObject(m_objwrp)
            ' Unchecking the other radio runs its handler, which disables the image panel and
            ' refreshes the masks.
            RadioBkFilename.Checked = False
            PanelGradient.Enabled = True
            UcLibBGColor2.Enabled = (m_objwrp.GradientStyle <> 0)
            ' Colour mode drops both the image path and all masks from the page. The path text box
            ' keeps its text, so switching back to image mode restores that path.
            m_objwrp.BackgroundFile = ""
            m_objwrp.ClearMasks()
            m_kernel.RegenerateObjects()

        End If
        ' Runs whether this radio was checked or unchecked, so the mask combos always follow the
        ' current mask list.
        UpdateMaskColors()

    End Sub

    Private Sub RadioBkFilename_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioBkFilename.CheckedChanged

        If Not m_blnInitDone Then Exit Sub
        PanelGrpBkFile.Enabled = RadioBkFilename.Checked
        If RadioBkFilename.Checked Then

            m_kernel.PushUndoModifyObject(m_objwrp)
            RadioColor.Checked = False
            PanelGradient.Enabled = False
            ' The path text box, not the page, supplies the file. That lets an image chosen
            ' earlier come back after a trip through colour mode.
            m_objwrp.BackgroundFile = LmBackgroundFile.Text

            ' Forces the gradient style back to none. If the index actually changes, the gradient
            ' handler runs as well and records its own undo step.
            cbBodyGradientStyle.SelectedIndex = 0
            m_kernel.RegenerateObjects()


        End If
        UpdateMaskColors()
    End Sub

    Private Sub chkBlockRightClick_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBlockRightClick.CheckedChanged
        If Not m_blnInitDone Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp)
        m_objwrp.BlockRightClick = chkBlockRightClick.Checked
    End Sub


    ''' <summary>
    ''' Shows at most two mask colour combos, one per mask, in mask order. Masks after the second
    ''' are read but not shown. For example, with one mask the second combo is hidden and the first
    ''' takes mask 0's colour.
    ''' </summary>
    Private Sub UpdateMaskColors()
        Dim Color As String
        Dim nMasks As Integer
        m_objwrp.GetNMasks(nMasks)
        ' Hiding happens before the loop, so a combo that no longer has a mask disappears; the
        ' loop then shows the combos that do have one.
        If nMasks = 0 Then UcLibColorCombo1.Visible = False
        If nMasks < 2 Then UcLibColorCombo2.Visible = False
        Dim i As Integer
        For i = 0 To nMasks - 1
            Dim image As String
            m_objwrp.GetMask(i, image, Color)
            Select Case i
                Case 0
                    UcLibColorCombo1.Couleur = Color
                    UcLibColorCombo1.Visible = True
                Case 1
                    UcLibColorCombo2.Couleur = Color
                    UcLibColorCombo2.Visible = True
            End Select

        Next i
    End Sub
    ''' <summary>
    ''' Adds a mask image with the colour of the first mask combo.
    ''' </summary>
    Private Sub butMask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butMask.Click
        ' An empty path means nothing was chosen. The handler returns before opening an undo
        ' group, so no empty step is recorded.
        Dim file As String = OpenFile.GetImageFile(Me, "", True)
        If file = "" Then Exit Sub
        m_kernel.UndoPropertyMarkBegin(False)
        m_kernel.PushUndoModifyObject(m_objwrp)
        ' The new mask is appended after any existing ones and takes the colour currently shown in
        ' the first combo.
        m_objwrp.AddMask(file, UcLibColorCombo1.Couleur)
        UpdateMaskColors()
        m_kernel.UndoPropertyMarkEnd(False)
        m_kernel.RegenerateObjects()
    End Sub
    ''' <summary>
    ''' The wrapper offers only GetMask, AddMask and ClearMasks, so one colour is changed by reading
    ''' every mask, replacing colour 0, clearing, and adding them all back in the same order. Images
    ''' and the other colours stay as they were.
    ''' </summary>
    Private Sub UcLibColorCombo1_SettingChanged() Handles UcLibColorCombo1.SettingChanged
        If Not m_blnInitDone Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp)
        Dim nMasks As Integer
        Dim Color() As String
        Dim image() As String
        Dim i As Integer
        m_objwrp.GetNMasks(nMasks)
        ' With no masks there is nothing to recolour; the loops below would have no valid index.
        If nMasks = 0 Then Exit Sub
        ReDim image(nMasks - 1)
        ReDim Color(nMasks - 1)
        For i = 0 To nMasks - 1
            m_objwrp.GetMask(i, image(i), Color(i))
        Next i
        Color(0) = UcLibColorCombo1.Couleur
        m_objwrp.ClearMasks()
        For i = 0 To nMasks - 1
            m_objwrp.AddMask(image(i), Color(i))
        Next i

        UpdateMaskColors()
        m_kernel.RegenerateObjects()
    End Sub
    ''' <summary>
    ''' Same rebuild as the first combo, but it replaces colour 1 and needs at least two masks.
    ''' </summary>
    Private Sub UcLibColorCombo2_SettingChanged() Handles UcLibColorCombo2.SettingChanged
        If Not m_blnInitDone Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp)
        Dim nMasks As Integer
        Dim Color() As String
        Dim image() As String
        Dim i As Integer
        m_objwrp.GetNMasks(nMasks)
        If nMasks < 2 Then Exit Sub
        ReDim image(nMasks - 1)
        ReDim Color(nMasks - 1)
        For i = 0 To nMasks - 1
            m_objwrp.GetMask(i, image(i), Color(i))
        Next i
        Color(1) = UcLibColorCombo2.Couleur
        m_objwrp.ClearMasks()

        For i = 0 To nMasks - 1
            m_objwrp.AddMask(image(i), Color(i))
        Next i

        UpdateMaskColors()
        m_kernel.RegenerateObjects()
    End Sub
    ''' <summary>
    ''' When either combo starts changing its palette, the other one refreshes so both show the same
    ''' colours.
    ''' </summary>
    Private Sub UcLibColorCombo1_PaletteChanged() Handles UcLibColorCombo1.BeginPaletteChanged
        UcLibColorCombo2.RefreshColors()
    End Sub
    Private Sub UcLibColorCombo2_PaletteChanged() Handles UcLibColorCombo2.BeginPaletteChanged
        UcLibColorCombo1.RefreshColors()
    End Sub
    ''' <summary>
    ''' Every colour edit pushes its own undo step before writing, then regenerates the page.
    ''' </summary>
    Private Sub UcLibColorBGColor_SettingChanged() Handles UcLibBGColor.SettingChanged
        If Not m_blnInitDone Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp)
        m_objwrp.BGColor = UcLibBGColor.Couleur
        m_kernel.RegenerateObjects()
    End Sub

    Private Sub UcLibColorBGColor2_SettingChanged() Handles UcLibBGColor2.SettingChanged
        If Not m_blnInitDone Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp)
        m_objwrp.BGColor2 = UcLibBGColor2.Couleur
        m_kernel.RegenerateObjects()
    End Sub
#End Region


    ''' <summary>
    ''' Enter commits the title through the lost-focus handler. Escape discards the typing by
    ''' reloading the stored title and putting the caret at the end.
    ''' </summary>
    Private Sub TextTitle_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextTitle.KeyUp
        If e.KeyCode = Keys.Enter Then
            TextTitle_LostFocus(Nothing, Nothing)
        End If
        If e.KeyCode = Keys.Escape Then
            TextTitle.Text = m_objwrp.CaptionTitle
            TextTitle.SelectionStart = TextTitle.Text.Length
        End If

    End Sub
    Private Sub TextTitle_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextTitle.LostFocus
        If Not m_blnInitDone Then Exit Sub

        Try
            ' An unchanged title returns before the undo push, so focus moving in and out of the
            ' box records no step.
            If m_objwrp.CaptionTitle = TextTitle.Text Then Exit Sub
            m_kernel.PushUndoModifyObject(m_objwrp)
            m_objwrp.CaptionTitle = TextTitle.Text
            ' A title change raises the kernel's page-changed event instead of regenerating
            ' objects. Any exception on this path is swallowed, and the title box keeps its text.
            m_kernel.RaiseEventPageChanged()
        Catch
        End Try
    End Sub

#End Region

#Region "  WebResLanguage"
    Private Sub ComboWebResLang_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboWebResLang.SelectedIndexChanged
        If Not m_blnInitDone Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp)
        Dim li As LangItem
        ' Every entry of this combo is a LangItem, so the code of the selected item is stored
        ' directly.
        li = ComboWebResLang.SelectedItem
        m_objwrp.WebResLang = li.m_lang

        m_kernel.InvalidateWindow()
    End Sub
#End Region


#Region "  BodyGradientStyle"
    Private Sub cbBodyGradientStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbBodyGradientStyle.SelectedIndexChanged
        If Not m_blnInitDone Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp)
        ' The combo index is stored as the style number itself. Style 0 disables the second colour
        ' picker, the same rule Init applies.
        m_objwrp.GradientStyle = cbBodyGradientStyle.SelectedIndex
        UcLibBGColor2.Enabled = (m_objwrp.GradientStyle <> 0)
        m_kernel.ReflectPropertyChange(m_objwrp.ObjectName) ' Surtout a cause du titre de la dialog _
        ' box de proprietes
    End Sub
#End Region
#Region "  Start Advanced Page Background"
    ''' <summary>
    ''' The button text mirrors the panel: "-" when it is open, "+" when it is closed. The new state
    ''' is saved at once.
    ''' </summary>
    Private Sub ButShowAdvanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButShowAdvanced.Click
        If ButShowAdvanced.Text = "-" Then
            ButShowAdvanced.Text = "+"
        Else
            ButShowAdvanced.Text = "-"
        End If
        PanelAdvanced.Visible = Not PanelAdvanced.Visible
        SaveWindowState()
    End Sub

    ''' <summary>
    ''' Writes one advanced setting by name. The current group is read first, an undo step is
    ''' pushed, and the group is written back with only the named entry replaced. Boolean entries
    ''' take value &lt;&gt; 0, so 1, or -1 from CInt(True), give True and 0 gives False. A name not
    ''' listed below changes nothing but still pushes an undo step.
    ''' </summary>
    Private Sub SetBackgroundValue(ByVal Name As String, ByVal value As Integer, ByVal redraw As Boolean)

        Dim Fixed, HoriOffsetMode, HoriOffsetPX, VertiOffsetMode, VertiOffsetPX, SizeWidthPX, SizeHeightPX As Boolean
        Dim Repeat, HoriMode, VertiMode, SizeMode, HoriOffsetValue, VertiOffsetValue, SizeWidthValue, SizeHeightValue As Integer

        m_objwrp.GetBackgroundAdvancedSettings(Repeat, Fixed, HoriMode, VertiMode, SizeMode, HoriOffsetMode, HoriOffsetValue, HoriOffsetPX, VertiOffsetMode, VertiOffsetValue, VertiOffsetPX, SizeWidthValue, SizeWidthPX, SizeHeightValue, SizeHeightPX)
        m_kernel.PushUndoModifyObject(m_objwrp)
        Select Case Name
            Case "Repeat"
                m_objwrp.SetBackgroundAdvancedSettings(value, Fixed, HoriMode, VertiMode, SizeMode, HoriOffsetMode, HoriOffsetValue, HoriOffsetPX, VertiOffsetMode, VertiOffsetValue, VertiOffsetPX, SizeWidthValue, SizeWidthPX, SizeHeightValue, SizeHeightPX)
            Case "Fixed"
                m_objwrp.SetBackgroundAdvancedSettings(Repeat, value <> 0, HoriMode, VertiMode, SizeMode, HoriOffsetMode, HoriOffsetValue, HoriOffsetPX, VertiOffsetMode, VertiOffsetValue, VertiOffsetPX, SizeWidthValue, SizeWidthPX, SizeHeightValue, SizeHeightPX)
            Case "HoriMode"
                m_objwrp.SetBackgroundAdvancedSettings(Repeat, Fixed, value, VertiMode, SizeMode, HoriOffsetMode, HoriOffsetValue, HoriOffsetPX, VertiOffsetMode, VertiOffsetValue, VertiOffsetPX, SizeWidthValue, SizeWidthPX, SizeHeightValue, SizeHeightPX)
            Case "VertiMode"
                m_objwrp.SetBackgroundAdvancedSettings(Repeat, Fixed, HoriMode, value, SizeMode, HoriOffsetMode, HoriOffsetValue, HoriOffsetPX, VertiOffsetMode, VertiOffsetValue, VertiOffsetPX, SizeWidthValue, SizeWidthPX, SizeHeightValue, SizeHeightPX)
            Case "SizeMode"
                m_objwrp.SetBackgroundAdvancedSettings(Repeat, Fixed, HoriMode, VertiMode, value, HoriOffsetMode, HoriOffsetValue, HoriOffsetPX, VertiOffsetMode, VertiOffsetValue, VertiOffsetPX, SizeWidthValue, SizeWidthPX, SizeHeightValue, SizeHeightPX)
            Case "HoriOffsetMode"
                m_objwrp.SetBackgroundAdvancedSettings(Repeat, Fixed, HoriMode, VertiMode, SizeMode, value <> 0, HoriOffsetValue, HoriOffsetPX, VertiOffsetMode, VertiOffsetValue, VertiOffsetPX, SizeWidthValue, SizeWidthPX, SizeHeightValue, SizeHeightPX)
            Case "HoriOffsetValue"
                m_objwrp.SetBackgroundAdvancedSettings(Repeat, Fixed, HoriMode, VertiMode, SizeMode, HoriOffsetMode, value, HoriOffsetPX, VertiOffsetMode, VertiOffsetValue, VertiOffsetPX, SizeWidthValue, SizeWidthPX, SizeHeightValue, SizeHeightPX)
            Case "HoriOffsetPX"
                m_objwrp.SetBackgroundAdvancedSettings(Repeat, Fixed, HoriMode, VertiMode, SizeMode, HoriOffsetMode, HoriOffsetValue, value <> 0, VertiOffsetMode, VertiOffsetValue, VertiOffsetPX, SizeWidthValue, SizeWidthPX, SizeHeightValue, SizeHeightPX)
            Case "VertiOffsetMode"
                m_objwrp.SetBackgroundAdvancedSettings(Repeat, Fixed, HoriMode, VertiMode, SizeMode, HoriOffsetMode, HoriOffsetValue, HoriOffsetPX, value <> 0, VertiOffsetValue, VertiOffsetPX, SizeWidthValue, SizeWidthPX, SizeHeightValue, SizeHeightPX)
            Case "VertiOffsetValue"
                m_objwrp.SetBackgroundAdvancedSettings(Repeat, Fixed, HoriMode, VertiMode, SizeMode, HoriOffsetMode, HoriOffsetValue, HoriOffsetPX, VertiOffsetMode, value, VertiOffsetPX, SizeWidthValue, SizeWidthPX, SizeHeightValue, SizeHeightPX)
            Case "VertiOffsetPX"
                m_objwrp.SetBackgroundAdvancedSettings(Repeat, Fixed, HoriMode, VertiMode, SizeMode, HoriOffsetMode, HoriOffsetValue, HoriOffsetPX, VertiOffsetMode, VertiOffsetValue, value <> 0, SizeWidthValue, SizeWidthPX, SizeHeightValue, SizeHeightPX)
            Case "SizeWidthValue"
                m_objwrp.SetBackgroundAdvancedSettings(Repeat, Fixed, HoriMode, VertiMode, SizeMode, HoriOffsetMode, HoriOffsetValue, HoriOffsetPX, VertiOffsetMode, VertiOffsetValue, VertiOffsetPX, value, SizeWidthPX, SizeHeightValue, SizeHeightPX)
            Case "SizeWidthPX"
                m_objwrp.SetBackgroundAdvancedSettings(Repeat, Fixed, HoriMode, VertiMode, SizeMode, HoriOffsetMode, HoriOffsetValue, HoriOffsetPX, VertiOffsetMode, VertiOffsetValue, VertiOffsetPX, SizeWidthValue, value <> 0, SizeHeightValue, SizeHeightPX)
            Case "SizeHeightValue"
                m_objwrp.SetBackgroundAdvancedSettings(Repeat, Fixed, HoriMode, VertiMode, SizeMode, HoriOffsetMode, HoriOffsetValue, HoriOffsetPX, VertiOffsetMode, VertiOffsetValue, VertiOffsetPX, SizeWidthValue, SizeWidthPX, value, SizeHeightPX)
            Case "SizeHeightPX"
                m_objwrp.SetBackgroundAdvancedSettings(Repeat, Fixed, HoriMode, VertiMode, SizeMode, HoriOffsetMode, HoriOffsetValue, HoriOffsetPX, VertiOffsetMode, VertiOffsetValue, VertiOffsetPX, SizeWidthValue, SizeWidthPX, SizeHeightValue, value <> 0)
        End Select


        ' Every caller in this class passes True, so each combo or check-box change is reflected
        ' at once.
        If redraw Then
            m_kernel.ReflectPropertyChange(m_objwrp.ObjectName)
        End If
    End Sub

    Private Sub cbRepeatMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbRepeatMode.SelectedIndexChanged
        If Not m_blnInitDone Then Exit Sub
        SetBackgroundValue("Repeat", cbRepeatMode.SelectedIndex, True)
    End Sub

    Private Sub cbHoriMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbHoriMode.SelectedIndexChanged
        If Not m_blnInitDone Then Exit Sub
        ' The value is stored before the controls are enabled or disabled, so the page already
        ' holds the new placement when the layout changes.
        SetBackgroundValue("HoriMode", cbHoriMode.SelectedIndex, True)
        ' Index 1 is centre, which takes no offset, so all three offset controls are disabled.
        ' Otherwise the offset mode can be chosen, and the value and unit follow it.
        If cbHoriMode.SelectedIndex = 1 Then
            cbHoriOffsetMode.Enabled = False
            txHoriOffsetValue.Enabled = False
            cbHoriOffsetPX.Enabled = False
        Else
            cbHoriOffsetMode.Enabled = True
            If cbHoriOffsetMode.Text = "+" Then
                txHoriOffsetValue.Enabled = True
                cbHoriOffsetPX.Enabled = True
            Else
                txHoriOffsetValue.Enabled = False
                cbHoriOffsetPX.Enabled = False
            End If
        End If
    End Sub

    Private Sub cbVertiMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbVertiMode.SelectedIndexChanged
        If Not m_blnInitDone Then Exit Sub
        SetBackgroundValue("VertiMode", cbVertiMode.SelectedIndex, True)
        ' Same rule as the horizontal axis: index 1, centre, disables the vertical offset.
        If cbVertiMode.SelectedIndex = 1 Then
            cbVertiOffsetMode.Enabled = False
            txVertiOffsetValue.Enabled = False
            cbVertiOffsetPX.Enabled = False
        Else
            cbVertiOffsetMode.Enabled = True
            If cbVertiOffsetMode.Text = "+" Then
                txVertiOffsetValue.Enabled = True
                cbVertiOffsetPX.Enabled = True
            Else
                txVertiOffsetValue.Enabled = False
                cbVertiOffsetPX.Enabled = False
            End If
        End If
    End Sub

    Private Sub cbSizeMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSizeMode.SelectedIndexChanged
        If Not m_blnInitDone Then Exit Sub
        Dim value As Boolean = False
        ' Only index 1, manual, lets the width and height be edited; every other size mode
        ' disables them.
        If cbSizeMode.SelectedIndex = 1 Then
            value = True
        End If
        txSizeWidthValue.Enabled = value
        cbSizeWidthPX.Enabled = value
        txSizeHeightValue.Enabled = value
        cbSizeHeightPX.Enabled = value
        SetBackgroundValue("SizeMode", cbSizeMode.SelectedIndex, True)
    End Sub

    Private Sub cbHoriOffsetMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbHoriOffsetMode.SelectedIndexChanged
        If Not m_blnInitDone Then Exit Sub
        ' "+" is index 1, so the stored flag becomes True exactly when the value box and unit are
        ' enabled.
        If cbHoriOffsetMode.Text = "+" Then
            txHoriOffsetValue.Enabled = True
            cbHoriOffsetPX.Enabled = True
        Else
            txHoriOffsetValue.Enabled = False
            cbHoriOffsetPX.Enabled = False
        End If
        SetBackgroundValue("HoriOffsetMode", cbHoriOffsetMode.SelectedIndex, True)
    End Sub
    Private Sub cbVertiOffsetMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbVertiOffsetMode.SelectedIndexChanged
        If Not m_blnInitDone Then Exit Sub
        If cbVertiOffsetMode.Text = "+" Then
            txVertiOffsetValue.Enabled = True
            cbVertiOffsetPX.Enabled = True
        Else
            txVertiOffsetValue.Enabled = False
            cbVertiOffsetPX.Enabled = False
        End If
        SetBackgroundValue("VertiOffsetMode", cbVertiOffsetMode.SelectedIndex, True)
    End Sub
    Private Sub cbHoriOffsetPX_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbHoriOffsetPX.SelectedIndexChanged
        If Not m_blnInitDone Then Exit Sub
        ' Index 0, "px", stores False; index 1, "%", stores True.
        SetBackgroundValue("HoriOffsetPX", cbHoriOffsetPX.SelectedIndex, True)
    End Sub
    Private Sub cbVertiOffsetPX_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbVertiOffsetPX.SelectedIndexChanged
        If Not m_blnInitDone Then Exit Sub
        SetBackgroundValue("VertiOffsetPX", cbVertiOffsetPX.SelectedIndex, True)
    End Sub
    Private Sub cbSizeWidthPX_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSizeWidthPX.SelectedIndexChanged
        If Not m_blnInitDone Then Exit Sub
        SetBackgroundValue("SizeWidthPX", cbSizeWidthPX.SelectedIndex, True)
    End Sub
    Private Sub cbSizeHeightPX_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSizeHeightPX.SelectedIndexChanged
        If Not m_blnInitDone Then Exit Sub
        SetBackgroundValue("SizeHeightPX", cbSizeHeightPX.SelectedIndex, True)
    End Sub

    ''' <summary>
    ''' Enter commits the typed text through txLostFocus. Escape restores the stored number for the
    ''' named field and puts the caret at the end. Name must be one of the four numeric fields, or
    ''' Escape restores nothing.
    ''' </summary>
    Private Sub txKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs, ByVal Name As String, ByVal valuetxt As String, ByVal redraw As Boolean)
        If e.KeyCode = Keys.Enter Then
            txLostFocus(Name, valuetxt, redraw)
        End If
        If e.KeyCode = Keys.Escape Then
            Dim Fixed, HoriOffsetMode, HoriOffsetPX, VertiOffsetMode, VertiOffsetPX, SizeWidthPX, SizeHeightPX As Boolean
            Dim Repeat, HoriMode, VertiMode, SizeMode, HoriOffsetValue, VertiOffsetValue, SizeWidthValue, SizeHeightValue As Integer

            m_objwrp.GetBackgroundAdvancedSettings(Repeat, Fixed, HoriMode, VertiMode, SizeMode, HoriOffsetMode, HoriOffsetValue, HoriOffsetPX, VertiOffsetMode, VertiOffsetValue, VertiOffsetPX, SizeWidthValue, SizeWidthPX, SizeHeightValue, SizeHeightPX)
            Select Case Name
                Case "HoriOffsetValue"
                    txHoriOffsetValue.Text = HoriOffsetValue.ToString()
                    txHoriOffsetValue.SelectionStart = txHoriOffsetValue.Text.Length
                Case "VertiOffsetValue"
                    txVertiOffsetValue.Text = VertiOffsetValue.ToString()
                    txVertiOffsetValue.SelectionStart = txVertiOffsetValue.Text.Length
                Case "SizeWidthValue"
                    txSizeWidthValue.Text = SizeWidthValue.ToString()
                    txSizeWidthValue.SelectionStart = txSizeWidthValue.Text.Length
                Case "SizeHeightValue"
                    txSizeHeightValue.Text = SizeHeightValue.ToString()
                    txSizeHeightValue.SelectionStart = txSizeHeightValue.Text.Length
            End Select
        End If


    End Sub

    ''' <summary>
    ''' Commits a typed number for one of the four numeric fields. A value equal to the stored one
    ''' returns before pushing undo, so focus changes alone record no step.
    ''' </summary>
    Private Sub txLostFocus(ByVal Name As String, ByVal valuetxt As String, ByVal redraw As Boolean)
        If Not m_blnInitDone Then Exit Sub
        Dim value As Integer = 0
        Try
            ' Text that is not a whole number leaves value at 0. For example, "abc" or an empty
            ' box is treated as 0.
            value = Convert.ToInt32(valuetxt)
        Catch ex As Exception
        End Try

        Try
            Dim Fixed, HoriOffsetMode, HoriOffsetPX, VertiOffsetMode, VertiOffsetPX, SizeWidthPX, SizeHeightPX As Boolean
            Dim Repeat, HoriMode, VertiMode, SizeMode, HoriOffsetValue, VertiOffsetValue, SizeWidthValue, SizeHeightValue As Integer

            m_objwrp.GetBackgroundAdvancedSettings(Repeat, Fixed, HoriMode, VertiMode, SizeMode, HoriOffsetMode, HoriOffsetValue, HoriOffsetPX, VertiOffsetMode, VertiOffsetValue, VertiOffsetPX, SizeWidthValue, SizeWidthPX, SizeHeightValue, SizeHeightPX)
            Select Case Name
                Case "HoriOffsetValue"
                    ' Exit Sub inside the Try also skips the redraw below, because nothing
                    ' changed.
                    If HoriOffsetValue = value Then Exit Sub
                    m_kernel.PushUndoModifyObject(m_objwrp)
                    m_objwrp.SetBackgroundAdvancedSettings(Repeat, Fixed, HoriMode, VertiMode, SizeMode, HoriOffsetMode, value, HoriOffsetPX, VertiOffsetMode, VertiOffsetValue, VertiOffsetPX, SizeWidthValue, SizeWidthPX, SizeHeightValue, SizeHeightPX)
                    m_kernel.RaiseEventPageChanged()
                Case "VertiOffsetValue"
                    If VertiOffsetValue = value Then Exit Sub
                    m_kernel.PushUndoModifyObject(m_objwrp)
                    m_objwrp.SetBackgroundAdvancedSettings(Repeat, Fixed, HoriMode, VertiMode, SizeMode, HoriOffsetMode, HoriOffsetValue, HoriOffsetPX, VertiOffsetMode, value, VertiOffsetPX, SizeWidthValue, SizeWidthPX, SizeHeightValue, SizeHeightPX)
                    m_kernel.RaiseEventPageChanged()
                Case "SizeWidthValue"
                    If SizeWidthValue = value Then Exit Sub
                    ' A width of 0 means use the image's own width when the background file loads
                    ' as a bitmap. For example, typing 0 over a 640-pixel-wide image stores 640;
                    ' if the file cannot be loaded, 0 is stored.
                    If value = 0 Then
                        Dim bmp As New LMUtilRes10.CBmp(m_objwrp.BackgroundFile)
                        If bmp.Active Then
                            value = bmp.Width
                        End If
                    End If

                    ' The undo step is pushed only after the value is final, just before the group
                    ' is written back.
                    m_kernel.PushUndoModifyObject(m_objwrp)
                    m_objwrp.SetBackgroundAdvancedSettings(Repeat, Fixed, HoriMode, VertiMode, SizeMode, HoriOffsetMode, HoriOffsetValue, HoriOffsetPX, VertiOffsetMode, VertiOffsetValue, VertiOffsetPX, value, SizeWidthPX, SizeHeightValue, SizeHeightPX)
                    m_kernel.RaiseEventPageChanged()
                Case "SizeHeightValue"
                    If SizeHeightValue = value Then Exit Sub
                    If value = 0 Then
                        Dim bmp As New LMUtilRes10.CBmp(m_objwrp.BackgroundFile)
                        If bmp.Active Then
                            value = bmp.Height
                        End If
                    End If
                    m_kernel.PushUndoModifyObject(m_objwrp)
                    m_objwrp.SetBackgroundAdvancedSettings(Repeat, Fixed, HoriMode, VertiMode, SizeMode, HoriOffsetMode, HoriOffsetValue, HoriOffsetPX, VertiOffsetMode, VertiOffsetValue, VertiOffsetPX, SizeWidthValue, SizeWidthPX, value, SizeHeightPX)
                    ' Each numeric change raises page-changed. The optional redraw then reflects
                    ' the change in the page's property view.
                    m_kernel.RaiseEventPageChanged()
            End Select
            ' Any exception from the wrapper or kernel is swallowed, so a failed commit leaves the
            ' text box showing the typed value.
            If redraw Then m_kernel.ReflectPropertyChange(m_objwrp.ObjectName)
        Catch
        End Try
    End Sub

    Private Sub txHoriOffsetValue_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txHoriOffsetValue.KeyUp
        ' The text is captured when the key is released, so Enter commits exactly what is shown in
        ' the box.
        txKeyUp(e, "HoriOffsetValue", txHoriOffsetValue.Text, True)
    End Sub
    Private Sub txHoriOffsetValue_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txHoriOffsetValue.LostFocus
        txLostFocus("HoriOffsetValue", txHoriOffsetValue.Text, True)
    End Sub
    Private Sub txVertiOffsetValue_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txVertiOffsetValue.KeyUp
        txKeyUp(e, "VertiOffsetValue", txVertiOffsetValue.Text, True)
    End Sub
    Private Sub txVertiOffsetValue_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txVertiOffsetValue.LostFocus
        txLostFocus("VertiOffsetValue", txVertiOffsetValue.Text, True)
    End Sub
    Private Sub txSizeWidthValue_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txSizeWidthValue.KeyUp
        txKeyUp(e, "SizeWidthValue", txSizeWidthValue.Text, True)
    End Sub
    Private Sub txSizeWidthValue_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txSizeWidthValue.LostFocus
        txLostFocus("SizeWidthValue", txSizeWidthValue.Text, True)
    End Sub
    Private Sub txSizeHeightValue_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txSizeHeightValue.KeyUp
        txKeyUp(e, "SizeHeightValue", txSizeHeightValue.Text, True)
    End Sub
    Private Sub txSizeHeightValue_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txSizeHeightValue.LostFocus
        txLostFocus("SizeHeightValue", txSizeHeightValue.Text, True)
    End Sub
    ''' <summary>
    ''' The advanced panel's visibility is kept under the current user's registry hive, beneath the
    ''' kernel's base key path. The key is created if it is missing, and nothing is saved if
    ''' creation fails.
    ''' </summary>
    Public Sub SaveWindowState()
        If m_kernel Is Nothing Then Exit Sub
        Dim name As String = ""
        Dim key As Microsoft.Win32.RegistryKey = Nothing

        Call m_kernel.GetRegKeyBase(name)
        name = name & "Environnement\TabPageAdvance"
        key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(name, True)
        If key Is Nothing Then
            key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(name)
            If key Is Nothing Then Exit Sub
        End If
        ' CInt of a Boolean gives -1 for True and 0 for False, which CBool in LoadWindowState
        ' turns back into the same Boolean.
        key.SetValue("Show", CInt(PanelAdvanced.Visible))
        key.Close()
    End Sub

    ''' <summary>
    ''' Reads the value that SaveWindowState wrote. It does nothing while m_kernel is unset, and it
    ''' creates the key if it is missing so the next save finds it.
    ''' </summary>
    Public Sub LoadWindowState()
        If m_kernel Is Nothing Then Exit Sub
        Dim name As String = ""
        Dim key As Microsoft.Win32.RegistryKey = Nothing
        Call m_kernel.GetRegKeyBase(name)
        name = name & "Environnement\TabPageAdvance"
        key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(name, True)
        If key Is Nothing Then
            key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(name)
            If key Is Nothing Then Exit Sub
        End If
        ' A missing "Show" value defaults to False, so the advanced panel starts closed.
        Dim value As Boolean = CBool(key.GetValue("Show", False))
        key.Close()
        If Not value Then
            ButShowAdvanced.Text = "+"
        Else
            ButShowAdvanced.Text = "-"
        End If
        PanelAdvanced.Visible = value
    End Sub

#End Region

#Region "Fix mode"
    Private Sub cbFixed_CheckedChanged(sender As Object, e As EventArgs) Handles cbFixed.CheckedChanged
        If Not m_blnInitDone Then
            Exit Sub
        End If
        ' CInt(True) is -1, which SetBackgroundValue turns back into True through value <> 0. The
        ' note label is shown only while fixed mode is on.
        SetBackgroundValue("Fixed", CInt(cbFixed.Checked), True)
        FixModeMessageLabel.Visible = cbFixed.Checked
    End Sub
#End Region
#Region "Favicon"
    Private Sub FaviconSelectorButton_Click(sender As Object, e As EventArgs) Handles FaviconSelectorButton.Click
        ' Cancelling the picker returns an empty string, and nothing changes.
        Dim file As String = OpenFile.GetImageFaviconFile(Me, LmFaviconFile.Text, True)
        If file = "" Then
            Exit Sub
        End If
        LmFaviconFile.Text = file
        m_kernel.UndoPropertyMarkBegin(False)
        m_kernel.PushUndoModifyObject(m_objwrp)
        m_objwrp.Favicon = LmFaviconFile.Text
        m_kernel.UndoPropertyMarkEnd(False)
        m_kernel.RegenerateObjects()
    End Sub

    ''' <summary>
    ''' Clears the favicon without checking whether one was set, so every click records an undo step
    ''' and regenerates the page.
    ''' </summary>
    Private Sub RemoveFaviconButton_Click(sender As Object, e As EventArgs) Handles RemoveFaviconButton.Click
        LmFaviconFile.Text = ""
        m_kernel.UndoPropertyMarkBegin(False)
        m_kernel.PushUndoModifyObject(m_objwrp)
        m_objwrp.Favicon = LmFaviconFile.Text
        m_kernel.UndoPropertyMarkEnd(False)
        m_kernel.RegenerateObjects()
    End Sub

#End Region
End Class
