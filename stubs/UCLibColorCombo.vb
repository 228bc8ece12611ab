' Stand-in for the host program's colour combo (LMWebCreatorKernelRes10): a label, a list of colour names from a
' palette that all combos share, and a button that adds a colour to that palette.
Namespace LMWebCreatorKernelRes10
    Public Class UCLibColorCombo
        Inherits UserControl

        Private Shared s_palette As New List(Of String)(New String() {"GlobalColor1", "GlobalColor2", "GlobalColor3", "GlobalColor4", "GlobalColor5", "GlobalColor6"})
        Private m_label As New Label()
        Private WithEvents m_combo As New ComboBox()
        Private WithEvents m_palette As New Button()
        Private m_labelOffsetX, m_comboOffsetX As Integer
        ' True while code, not a person, changes the selection.
        Private m_blnSetting As Boolean

        Public Event SettingChanged()
        Public Event BeginPaletteChanged()

        Public Property CheckBoxTrans As Boolean
        Public Property HideTrans As Boolean

        Public Sub New()
            m_label.AutoSize = True
            m_combo.DropDownStyle = ComboBoxStyle.DropDownList
            m_combo.Width = 130
            m_palette.Text = "..."
            m_palette.Size = New Drawing.Size(26, 22)
            Controls.AddRange(New Control() {m_label, m_combo, m_palette})
            RefreshColors()
            Place()
        End Sub

        <Browsable(True)> Public Overrides Property Text As String
            Get
                Return m_label.Text
            End Get
            Set(ByVal value As String)
                m_label.Text = value
            End Set
        End Property

        Public Property LabelOffsetX As Integer
            Get
                Return m_labelOffsetX
            End Get
            Set(ByVal value As Integer)
                m_labelOffsetX = value
                Place()
            End Set
        End Property

        Public Property ComboOffsetX As Integer
            Get
                Return m_comboOffsetX
            End Get
            Set(ByVal value As Integer)
                m_comboOffsetX = value
                Place()
            End Set
        End Property

        Public Property NoPalette As Boolean
            Get
                Return Not m_palette.Visible
            End Get
            Set(ByVal value As Boolean)
                m_palette.Visible = Not value
            End Set
        End Property

        Public Property Couleur As String
            Get
                Return CStr(m_combo.SelectedItem)
            End Get
            Set(ByVal value As String)
                m_blnSetting = True
                If Not m_combo.Items.Contains(value) Then m_combo.Items.Add(value)
                m_combo.SelectedItem = value
                m_blnSetting = False
            End Set
        End Property

        ''' <summary>Reloads the list from the shared palette, keeping the selected colour.</summary>
        Public Sub RefreshColors()
            Dim current As String = Couleur
            m_blnSetting = True
            m_combo.Items.Clear()
            m_combo.Items.AddRange(s_palette.ToArray())
            m_blnSetting = False
            If current IsNot Nothing Then Couleur = current
        End Sub

        Private Sub Place()
            m_label.Location = New Drawing.Point(m_labelOffsetX, 4)
            m_combo.Location = New Drawing.Point(m_comboOffsetX, 0)
            m_palette.Location = New Drawing.Point(m_combo.Right + 4, 0)
        End Sub

        Private Sub m_combo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_combo.SelectedIndexChanged
            If Not m_blnSetting Then RaiseEvent SettingChanged()
        End Sub

        Private Sub m_palette_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_palette.Click
            Using dlg As New ColorDialog()
                If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
                Dim name As String = String.Format("#{0:X2}{1:X2}{2:X2}", dlg.Color.R, dlg.Color.G, dlg.Color.B)
                If Not s_palette.Contains(name) Then s_palette.Add(name)
            End Using
            RaiseEvent BeginPaletteChanged()
            RefreshColors()
        End Sub
    End Class
End Namespace
