<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_CustomSettingManyBandBlock
    Inherits System.Windows.Forms.Form

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하십시오.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Btn_Close = New System.Windows.Forms.Button()
        Me.Btn_SaveAs = New System.Windows.Forms.Button()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.TabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(716, 656)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1, TabPage2, TabPage3
        '
        InitializeTabPage(Me.TabPage1)
        InitializeTabPage(Me.TabPage2)
        InitializeTabPage(Me.TabPage3)
        '
        'Btn_Close
        '
        Me.Btn_Close.Location = New System.Drawing.Point(623, 662)
        Me.Btn_Close.Name = "Btn_Close"
        Me.Btn_Close.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Close.TabIndex = 2
        Me.Btn_Close.Text = "Close"
        Me.Btn_Close.UseVisualStyleBackColor = True
        '
        'Btn_SaveAs
        '
        Me.Btn_SaveAs.Location = New System.Drawing.Point(542, 662)
        Me.Btn_SaveAs.Name = "Btn_SaveAs"
        Me.Btn_SaveAs.Size = New System.Drawing.Size(75, 23)
        Me.Btn_SaveAs.TabIndex = 1
        Me.Btn_SaveAs.Text = "Save as"
        Me.Btn_SaveAs.UseVisualStyleBackColor = True
        '
        'Form_CustomSettingManyBandBlock
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(716, 697)
        Me.Controls.Add(Me.Btn_SaveAs)
        Me.Controls.Add(Me.Btn_Close)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_CustomSettingManyBandBlock"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form_CustomSettingManyBandBlock"
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Puts on one tab page the controls of Form_CustomSetting, with its names, positions and
    ''' sizes. The three pages are alike; the form's Load picks the controls out by name.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeTabPage(ByVal page As System.Windows.Forms.TabPage)
        Dim Txt_Custom_Name As New System.Windows.Forms.TextBox()
        Dim Txt_Model As New System.Windows.Forms.TextBox()
        Dim Cmb_Custom_Type As New System.Windows.Forms.ComboBox()
        Dim DG_TV_CH As New System.Windows.Forms.DataGridView()
        Dim Use As New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Dim Guard_Band_L As New System.Windows.Forms.DataGridViewComboBoxColumn()
        Dim Guard_Band_U As New System.Windows.Forms.DataGridViewComboBoxColumn()
        Dim StartFreq As New System.Windows.Forms.DataGridViewTextBoxColumn()
        Dim EndFreq As New System.Windows.Forms.DataGridViewTextBoxColumn()
        Dim Cmb_GP_Index As New System.Windows.Forms.ComboBox()
        Dim Btn_Setting As New System.Windows.Forms.Button()
        Dim DG_Band As New System.Windows.Forms.DataGridView()
        Dim DG_CG As New System.Windows.Forms.DataGridView()
        Dim Cmb_CH_Num As New System.Windows.Forms.ComboBox()
        Dim lbl As System.Windows.Forms.Label
        Dim i As Integer
        Dim labelTexts() As String = {"Custom name", "Model", "Custom type", "Setting the use frequency band", "All custom group", "Custom group", "Band", "GP/CH", "Custom channel"}
        Dim labelPoints() As System.Drawing.Point = {New System.Drawing.Point(22, 25), New System.Drawing.Point(22, 66), New System.Drawing.Point(413, 66), New System.Drawing.Point(22, 93), New System.Drawing.Point(22, 286), New System.Drawing.Point(413, 286), New System.Drawing.Point(45, 317), New System.Drawing.Point(45, 413), New System.Drawing.Point(492, 414)}
        '
        'Lbl_CustomName, Lbl_Model, Lbl_CustomType, Lbl_UseTV, Lbl_AllCustomGP, Lbl_CustomGP, Label1, Label8, Label2
        '
        For i = 0 To UBound(labelTexts)
            lbl = New System.Windows.Forms.Label()
            lbl.AutoSize = True
            lbl.Location = labelPoints(i)
            lbl.Text = labelTexts(i)
            page.Controls.Add(lbl)
        Next
        '
        'Txt_Custom_Name
        '
        Txt_Custom_Name.Location = New System.Drawing.Point(123, 22)
        Txt_Custom_Name.MaxLength = 8
        Txt_Custom_Name.Name = "Txt_Custom_Name"
        Txt_Custom_Name.ShortcutsEnabled = False
        Txt_Custom_Name.Size = New System.Drawing.Size(173, 21)
        '
        'Txt_Model
        '
        Txt_Model.Location = New System.Drawing.Point(123, 63)
        Txt_Model.Name = "Txt_Model"
        Txt_Model.ReadOnly = True
        Txt_Model.Size = New System.Drawing.Size(173, 21)
        Txt_Model.TabStop = False
        '
        'Cmb_Custom_Type
        '
        Cmb_Custom_Type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Cmb_Custom_Type.Items.AddRange(New Object() {"Custom GP with preset GP", "Custom GP only"})
        Cmb_Custom_Type.Location = New System.Drawing.Point(507, 63)
        Cmb_Custom_Type.Name = "Cmb_Custom_Type"
        Cmb_Custom_Type.Size = New System.Drawing.Size(181, 23)
        '
        'DG_TV_CH
        '
        DG_TV_CH.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DG_TV_CH.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Use, Guard_Band_L, Guard_Band_U, StartFreq, EndFreq})
        DG_TV_CH.Location = New System.Drawing.Point(25, 113)
        DG_TV_CH.MultiSelect = False
        DG_TV_CH.Name = "DG_TV_CH"
        DG_TV_CH.RowTemplate.Height = 21
        DG_TV_CH.Size = New System.Drawing.Size(663, 158)
        '
        'Use
        '
        Use.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Use.FalseValue = "0"
        Use.HeaderText = "Use"
        Use.TrueValue = "1"
        '
        'Guard_Band_L
        '
        Guard_Band_L.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Guard_Band_L.DisplayStyleForCurrentCellOnly = True
        Guard_Band_L.HeaderText = "Guard band(Lower)"
        '
        'Guard_Band_U
        '
        Guard_Band_U.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Guard_Band_U.DisplayStyleForCurrentCellOnly = True
        Guard_Band_U.HeaderText = "Guard band(Upper)"
        '
        'StartFreq
        '
        StartFreq.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        StartFreq.HeaderText = "Start Frequency[MHz]"
        StartFreq.ReadOnly = True
        StartFreq.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'EndFreq
        '
        EndFreq.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        EndFreq.HeaderText = "End Frequency[MHz]"
        EndFreq.ReadOnly = True
        EndFreq.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Cmb_GP_Index
        '
        Cmb_GP_Index.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Cmb_GP_Index.Location = New System.Drawing.Point(507, 283)
        Cmb_GP_Index.Name = "Cmb_GP_Index"
        Cmb_GP_Index.Size = New System.Drawing.Size(91, 23)
        '
        'Btn_Setting
        '
        Btn_Setting.Location = New System.Drawing.Point(604, 283)
        Btn_Setting.Name = "Btn_Setting"
        Btn_Setting.Size = New System.Drawing.Size(84, 23)
        Btn_Setting.Text = "Setting"
        Btn_Setting.UseVisualStyleBackColor = True
        '
        'DG_Band
        '
        DG_Band.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DG_Band.Location = New System.Drawing.Point(48, 337)
        DG_Band.MultiSelect = False
        DG_Band.Name = "DG_Band"
        DG_Band.RowTemplate.Height = 21
        DG_Band.Size = New System.Drawing.Size(622, 63)
        '
        'Cmb_CH_Num
        '
        Cmb_CH_Num.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Cmb_CH_Num.Location = New System.Drawing.Point(596, 411)
        Cmb_CH_Num.Name = "Cmb_CH_Num"
        Cmb_CH_Num.Size = New System.Drawing.Size(91, 23)
        '
        'DG_CG
        '
        DG_CG.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DG_CG.Location = New System.Drawing.Point(48, 439)
        DG_CG.MultiSelect = False
        DG_CG.Name = "DG_CG"
        DG_CG.RowTemplate.Height = 21
        DG_CG.Size = New System.Drawing.Size(639, 169)
        '
        'page
        '
        page.Controls.AddRange(New System.Windows.Forms.Control() {Txt_Custom_Name, Txt_Model, Cmb_Custom_Type, DG_TV_CH, Cmb_GP_Index, Btn_Setting, DG_Band, Cmb_CH_Num, DG_CG})
        page.UseVisualStyleBackColor = True

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Btn_Close As System.Windows.Forms.Button
    Friend WithEvents Btn_SaveAs As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
End Class
