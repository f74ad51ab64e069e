<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_CustomSetting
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
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DG_Band = New System.Windows.Forms.DataGridView()
        Me.Band1 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Band2 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Band3 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Band4 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Band5 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Band6 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Lbl_UseTV = New System.Windows.Forms.Label()
        Me.DG_TV_CH = New System.Windows.Forms.DataGridView()
        Me.Use = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Guard_Band_L = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Guard_Band_U = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.StartFreq = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EndFreq = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Cmb_Custom_Type = New System.Windows.Forms.ComboBox()
        Me.Lbl_CustomType = New System.Windows.Forms.Label()
        Me.Txt_Custom_Name = New System.Windows.Forms.TextBox()
        Me.Lbl_CustomName = New System.Windows.Forms.Label()
        Me.DG_CG = New System.Windows.Forms.DataGridView()
        Me.Custom_GP_01 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Custom_GP_02 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Custom_GP_03 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Custom_GP_04 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Custom_GP_05 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Custom_GP_06 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Cmb_GP_Index = New System.Windows.Forms.ComboBox()
        Me.Lbl_CustomGP = New System.Windows.Forms.Label()
        Me.Lbl_AllCustomGP = New System.Windows.Forms.Label()
        Me.Txt_Model = New System.Windows.Forms.TextBox()
        Me.Lbl_Model = New System.Windows.Forms.Label()
        Me.Btn_Setting = New System.Windows.Forms.Button()
        Me.Btn_Close = New System.Windows.Forms.Button()
        Me.Btn_SaveAs = New System.Windows.Forms.Button()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Cmb_CH_Num = New System.Windows.Forms.ComboBox()
        CType(Me.DG_Band, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DG_TV_CH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DG_CG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Label8.Location = New System.Drawing.Point(45, 413)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(45, 15)
        Me.Label8.TabIndex = 184
        Me.Label8.Text = "GP/CH"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Label1.Location = New System.Drawing.Point(45, 317)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(36, 15)
        Me.Label1.TabIndex = 183
        Me.Label1.Text = "Band"
        '
        'DG_Band
        '
        Me.DG_Band.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DG_Band.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Band1, Me.Band2, Me.Band3, Me.Band4, Me.Band5, Me.Band6})
        Me.DG_Band.Location = New System.Drawing.Point(48, 337)
        Me.DG_Band.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.DG_Band.MultiSelect = False
        Me.DG_Band.Name = "DG_Band"
        Me.DG_Band.RowTemplate.Height = 21
        Me.DG_Band.Size = New System.Drawing.Size(622, 63)
        Me.DG_Band.TabIndex = 182
        '
        'Band1
        '
        Me.Band1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Band1.DisplayStyleForCurrentCellOnly = True
        Me.Band1.HeaderText = "C01"
        Me.Band1.Items.AddRange(New Object() {"ABCDE", "12345"})
        Me.Band1.Name = "Band1"
        Me.Band1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Band1.Width = 90
        '
        'Band2
        '
        Me.Band2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Band2.DisplayStyleForCurrentCellOnly = True
        Me.Band2.HeaderText = "C02"
        Me.Band2.Items.AddRange(New Object() {"ABCDE", "12345"})
        Me.Band2.Name = "Band2"
        Me.Band2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Band2.Width = 90
        '
        'Band3
        '
        Me.Band3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Band3.DisplayStyleForCurrentCellOnly = True
        Me.Band3.HeaderText = "C03"
        Me.Band3.Items.AddRange(New Object() {"ABCDE", "12345"})
        Me.Band3.Name = "Band3"
        Me.Band3.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Band3.Width = 90
        '
        'Band4
        '
        Me.Band4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Band4.DisplayStyleForCurrentCellOnly = True
        Me.Band4.HeaderText = "C04"
        Me.Band4.Items.AddRange(New Object() {"ABCDE", "12345"})
        Me.Band4.Name = "Band4"
        Me.Band4.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Band4.Width = 90
        '
        'Band5
        '
        Me.Band5.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Band5.DisplayStyleForCurrentCellOnly = True
        Me.Band5.HeaderText = "C05"
        Me.Band5.Items.AddRange(New Object() {"ABCDE", "12345"})
        Me.Band5.Name = "Band5"
        Me.Band5.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Band5.Width = 90
        '
        'Band6
        '
        Me.Band6.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Band6.DisplayStyleForCurrentCellOnly = True
        Me.Band6.HeaderText = "C06"
        Me.Band6.Items.AddRange(New Object() {"ABCDE", "12345"})
        Me.Band6.Name = "Band6"
        Me.Band6.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Band6.Width = 90
        '
        'Lbl_UseTV
        '
        Me.Lbl_UseTV.AutoSize = True
        Me.Lbl_UseTV.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Lbl_UseTV.Location = New System.Drawing.Point(22, 93)
        Me.Lbl_UseTV.Name = "Lbl_UseTV"
        Me.Lbl_UseTV.Size = New System.Drawing.Size(176, 15)
        Me.Lbl_UseTV.TabIndex = 181
        Me.Lbl_UseTV.Text = "Setting the use frequency band"
        '
        'DG_TV_CH
        '
        Me.DG_TV_CH.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DG_TV_CH.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Use, Me.Guard_Band_L, Me.Guard_Band_U, Me.StartFreq, Me.EndFreq})
        Me.DG_TV_CH.Location = New System.Drawing.Point(25, 113)
        Me.DG_TV_CH.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.DG_TV_CH.MultiSelect = False
        Me.DG_TV_CH.Name = "DG_TV_CH"
        Me.DG_TV_CH.RowTemplate.Height = 21
        Me.DG_TV_CH.Size = New System.Drawing.Size(663, 158)
        Me.DG_TV_CH.TabIndex = 180
        '
        'Use
        '
        Me.Use.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.Use.FalseValue = "0"
        Me.Use.HeaderText = "Use"
        Me.Use.Name = "Use"
        Me.Use.TrueValue = "1"
        Me.Use.Width = 36
        '
        'Guard_Band_L
        '
        Me.Guard_Band_L.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.Guard_Band_L.DisplayStyleForCurrentCellOnly = True
        Me.Guard_Band_L.HeaderText = "Guard band(Lower)"
        Me.Guard_Band_L.Name = "Guard_Band_L"
        Me.Guard_Band_L.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Guard_Band_L.Width = 108
        '
        'Guard_Band_U
        '
        Me.Guard_Band_U.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.Guard_Band_U.DisplayStyleForCurrentCellOnly = True
        Me.Guard_Band_U.HeaderText = "Guard band(Upper)"
        Me.Guard_Band_U.Name = "Guard_Band_U"
        Me.Guard_Band_U.Width = 108
        '
        'StartFreq
        '
        Me.StartFreq.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.StartFreq.HeaderText = "Start Frequency[MHz]"
        Me.StartFreq.Name = "StartFreq"
        Me.StartFreq.ReadOnly = True
        Me.StartFreq.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.StartFreq.Width = 114
        '
        'EndFreq
        '
        Me.EndFreq.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.EndFreq.HeaderText = "End Frequency[MHz]"
        Me.EndFreq.Name = "EndFreq"
        Me.EndFreq.ReadOnly = True
        Me.EndFreq.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.EndFreq.Width = 112
        '
        'Cmb_Custom_Type
        '
        Me.Cmb_Custom_Type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_Custom_Type.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Cmb_Custom_Type.FormattingEnabled = True
        Me.Cmb_Custom_Type.Items.AddRange(New Object() {"Custom GP with preset GP", "Custom GP only"})
        Me.Cmb_Custom_Type.Location = New System.Drawing.Point(507, 63)
        Me.Cmb_Custom_Type.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Cmb_Custom_Type.Name = "Cmb_Custom_Type"
        Me.Cmb_Custom_Type.Size = New System.Drawing.Size(181, 23)
        Me.Cmb_Custom_Type.TabIndex = 1
        '
        'Lbl_CustomType
        '
        Me.Lbl_CustomType.AutoSize = True
        Me.Lbl_CustomType.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Lbl_CustomType.Location = New System.Drawing.Point(413, 66)
        Me.Lbl_CustomType.Name = "Lbl_CustomType"
        Me.Lbl_CustomType.Size = New System.Drawing.Size(76, 15)
        Me.Lbl_CustomType.TabIndex = 178
        Me.Lbl_CustomType.Text = "Custom type"
        '
        'Txt_Custom_Name
        '
        Me.Txt_Custom_Name.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_Custom_Name.Location = New System.Drawing.Point(123, 22)
        Me.Txt_Custom_Name.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Txt_Custom_Name.MaxLength = 8
        Me.Txt_Custom_Name.Name = "Txt_Custom_Name"
        Me.Txt_Custom_Name.ShortcutsEnabled = False
        Me.Txt_Custom_Name.Size = New System.Drawing.Size(173, 21)
        Me.Txt_Custom_Name.TabIndex = 0
        '
        'Lbl_CustomName
        '
        Me.Lbl_CustomName.AutoSize = True
        Me.Lbl_CustomName.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Lbl_CustomName.Location = New System.Drawing.Point(22, 25)
        Me.Lbl_CustomName.Name = "Lbl_CustomName"
        Me.Lbl_CustomName.Size = New System.Drawing.Size(86, 15)
        Me.Lbl_CustomName.TabIndex = 176
        Me.Lbl_CustomName.Text = "Custom name"
        '
        'DG_CG
        '
        Me.DG_CG.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DG_CG.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Custom_GP_01, Me.Custom_GP_02, Me.Custom_GP_03, Me.Custom_GP_04, Me.Custom_GP_05, Me.Custom_GP_06})
        Me.DG_CG.Location = New System.Drawing.Point(48, 439)
        Me.DG_CG.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.DG_CG.MultiSelect = False
        Me.DG_CG.Name = "DG_CG"
        Me.DG_CG.RowTemplate.Height = 21
        Me.DG_CG.Size = New System.Drawing.Size(639, 169)
        Me.DG_CG.TabIndex = 175
        '
        'Custom_GP_01
        '
        Me.Custom_GP_01.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Custom_GP_01.DisplayStyleForCurrentCellOnly = True
        Me.Custom_GP_01.HeaderText = "C01"
        Me.Custom_GP_01.Name = "Custom_GP_01"
        Me.Custom_GP_01.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Custom_GP_01.Width = 90
        '
        'Custom_GP_02
        '
        Me.Custom_GP_02.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Custom_GP_02.DisplayStyleForCurrentCellOnly = True
        Me.Custom_GP_02.HeaderText = "C02"
        Me.Custom_GP_02.Name = "Custom_GP_02"
        Me.Custom_GP_02.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Custom_GP_02.Width = 90
        '
        'Custom_GP_03
        '
        Me.Custom_GP_03.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Custom_GP_03.DisplayStyleForCurrentCellOnly = True
        Me.Custom_GP_03.HeaderText = "C03"
        Me.Custom_GP_03.Name = "Custom_GP_03"
        Me.Custom_GP_03.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Custom_GP_03.Width = 90
        '
        'Custom_GP_04
        '
        Me.Custom_GP_04.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Custom_GP_04.DisplayStyleForCurrentCellOnly = True
        Me.Custom_GP_04.HeaderText = "C04"
        Me.Custom_GP_04.Name = "Custom_GP_04"
        Me.Custom_GP_04.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Custom_GP_04.Width = 90
        '
        'Custom_GP_05
        '
        Me.Custom_GP_05.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Custom_GP_05.DisplayStyleForCurrentCellOnly = True
        Me.Custom_GP_05.HeaderText = "C05"
        Me.Custom_GP_05.Name = "Custom_GP_05"
        Me.Custom_GP_05.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Custom_GP_05.Width = 90
        '
        'Custom_GP_06
        '
        Me.Custom_GP_06.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Custom_GP_06.DisplayStyleForCurrentCellOnly = True
        Me.Custom_GP_06.HeaderText = "C06"
        Me.Custom_GP_06.Name = "Custom_GP_06"
        Me.Custom_GP_06.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Custom_GP_06.Width = 90
        '
        'Cmb_GP_Index
        '
        Me.Cmb_GP_Index.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_GP_Index.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Cmb_GP_Index.FormattingEnabled = True
        Me.Cmb_GP_Index.Items.AddRange(New Object() {"01", "02", "03", "04", "05", "06"})
        Me.Cmb_GP_Index.Location = New System.Drawing.Point(507, 283)
        Me.Cmb_GP_Index.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Cmb_GP_Index.Name = "Cmb_GP_Index"
        Me.Cmb_GP_Index.Size = New System.Drawing.Size(91, 23)
        Me.Cmb_GP_Index.TabIndex = 2
        '
        'Lbl_CustomGP
        '
        Me.Lbl_CustomGP.AutoSize = True
        Me.Lbl_CustomGP.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Lbl_CustomGP.Location = New System.Drawing.Point(413, 286)
        Me.Lbl_CustomGP.Name = "Lbl_CustomGP"
        Me.Lbl_CustomGP.Size = New System.Drawing.Size(86, 15)
        Me.Lbl_CustomGP.TabIndex = 173
        Me.Lbl_CustomGP.Text = "Custom group"
        '
        'Lbl_AllCustomGP
        '
        Me.Lbl_AllCustomGP.AutoSize = True
        Me.Lbl_AllCustomGP.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Lbl_AllCustomGP.Location = New System.Drawing.Point(22, 286)
        Me.Lbl_AllCustomGP.Name = "Lbl_AllCustomGP"
        Me.Lbl_AllCustomGP.Size = New System.Drawing.Size(99, 15)
        Me.Lbl_AllCustomGP.TabIndex = 172
        Me.Lbl_AllCustomGP.Text = "All custom group"
        '
        'Txt_Model
        '
        Me.Txt_Model.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Txt_Model.Location = New System.Drawing.Point(123, 63)
        Me.Txt_Model.Name = "Txt_Model"
        Me.Txt_Model.ReadOnly = True
        Me.Txt_Model.Size = New System.Drawing.Size(173, 21)
        Me.Txt_Model.TabIndex = 171
        Me.Txt_Model.TabStop = False
        '
        'Lbl_Model
        '
        Me.Lbl_Model.AutoSize = True
        Me.Lbl_Model.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Lbl_Model.Location = New System.Drawing.Point(22, 66)
        Me.Lbl_Model.Name = "Lbl_Model"
        Me.Lbl_Model.Size = New System.Drawing.Size(40, 15)
        Me.Lbl_Model.TabIndex = 170
        Me.Lbl_Model.Text = "Model"
        '
        'Btn_Setting
        '
        Me.Btn_Setting.Location = New System.Drawing.Point(604, 283)
        Me.Btn_Setting.Name = "Btn_Setting"
        Me.Btn_Setting.Size = New System.Drawing.Size(84, 23)
        Me.Btn_Setting.TabIndex = 3
        Me.Btn_Setting.Text = "Setting"
        Me.Btn_Setting.UseVisualStyleBackColor = True
        '
        'Btn_Close
        '
        Me.Btn_Close.Location = New System.Drawing.Point(623, 627)
        Me.Btn_Close.Name = "Btn_Close"
        Me.Btn_Close.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Close.TabIndex = 5
        Me.Btn_Close.Text = "Close"
        Me.Btn_Close.UseVisualStyleBackColor = True
        '
        'Btn_SaveAs
        '
        Me.Btn_SaveAs.Location = New System.Drawing.Point(542, 627)
        Me.Btn_SaveAs.Name = "Btn_SaveAs"
        Me.Btn_SaveAs.Size = New System.Drawing.Size(75, 23)
        Me.Btn_SaveAs.TabIndex = 4
        Me.Btn_SaveAs.Text = "Save as"
        Me.Btn_SaveAs.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Label2.Location = New System.Drawing.Point(492, 414)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(98, 15)
        Me.Label2.TabIndex = 185
        Me.Label2.Text = "Custom channel"
        '
        'Cmb_CH_Num
        '
        Me.Cmb_CH_Num.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_CH_Num.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Cmb_CH_Num.FormattingEnabled = True
        Me.Cmb_CH_Num.Items.AddRange(New Object() {"01", "02", "03", "04", "05", "06"})
        Me.Cmb_CH_Num.Location = New System.Drawing.Point(596, 411)
        Me.Cmb_CH_Num.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Cmb_CH_Num.Name = "Cmb_CH_Num"
        Me.Cmb_CH_Num.Size = New System.Drawing.Size(91, 23)
        Me.Cmb_CH_Num.TabIndex = 186
        '
        'Form_CustomSetting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(707, 662)
        Me.Controls.Add(Me.Cmb_CH_Num)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Btn_SaveAs)
        Me.Controls.Add(Me.Btn_Close)
        Me.Controls.Add(Me.Btn_Setting)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DG_Band)
        Me.Controls.Add(Me.Lbl_UseTV)
        Me.Controls.Add(Me.DG_TV_CH)
        Me.Controls.Add(Me.Cmb_Custom_Type)
        Me.Controls.Add(Me.Lbl_CustomType)
        Me.Controls.Add(Me.Txt_Custom_Name)
        Me.Controls.Add(Me.Lbl_CustomName)
        Me.Controls.Add(Me.DG_CG)
        Me.Controls.Add(Me.Cmb_GP_Index)
        Me.Controls.Add(Me.Lbl_CustomGP)
        Me.Controls.Add(Me.Lbl_AllCustomGP)
        Me.Controls.Add(Me.Txt_Model)
        Me.Controls.Add(Me.Lbl_Model)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_CustomSetting"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form_CustomSetting"
        CType(Me.DG_Band, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DG_TV_CH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DG_CG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DG_Band As System.Windows.Forms.DataGridView
    Friend WithEvents Lbl_UseTV As System.Windows.Forms.Label
    Friend WithEvents DG_TV_CH As System.Windows.Forms.DataGridView
    Friend WithEvents Cmb_Custom_Type As System.Windows.Forms.ComboBox
    Friend WithEvents Lbl_CustomType As System.Windows.Forms.Label
    Friend WithEvents Txt_Custom_Name As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_CustomName As System.Windows.Forms.Label
    Friend WithEvents DG_CG As System.Windows.Forms.DataGridView
    Friend WithEvents Cmb_GP_Index As System.Windows.Forms.ComboBox
    Friend WithEvents Lbl_CustomGP As System.Windows.Forms.Label
    Friend WithEvents Lbl_AllCustomGP As System.Windows.Forms.Label
    Friend WithEvents Txt_Model As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_Model As System.Windows.Forms.Label
    Friend WithEvents Btn_Setting As System.Windows.Forms.Button
    Friend WithEvents Btn_Close As System.Windows.Forms.Button
    Friend WithEvents Btn_SaveAs As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Use As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Guard_Band_L As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Guard_Band_U As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents StartFreq As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents EndFreq As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Custom_GP_01 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Custom_GP_02 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Custom_GP_03 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Custom_GP_04 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Custom_GP_05 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Custom_GP_06 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Band1 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Band2 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Band3 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Band4 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Band5 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Band6 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Cmb_CH_Num As System.Windows.Forms.ComboBox
End Class
