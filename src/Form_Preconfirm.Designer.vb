<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Preconfirm
    Inherits System.Windows.Forms.Form

    'Form는 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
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
        Me.Lbl_Preconfirm = New System.Windows.Forms.Label()
        Me.DGV_Preconfirm = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Btn_Yes = New System.Windows.Forms.Button()
        Me.Btn_No = New System.Windows.Forms.Button()
        CType(Me.DGV_Preconfirm, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Lbl_Preconfirm
        '
        Me.Lbl_Preconfirm.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Lbl_Preconfirm.Location = New System.Drawing.Point(12, 9)
        Me.Lbl_Preconfirm.Name = "Lbl_Preconfirm"
        Me.Lbl_Preconfirm.Size = New System.Drawing.Size(367, 52)
        Me.Lbl_Preconfirm.TabIndex = 3
        Me.Lbl_Preconfirm.Text = "Label1"
        '
        'DGV_Preconfirm
        '
        Me.DGV_Preconfirm.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Preconfirm.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2})
        Me.DGV_Preconfirm.Location = New System.Drawing.Point(15, 75)
        Me.DGV_Preconfirm.Name = "DGV_Preconfirm"
        Me.DGV_Preconfirm.RowTemplate.Height = 21
        Me.DGV_Preconfirm.Size = New System.Drawing.Size(364, 169)
        Me.DGV_Preconfirm.TabIndex = 2
        '
        'Column1
        '
        Me.Column1.HeaderText = "Model"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 150
        '
        'Column2
        '
        Me.Column2.HeaderText = "Maximum group"
        Me.Column2.Name = "Column2"
        Me.Column2.Width = 150
        '
        'Btn_Yes
        '
        Me.Btn_Yes.Location = New System.Drawing.Point(123, 250)
        Me.Btn_Yes.Name = "Btn_Yes"
        Me.Btn_Yes.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Yes.TabIndex = 4
        Me.Btn_Yes.Text = "Yes"
        Me.Btn_Yes.UseVisualStyleBackColor = True
        '
        'Btn_No
        '
        Me.Btn_No.Location = New System.Drawing.Point(204, 250)
        Me.Btn_No.Name = "Btn_No"
        Me.Btn_No.Size = New System.Drawing.Size(75, 23)
        Me.Btn_No.TabIndex = 5
        Me.Btn_No.Text = "No"
        Me.Btn_No.UseVisualStyleBackColor = True
        '
        'Form_Preconfirm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(397, 283)
        Me.Controls.Add(Me.Btn_No)
        Me.Controls.Add(Me.Btn_Yes)
        Me.Controls.Add(Me.Lbl_Preconfirm)
        Me.Controls.Add(Me.DGV_Preconfirm)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Preconfirm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MELMELOR Custom Setting Tool"
        CType(Me.DGV_Preconfirm, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Lbl_Preconfirm As System.Windows.Forms.Label
    Friend WithEvents DGV_Preconfirm As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Btn_Yes As System.Windows.Forms.Button
    Friend WithEvents Btn_No As System.Windows.Forms.Button
End Class
