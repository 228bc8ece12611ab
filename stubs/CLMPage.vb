' Stand-in for the host program's page object (LMHypPageWRP10): plain data, only the members that the plug-in uses.
Namespace LMHypPageWRP10
    Public Class CLMPage
        <Browsable(False)> Public Property ObjectName As String = ""
        <Browsable(False)> Public Property FileName As String = ""
        <Browsable(False)> Public Property CaptionTitle As String = ""
        <Browsable(False)> Public Property BlockRightClick As Boolean
        <Browsable(False)> Public Property WebResLang As String = "fr"
        <Browsable(False)> Public Property BGColor As String = "GlobalColor1"
        <Browsable(False)> Public Property BGColor2 As String = "GlobalColor1"
        <Browsable(False)> Public Property GradientStyle As Integer
        <Browsable(False)> Public Property BackgroundFile As String = ""
        <Browsable(False)> Public Property Favicon As String = ""

        Public Property IsPassword As Boolean
        Public Property UseProjectMeta As Boolean
        Public Property PageLogin As String = ""
        Public Property PagePassword As String = ""
        Public Property TimeSession As Integer
        Public Property PasswordPageError As String = ""
        Public Property Metatags As String = ""

        ' The fifteen background settings, in the order of the two calls below.
        Private m_settings As Object() = {0, False, 0, 0, 0, False, 0, False, False, 0, False, 0, False, 0, False}
        Private m_masks As New List(Of String())

        Public Sub GetBackgroundAdvancedSettings(ByRef Repeat As Integer, ByRef Fixed As Boolean, ByRef HoriMode As Integer, ByRef VertiMode As Integer, ByRef SizeMode As Integer, ByRef HoriOffsetMode As Boolean, ByRef HoriOffsetValue As Integer, ByRef HoriOffsetPX As Boolean, ByRef VertiOffsetMode As Boolean, ByRef VertiOffsetValue As Integer, ByRef VertiOffsetPX As Boolean, ByRef SizeWidthValue As Integer, ByRef SizeWidthPX As Boolean, ByRef SizeHeightValue As Integer, ByRef SizeHeightPX As Boolean)
            Repeat = m_settings(0) : Fixed = m_settings(1) : HoriMode = m_settings(2) : VertiMode = m_settings(3) : SizeMode = m_settings(4)
            HoriOffsetMode = m_settings(5) : HoriOffsetValue = m_settings(6) : HoriOffsetPX = m_settings(7)
            VertiOffsetMode = m_settings(8) : VertiOffsetValue = m_settings(9) : VertiOffsetPX = m_settings(10)
            SizeWidthValue = m_settings(11) : SizeWidthPX = m_settings(12) : SizeHeightValue = m_settings(13) : SizeHeightPX = m_settings(14)
        End Sub

        Public Sub SetBackgroundAdvancedSettings(ByVal Repeat As Integer, ByVal Fixed As Boolean, ByVal HoriMode As Integer, ByVal VertiMode As Integer, ByVal SizeMode As Integer, ByVal HoriOffsetMode As Boolean, ByVal HoriOffsetValue As Integer, ByVal HoriOffsetPX As Boolean, ByVal VertiOffsetMode As Boolean, ByVal VertiOffsetValue As Integer, ByVal VertiOffsetPX As Boolean, ByVal SizeWidthValue As Integer, ByVal SizeWidthPX As Boolean, ByVal SizeHeightValue As Integer, ByVal SizeHeightPX As Boolean)
            m_settings = New Object() {Repeat, Fixed, HoriMode, VertiMode, SizeMode, HoriOffsetMode, HoriOffsetValue, HoriOffsetPX, VertiOffsetMode, VertiOffsetValue, VertiOffsetPX, SizeWidthValue, SizeWidthPX, SizeHeightValue, SizeHeightPX}
        End Sub

        Public Sub GetNMasks(ByRef n As Integer)
            n = m_masks.Count
        End Sub

        Public Sub GetMask(ByVal i As Integer, ByRef image As String, ByRef color As String)
            image = m_masks(i)(0)
            color = m_masks(i)(1)
        End Sub

        Public Sub AddMask(ByVal image As String, ByVal color As String)
            m_masks.Add(New String() {image, color})
        End Sub

        Public Sub ClearMasks()
            m_masks.Clear()
        End Sub
    End Class
End Namespace
