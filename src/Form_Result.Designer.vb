<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Result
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
        Me.DGV_Result1 = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DGV_Result2 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.DGV_Result3 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.DGV_Result4 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DGV_Result1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_Result2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_Result3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_Result4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DGV_Result1
        '
        Me.DGV_Result1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Result1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1})
        Me.DGV_Result1.Location = New System.Drawing.Point(19, 69)
        Me.DGV_Result1.Name = "DGV_Result1"
        Me.DGV_Result1.RowTemplate.Height = 21
        Me.DGV_Result1.Size = New System.Drawing.Size(364, 81)
        Me.DGV_Result1.TabIndex = 0
        '
        'Column1
        '
        Me.Column1.HeaderText = "Model"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 300
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Label1.Location = New System.Drawing.Point(16, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(367, 52)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Label1"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Label2.Location = New System.Drawing.Point(16, 168)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(367, 52)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Label2"
        '
        'DGV_Result2
        '
        Me.DGV_Result2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Result2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1})
        Me.DGV_Result2.Location = New System.Drawing.Point(19, 223)
        Me.DGV_Result2.Name = "DGV_Result2"
        Me.DGV_Result2.RowTemplate.Height = 21
        Me.DGV_Result2.Size = New System.Drawing.Size(364, 81)
        Me.DGV_Result2.TabIndex = 3
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Model"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 300
        '
        'Btn_OK
        '
        Me.Btn_OK.Location = New System.Drawing.Point(163, 636)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(75, 23)
        Me.Btn_OK.TabIndex = 4
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'DGV_Result3
        '
        Me.DGV_Result3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Result3.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn2})
        Me.DGV_Result3.Location = New System.Drawing.Point(19, 381)
        Me.DGV_Result3.Name = "DGV_Result3"
        Me.DGV_Result3.RowTemplate.Height = 21
        Me.DGV_Result3.Size = New System.Drawing.Size(364, 81)
        Me.DGV_Result3.TabIndex = 6
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Model"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 300
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Label3.Location = New System.Drawing.Point(16, 326)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(367, 52)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Label3"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Label4.Location = New System.Drawing.Point(16, 485)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(367, 52)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Label4"
        '
        'DGV_Result4
        '
        Me.DGV_Result4.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Result4.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn3})
        Me.DGV_Result4.Location = New System.Drawing.Point(19, 540)
        Me.DGV_Result4.Name = "DGV_Result4"
        Me.DGV_Result4.RowTemplate.Height = 21
        Me.DGV_Result4.Size = New System.Drawing.Size(364, 81)
        Me.DGV_Result4.TabIndex = 8
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Model"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Width = 300
        '
        'Form_Result
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(401, 671)
        Me.Controls.Add(Me.DGV_Result4)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.DGV_Result3)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.DGV_Result2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DGV_Result1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Result"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form_Result"
        CType(Me.DGV_Result1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_Result2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_Result3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_Result4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DGV_Result1 As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DGV_Result2 As System.Windows.Forms.DataGridView
    Friend WithEvents Btn_OK As System.Windows.Forms.Button
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGV_Result3 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents DGV_Result4 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
