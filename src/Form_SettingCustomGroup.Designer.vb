<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_SettingCustomGroup
    Inherits System.Windows.Forms.Form

    'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.Label1 = New System.Windows.Forms.Label
        Me.Radio5 = New System.Windows.Forms.RadioButton
        Me.Radio4 = New System.Windows.Forms.RadioButton
        Me.Radio3 = New System.Windows.Forms.RadioButton
        Me.Radio2 = New System.Windows.Forms.RadioButton
        Me.Radio1 = New System.Windows.Forms.RadioButton
        Me.DGV_Preset = New System.Windows.Forms.DataGridView
        Me.Cmb_GP = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.DGV_Custom = New System.Windows.Forms.DataGridView
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Btn_AddAll = New System.Windows.Forms.Button
        Me.Btn_Add = New System.Windows.Forms.Button
        Me.Btn_Remove = New System.Windows.Forms.Button
        Me.Btn_RemoveAll = New System.Windows.Forms.Button
        Me.Btn_Cancel = New System.Windows.Forms.Button
        Me.Btn_OK = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.GP_CH = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CH = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.DGV_Preset, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_Custom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Label1.Location = New System.Drawing.Point(13, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(410, 15)
        Me.Label1.TabIndex = 90
        Me.Label1.Text = "Please register to ""Custom GP Channel List"" the channel you want to use."
        '
        'Radio5
        '
        Me.Radio5.AutoSize = True
        Me.Radio5.Location = New System.Drawing.Point(417, 8)
        Me.Radio5.Name = "Radio5"
        Me.Radio5.Size = New System.Drawing.Size(69, 19)
        Me.Radio5.TabIndex = 4
        Me.Radio5.TabStop = True
        Me.Radio5.Text = "B BAND"
        Me.Radio5.UseVisualStyleBackColor = True
        '
        'Radio4
        '
        Me.Radio4.AutoSize = True
        Me.Radio4.Location = New System.Drawing.Point(317, 8)
        Me.Radio4.Name = "Radio4"
        Me.Radio4.Size = New System.Drawing.Size(78, 19)
        Me.Radio4.TabIndex = 3
        Me.Radio4.TabStop = True
        Me.Radio4.Text = "FPU-4CH"
        Me.Radio4.UseVisualStyleBackColor = True
        '
        'Radio3
        '
        Me.Radio3.AutoSize = True
        Me.Radio3.Location = New System.Drawing.Point(217, 8)
        Me.Radio3.Name = "Radio3"
        Me.Radio3.Size = New System.Drawing.Size(78, 19)
        Me.Radio3.TabIndex = 2
        Me.Radio3.TabStop = True
        Me.Radio3.Text = "FPU-3CH"
        Me.Radio3.UseVisualStyleBackColor = True
        '
        'Radio2
        '
        Me.Radio2.AutoSize = True
        Me.Radio2.Location = New System.Drawing.Point(117, 8)
        Me.Radio2.Name = "Radio2"
        Me.Radio2.Size = New System.Drawing.Size(78, 19)
        Me.Radio2.TabIndex = 1
        Me.Radio2.TabStop = True
        Me.Radio2.Text = "FPU-2CH"
        Me.Radio2.UseVisualStyleBackColor = True
        '
        'Radio1
        '
        Me.Radio1.AutoSize = True
        Me.Radio1.Location = New System.Drawing.Point(17, 8)
        Me.Radio1.Name = "Radio1"
        Me.Radio1.Size = New System.Drawing.Size(78, 19)
        Me.Radio1.TabIndex = 0
        Me.Radio1.TabStop = True
        Me.Radio1.Text = "FPU-1CH"
        Me.Radio1.UseVisualStyleBackColor = True
        '
        'DGV_Preset
        '
        Me.DGV_Preset.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Preset.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CH})
        Me.DGV_Preset.Location = New System.Drawing.Point(330, 166)
        Me.DGV_Preset.MultiSelect = False
        Me.DGV_Preset.Name = "DGV_Preset"
        Me.DGV_Preset.RowHeadersVisible = False
        Me.DGV_Preset.RowTemplate.Height = 21
        Me.DGV_Preset.Size = New System.Drawing.Size(200, 282)
        Me.DGV_Preset.TabIndex = 116
        '
        'Cmb_GP
        '
        Me.Cmb_GP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_GP.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Cmb_GP.FormattingEnabled = True
        Me.Cmb_GP.Location = New System.Drawing.Point(409, 137)
        Me.Cmb_GP.Name = "Cmb_GP"
        Me.Cmb_GP.Size = New System.Drawing.Size(121, 23)
        Me.Cmb_GP.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Label5.Location = New System.Drawing.Point(327, 140)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 15)
        Me.Label5.TabIndex = 114
        Me.Label5.Text = "Group"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Label4.Location = New System.Drawing.Point(328, 118)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(129, 15)
        Me.Label4.TabIndex = 113
        Me.Label4.Text = "Preset GP channel list"
        '
        'DGV_Custom
        '
        Me.DGV_Custom.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Custom.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.GP_CH})
        Me.DGV_Custom.Location = New System.Drawing.Point(29, 140)
        Me.DGV_Custom.MultiSelect = False
        Me.DGV_Custom.Name = "DGV_Custom"
        Me.DGV_Custom.RowTemplate.Height = 21
        Me.DGV_Custom.Size = New System.Drawing.Size(190, 308)
        Me.DGV_Custom.TabIndex = 112
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Label3.Location = New System.Drawing.Point(26, 118)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(137, 15)
        Me.Label3.TabIndex = 111
        Me.Label3.Text = "Custom GP channel list"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Label2.Location = New System.Drawing.Point(26, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(36, 15)
        Me.Label2.TabIndex = 110
        Me.Label2.Text = "Band"
        '
        'Btn_AddAll
        '
        Me.Btn_AddAll.Location = New System.Drawing.Point(232, 241)
        Me.Btn_AddAll.Name = "Btn_AddAll"
        Me.Btn_AddAll.Size = New System.Drawing.Size(87, 23)
        Me.Btn_AddAll.TabIndex = 6
        Me.Btn_AddAll.Text = "Add all"
        Me.Btn_AddAll.UseVisualStyleBackColor = True
        '
        'Btn_Add
        '
        Me.Btn_Add.Location = New System.Drawing.Point(232, 270)
        Me.Btn_Add.Name = "Btn_Add"
        Me.Btn_Add.Size = New System.Drawing.Size(87, 23)
        Me.Btn_Add.TabIndex = 7
        Me.Btn_Add.Text = "<-"
        Me.Btn_Add.UseVisualStyleBackColor = True
        '
        'Btn_Remove
        '
        Me.Btn_Remove.Location = New System.Drawing.Point(232, 299)
        Me.Btn_Remove.Name = "Btn_Remove"
        Me.Btn_Remove.Size = New System.Drawing.Size(87, 23)
        Me.Btn_Remove.TabIndex = 8
        Me.Btn_Remove.Text = "->"
        Me.Btn_Remove.UseVisualStyleBackColor = True
        '
        'Btn_RemoveAll
        '
        Me.Btn_RemoveAll.Location = New System.Drawing.Point(232, 328)
        Me.Btn_RemoveAll.Name = "Btn_RemoveAll"
        Me.Btn_RemoveAll.Size = New System.Drawing.Size(87, 23)
        Me.Btn_RemoveAll.TabIndex = 9
        Me.Btn_RemoveAll.Text = "Remove all"
        Me.Btn_RemoveAll.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(469, 470)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Cancel.TabIndex = 11
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Location = New System.Drawing.Point(388, 470)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(75, 23)
        Me.Btn_OK.TabIndex = 10
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Radio1)
        Me.Panel1.Controls.Add(Me.Radio2)
        Me.Panel1.Controls.Add(Me.Radio3)
        Me.Panel1.Controls.Add(Me.Radio4)
        Me.Panel1.Controls.Add(Me.Radio5)
        Me.Panel1.Location = New System.Drawing.Point(29, 70)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(495, 35)
        Me.Panel1.TabIndex = 117
        '
        'GP_CH
        '
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.GP_CH.DefaultCellStyle = DataGridViewCellStyle3
        Me.GP_CH.HeaderText = "Frequency"
        Me.GP_CH.Name = "GP_CH"
        Me.GP_CH.ReadOnly = True
        Me.GP_CH.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GP_CH.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.GP_CH.Width = 92
        '
        'CH
        '
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.CH.DefaultCellStyle = DataGridViewCellStyle1
        Me.CH.HeaderText = "GP/CH[Frequency]"
        Me.CH.Name = "CH"
        Me.CH.ReadOnly = True
        Me.CH.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CH.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CH.Width = 179
        '
        'Form_SettingCustomGroup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(557, 501)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_RemoveAll)
        Me.Controls.Add(Me.Btn_Remove)
        Me.Controls.Add(Me.Btn_Add)
        Me.Controls.Add(Me.Btn_AddAll)
        Me.Controls.Add(Me.DGV_Preset)
        Me.Controls.Add(Me.Cmb_GP)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.DGV_Custom)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_SettingCustomGroup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Setting Custom Group"
        CType(Me.DGV_Preset, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_Custom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Radio5 As System.Windows.Forms.RadioButton
    Friend WithEvents Radio4 As System.Windows.Forms.RadioButton
    Friend WithEvents Radio3 As System.Windows.Forms.RadioButton
    Friend WithEvents Radio2 As System.Windows.Forms.RadioButton
    Friend WithEvents Radio1 As System.Windows.Forms.RadioButton
    Friend WithEvents DGV_Preset As System.Windows.Forms.DataGridView
    Friend WithEvents Cmb_GP As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents DGV_Custom As System.Windows.Forms.DataGridView
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Btn_AddAll As System.Windows.Forms.Button
    Friend WithEvents Btn_Add As System.Windows.Forms.Button
    Friend WithEvents Btn_Remove As System.Windows.Forms.Button
    Friend WithEvents Btn_RemoveAll As System.Windows.Forms.Button
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Btn_OK As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GP_CH As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CH As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
