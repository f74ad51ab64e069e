Option Strict On
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Top
    Inherits System.Windows.Forms.Form

    'Form は dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Top))
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PropertyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.OptionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RegionSettingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.VersionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GUIVersionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Btn_Search = New System.Windows.Forms.Button
        Me.Btn_Add = New System.Windows.Forms.Button
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.Lbl_Dest5 = New System.Windows.Forms.Label
        Me.Txt_FileName5 = New System.Windows.Forms.TextBox
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Lbl_Dest4 = New System.Windows.Forms.Label
        Me.Txt_FileName4 = New System.Windows.Forms.TextBox
        Me.Lbl_Dest3 = New System.Windows.Forms.Label
        Me.Txt_FileName3 = New System.Windows.Forms.TextBox
        Me.Lbl_Dest2 = New System.Windows.Forms.Label
        Me.Txt_FileName2 = New System.Windows.Forms.TextBox
        Me.Lbl_Dest1 = New System.Windows.Forms.Label
        Me.Txt_FileName1 = New System.Windows.Forms.TextBox
        Me.Btn_Read1 = New System.Windows.Forms.Button
        Me.Btn_Read2 = New System.Windows.Forms.Button
        Me.Btn_Read3 = New System.Windows.Forms.Button
        Me.Btn_Read4 = New System.Windows.Forms.Button
        Me.Btn_Read5 = New System.Windows.Forms.Button
        Me.Btn_Property1 = New System.Windows.Forms.Button
        Me.Btn_Property2 = New System.Windows.Forms.Button
        Me.Btn_Property3 = New System.Windows.Forms.Button
        Me.Btn_Property4 = New System.Windows.Forms.Button
        Me.Btn_Property5 = New System.Windows.Forms.Button
        Me.Btn_New = New System.Windows.Forms.Button
        Me.Btn_Erase = New System.Windows.Forms.Button
        Me.Btn_Write = New System.Windows.Forms.Button
        Me.Btn_Exit = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.TimTimeout = New System.Windows.Forms.Timer(Me.components)
        Me.TimWaitForEthernet = New System.Windows.Forms.Timer(Me.components)
        Me.TimUDPBroadcastSnd = New System.Windows.Forms.Timer(Me.components)
        Me.Tim_USB_PortOpen = New System.Windows.Forms.Timer(Me.components)
        Me.ContextMenuStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PropertyToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(127, 26)
        '
        'PropertyToolStripMenuItem
        '
        Me.PropertyToolStripMenuItem.Name = "PropertyToolStripMenuItem"
        Me.PropertyToolStripMenuItem.Size = New System.Drawing.Size(126, 22)
        Me.PropertyToolStripMenuItem.Text = "Property"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionToolStripMenuItem, Me.VersionToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(690, 26)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'OptionToolStripMenuItem
        '
        Me.OptionToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RegionSettingToolStripMenuItem})
        Me.OptionToolStripMenuItem.Name = "OptionToolStripMenuItem"
        Me.OptionToolStripMenuItem.Size = New System.Drawing.Size(58, 22)
        Me.OptionToolStripMenuItem.Text = "Option"
        '
        'RegionSettingToolStripMenuItem
        '
        Me.RegionSettingToolStripMenuItem.Name = "RegionSettingToolStripMenuItem"
        Me.RegionSettingToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.RegionSettingToolStripMenuItem.Text = "Region setting"
        '
        'VersionToolStripMenuItem
        '
        Me.VersionToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GUIVersionToolStripMenuItem})
        Me.VersionToolStripMenuItem.Name = "VersionToolStripMenuItem"
        Me.VersionToolStripMenuItem.Size = New System.Drawing.Size(62, 22)
        Me.VersionToolStripMenuItem.Text = "Version"
        '
        'GUIVersionToolStripMenuItem
        '
        Me.GUIVersionToolStripMenuItem.Name = "GUIVersionToolStripMenuItem"
        Me.GUIVersionToolStripMenuItem.Size = New System.Drawing.Size(145, 22)
        Me.GUIVersionToolStripMenuItem.Text = "GUI Version"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Label3.Location = New System.Drawing.Point(24, 99)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(233, 86)
        Me.Label3.TabIndex = 111
        Me.Label3.Text = "- If you click ""Search"", you could find the MELMELOR Models that is connected to PC."& Global.Microsoft.VisualBasic.ChrW(13)& Global.Microsoft.VisualBasic.ChrW(10)& "- If you click ""Add"", you could register DWR-R01D/R02D that you could n"& _
            "ot find by clicking ""Search""."
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Label2.Location = New System.Drawing.Point(314, 99)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(358, 86)
        Me.Label2.TabIndex = 110
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(298, 79)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(32, 16)
        Me.Label8.TabIndex = 109
        Me.Label8.Text = "File"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(12, 34)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(499, 30)
        Me.Label9.TabIndex = 108
        Me.Label9.Text = "- If you click ""Write"", you could apply the custom setting to the each of the MELMELOR"& _
            " Models."& Global.Microsoft.VisualBasic.ChrW(13)& Global.Microsoft.VisualBasic.ChrW(10)& "- If you click ""Erase"", you could erase the custom setting that is "& _
            "applied to the MELMELOR Models."
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 79)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(98, 16)
        Me.Label1.TabIndex = 107
        Me.Label1.Text = "Target models"
        '
        'Btn_Search
        '
        Me.Btn_Search.Location = New System.Drawing.Point(27, 188)
        Me.Btn_Search.Name = "Btn_Search"
        Me.Btn_Search.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Search.TabIndex = 0
        Me.Btn_Search.Text = "Search"
        Me.Btn_Search.UseVisualStyleBackColor = True
        '
        'Btn_Add
        '
        Me.Btn_Add.Location = New System.Drawing.Point(108, 188)
        Me.Btn_Add.Name = "Btn_Add"
        Me.Btn_Add.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Add.TabIndex = 1
        Me.Btn_Add.Text = "Add"
        Me.Btn_Add.UseVisualStyleBackColor = True
        '
        'TreeView1
        '
        Me.TreeView1.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeView1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeView1.ItemHeight = 15
        Me.TreeView1.Location = New System.Drawing.Point(27, 218)
        Me.TreeView1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(230, 191)
        Me.TreeView1.TabIndex = 114
        '
        'Lbl_Dest5
        '
        Me.Lbl_Dest5.AutoSize = True
        Me.Lbl_Dest5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Dest5.Location = New System.Drawing.Point(299, 384)
        Me.Lbl_Dest5.Name = "Lbl_Dest5"
        Me.Lbl_Dest5.Size = New System.Drawing.Size(46, 16)
        Me.Lbl_Dest5.TabIndex = 124
        Me.Lbl_Dest5.Text = "J1_2G"
        '
        'Txt_FileName5
        '
        Me.Txt_FileName5.ContextMenuStrip = Me.ContextMenuStrip2
        Me.Txt_FileName5.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_FileName5.Location = New System.Drawing.Point(358, 382)
        Me.Txt_FileName5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Txt_FileName5.Name = "Txt_FileName5"
        Me.Txt_FileName5.ReadOnly = True
        Me.Txt_FileName5.ShortcutsEnabled = False
        Me.Txt_FileName5.Size = New System.Drawing.Size(198, 21)
        Me.Txt_FileName5.TabIndex = 123
        Me.Txt_FileName5.TabStop = False
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeleteToolStripMenuItem})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(113, 26)
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.DeleteToolStripMenuItem.Text = "delete"
        '
        'Lbl_Dest4
        '
        Me.Lbl_Dest4.AutoSize = True
        Me.Lbl_Dest4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Dest4.Location = New System.Drawing.Point(299, 344)
        Me.Lbl_Dest4.Name = "Lbl_Dest4"
        Me.Lbl_Dest4.Size = New System.Drawing.Size(33, 16)
        Me.Lbl_Dest4.TabIndex = 122
        Me.Lbl_Dest4.Text = "JAB"
        '
        'Txt_FileName4
        '
        Me.Txt_FileName4.ContextMenuStrip = Me.ContextMenuStrip2
        Me.Txt_FileName4.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_FileName4.Location = New System.Drawing.Point(358, 342)
        Me.Txt_FileName4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Txt_FileName4.Name = "Txt_FileName4"
        Me.Txt_FileName4.ReadOnly = True
        Me.Txt_FileName4.ShortcutsEnabled = False
        Me.Txt_FileName4.Size = New System.Drawing.Size(198, 21)
        Me.Txt_FileName4.TabIndex = 121
        Me.Txt_FileName4.TabStop = False
        '
        'Lbl_Dest3
        '
        Me.Lbl_Dest3.AutoSize = True
        Me.Lbl_Dest3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Dest3.Location = New System.Drawing.Point(298, 304)
        Me.Lbl_Dest3.Name = "Lbl_Dest3"
        Me.Lbl_Dest3.Size = New System.Drawing.Size(30, 16)
        Me.Lbl_Dest3.TabIndex = 120
        Me.Lbl_Dest3.Text = "WH"
        '
        'Txt_FileName3
        '
        Me.Txt_FileName3.ContextMenuStrip = Me.ContextMenuStrip2
        Me.Txt_FileName3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_FileName3.Location = New System.Drawing.Point(358, 302)
        Me.Txt_FileName3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Txt_FileName3.Name = "Txt_FileName3"
        Me.Txt_FileName3.ReadOnly = True
        Me.Txt_FileName3.ShortcutsEnabled = False
        Me.Txt_FileName3.Size = New System.Drawing.Size(198, 21)
        Me.Txt_FileName3.TabIndex = 119
        Me.Txt_FileName3.TabStop = False
        '
        'Lbl_Dest2
        '
        Me.Lbl_Dest2.AutoSize = True
        Me.Lbl_Dest2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Dest2.Location = New System.Drawing.Point(298, 264)
        Me.Lbl_Dest2.Name = "Lbl_Dest2"
        Me.Lbl_Dest2.Size = New System.Drawing.Size(32, 16)
        Me.Lbl_Dest2.TabIndex = 118
        Me.Lbl_Dest2.Text = "WM"
        '
        'Txt_FileName2
        '
        Me.Txt_FileName2.ContextMenuStrip = Me.ContextMenuStrip2
        Me.Txt_FileName2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_FileName2.Location = New System.Drawing.Point(358, 262)
        Me.Txt_FileName2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Txt_FileName2.Name = "Txt_FileName2"
        Me.Txt_FileName2.ReadOnly = True
        Me.Txt_FileName2.ShortcutsEnabled = False
        Me.Txt_FileName2.Size = New System.Drawing.Size(198, 21)
        Me.Txt_FileName2.TabIndex = 117
        Me.Txt_FileName2.TabStop = False
        '
        'Lbl_Dest1
        '
        Me.Lbl_Dest1.AutoSize = True
        Me.Lbl_Dest1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Dest1.Location = New System.Drawing.Point(298, 224)
        Me.Lbl_Dest1.Name = "Lbl_Dest1"
        Me.Lbl_Dest1.Size = New System.Drawing.Size(29, 16)
        Me.Lbl_Dest1.TabIndex = 116
        Me.Lbl_Dest1.Text = "WL"
        '
        'Txt_FileName1
        '
        Me.Txt_FileName1.ContextMenuStrip = Me.ContextMenuStrip2
        Me.Txt_FileName1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_FileName1.Location = New System.Drawing.Point(358, 222)
        Me.Txt_FileName1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Txt_FileName1.Name = "Txt_FileName1"
        Me.Txt_FileName1.ReadOnly = True
        Me.Txt_FileName1.ShortcutsEnabled = False
        Me.Txt_FileName1.Size = New System.Drawing.Size(198, 21)
        Me.Txt_FileName1.TabIndex = 115
        Me.Txt_FileName1.TabStop = False
        '
        'Btn_Read1
        '
        Me.Btn_Read1.Location = New System.Drawing.Point(565, 221)
        Me.Btn_Read1.Name = "Btn_Read1"
        Me.Btn_Read1.Size = New System.Drawing.Size(26, 23)
        Me.Btn_Read1.TabIndex = 3
        Me.Btn_Read1.Text = "..."
        Me.Btn_Read1.UseVisualStyleBackColor = True
        '
        'Btn_Read2
        '
        Me.Btn_Read2.Location = New System.Drawing.Point(565, 261)
        Me.Btn_Read2.Name = "Btn_Read2"
        Me.Btn_Read2.Size = New System.Drawing.Size(26, 23)
        Me.Btn_Read2.TabIndex = 5
        Me.Btn_Read2.Text = "..."
        Me.Btn_Read2.UseVisualStyleBackColor = True
        '
        'Btn_Read3
        '
        Me.Btn_Read3.Location = New System.Drawing.Point(565, 301)
        Me.Btn_Read3.Name = "Btn_Read3"
        Me.Btn_Read3.Size = New System.Drawing.Size(26, 23)
        Me.Btn_Read3.TabIndex = 7
        Me.Btn_Read3.Text = "..."
        Me.Btn_Read3.UseVisualStyleBackColor = True
        '
        'Btn_Read4
        '
        Me.Btn_Read4.Location = New System.Drawing.Point(565, 341)
        Me.Btn_Read4.Name = "Btn_Read4"
        Me.Btn_Read4.Size = New System.Drawing.Size(26, 23)
        Me.Btn_Read4.TabIndex = 9
        Me.Btn_Read4.Text = "..."
        Me.Btn_Read4.UseVisualStyleBackColor = True
        '
        'Btn_Read5
        '
        Me.Btn_Read5.Location = New System.Drawing.Point(565, 381)
        Me.Btn_Read5.Name = "Btn_Read5"
        Me.Btn_Read5.Size = New System.Drawing.Size(26, 23)
        Me.Btn_Read5.TabIndex = 11
        Me.Btn_Read5.Text = "..."
        Me.Btn_Read5.UseVisualStyleBackColor = True
        '
        'Btn_Property1
        '
        Me.Btn_Property1.Location = New System.Drawing.Point(597, 221)
        Me.Btn_Property1.Name = "Btn_Property1"
        Me.Btn_Property1.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Property1.TabIndex = 4
        Me.Btn_Property1.Text = "Property"
        Me.Btn_Property1.UseVisualStyleBackColor = True
        '
        'Btn_Property2
        '
        Me.Btn_Property2.Location = New System.Drawing.Point(597, 261)
        Me.Btn_Property2.Name = "Btn_Property2"
        Me.Btn_Property2.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Property2.TabIndex = 6
        Me.Btn_Property2.Text = "Property"
        Me.Btn_Property2.UseVisualStyleBackColor = True
        '
        'Btn_Property3
        '
        Me.Btn_Property3.Location = New System.Drawing.Point(597, 301)
        Me.Btn_Property3.Name = "Btn_Property3"
        Me.Btn_Property3.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Property3.TabIndex = 8
        Me.Btn_Property3.Text = "Property"
        Me.Btn_Property3.UseVisualStyleBackColor = True
        '
        'Btn_Property4
        '
        Me.Btn_Property4.Location = New System.Drawing.Point(597, 341)
        Me.Btn_Property4.Name = "Btn_Property4"
        Me.Btn_Property4.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Property4.TabIndex = 10
        Me.Btn_Property4.Text = "Property"
        Me.Btn_Property4.UseVisualStyleBackColor = True
        '
        'Btn_Property5
        '
        Me.Btn_Property5.Location = New System.Drawing.Point(597, 381)
        Me.Btn_Property5.Name = "Btn_Property5"
        Me.Btn_Property5.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Property5.TabIndex = 12
        Me.Btn_Property5.Text = "Property"
        Me.Btn_Property5.UseVisualStyleBackColor = True
        '
        'Btn_New
        '
        Me.Btn_New.Location = New System.Drawing.Point(565, 188)
        Me.Btn_New.Name = "Btn_New"
        Me.Btn_New.Size = New System.Drawing.Size(107, 23)
        Me.Btn_New.TabIndex = 2
        Me.Btn_New.Text = "Create new file"
        Me.Btn_New.UseVisualStyleBackColor = True
        '
        'Btn_Erase
        '
        Me.Btn_Erase.Location = New System.Drawing.Point(17, 435)
        Me.Btn_Erase.Name = "Btn_Erase"
        Me.Btn_Erase.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Erase.TabIndex = 13
        Me.Btn_Erase.Text = "Erase"
        Me.Btn_Erase.UseVisualStyleBackColor = True
        '
        'Btn_Write
        '
        Me.Btn_Write.Location = New System.Drawing.Point(522, 435)
        Me.Btn_Write.Name = "Btn_Write"
        Me.Btn_Write.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Write.TabIndex = 14
        Me.Btn_Write.Text = "Write"
        Me.Btn_Write.UseVisualStyleBackColor = True
        '
        'Btn_Exit
        '
        Me.Btn_Exit.Location = New System.Drawing.Point(603, 435)
        Me.Btn_Exit.Name = "Btn_Exit"
        Me.Btn_Exit.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Exit.TabIndex = 15
        Me.Btn_Exit.Text = "Exit"
        Me.Btn_Exit.UseVisualStyleBackColor = True
        '
        'SerialPort1
        '
        '
        'TimTimeout
        '
        Me.TimTimeout.Enabled = True
        Me.TimTimeout.Interval = 500
        '
        'TimWaitForEthernet
        '
        Me.TimWaitForEthernet.Enabled = True
        Me.TimWaitForEthernet.Interval = 1000
        '
        'TimUDPBroadcastSnd
        '
        Me.TimUDPBroadcastSnd.Enabled = True
        '
        'Tim_USB_PortOpen
        '
        Me.Tim_USB_PortOpen.Interval = 500
        '
        'Form_Top
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(690, 467)
        Me.ControlBox = False
        Me.Controls.Add(Me.Btn_New)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Btn_Exit)
        Me.Controls.Add(Me.Btn_Write)
        Me.Controls.Add(Me.Btn_Erase)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Btn_Property5)
        Me.Controls.Add(Me.Btn_Property4)
        Me.Controls.Add(Me.Btn_Property3)
        Me.Controls.Add(Me.Btn_Property2)
        Me.Controls.Add(Me.Btn_Property1)
        Me.Controls.Add(Me.Btn_Read5)
        Me.Controls.Add(Me.Btn_Read4)
        Me.Controls.Add(Me.Btn_Read3)
        Me.Controls.Add(Me.Btn_Read2)
        Me.Controls.Add(Me.Btn_Read1)
        Me.Controls.Add(Me.Lbl_Dest5)
        Me.Controls.Add(Me.Txt_FileName5)
        Me.Controls.Add(Me.Lbl_Dest4)
        Me.Controls.Add(Me.Txt_FileName4)
        Me.Controls.Add(Me.Lbl_Dest3)
        Me.Controls.Add(Me.Txt_FileName3)
        Me.Controls.Add(Me.Lbl_Dest2)
        Me.Controls.Add(Me.Txt_FileName2)
        Me.Controls.Add(Me.Lbl_Dest1)
        Me.Controls.Add(Me.Txt_FileName1)
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.Btn_Add)
        Me.Controls.Add(Me.Btn_Search)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Top"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MELMELOR Custom setting tool"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents OptionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RegionSettingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VersionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GUIVersionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Btn_Search As System.Windows.Forms.Button
    Friend WithEvents Btn_Add As System.Windows.Forms.Button
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents Lbl_Dest5 As System.Windows.Forms.Label
    Friend WithEvents Txt_FileName5 As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_Dest4 As System.Windows.Forms.Label
    Friend WithEvents Txt_FileName4 As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_Dest3 As System.Windows.Forms.Label
    Friend WithEvents Txt_FileName3 As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_Dest2 As System.Windows.Forms.Label
    Friend WithEvents Txt_FileName2 As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_Dest1 As System.Windows.Forms.Label
    Friend WithEvents Txt_FileName1 As System.Windows.Forms.TextBox
    Friend WithEvents Btn_Read1 As System.Windows.Forms.Button
    Friend WithEvents Btn_Read2 As System.Windows.Forms.Button
    Friend WithEvents Btn_Read3 As System.Windows.Forms.Button
    Friend WithEvents Btn_Read4 As System.Windows.Forms.Button
    Friend WithEvents Btn_Read5 As System.Windows.Forms.Button
    Friend WithEvents Btn_Property1 As System.Windows.Forms.Button
    Friend WithEvents Btn_Property2 As System.Windows.Forms.Button
    Friend WithEvents Btn_Property3 As System.Windows.Forms.Button
    Friend WithEvents Btn_Property4 As System.Windows.Forms.Button
    Friend WithEvents Btn_Property5 As System.Windows.Forms.Button
    Friend WithEvents Btn_New As System.Windows.Forms.Button
    Friend WithEvents Btn_Erase As System.Windows.Forms.Button
    Friend WithEvents Btn_Write As System.Windows.Forms.Button
    Friend WithEvents Btn_Exit As System.Windows.Forms.Button
    Friend WithEvents PropertyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents TimTimeout As System.Windows.Forms.Timer
    Friend WithEvents TimWaitForEthernet As System.Windows.Forms.Timer
    Friend WithEvents TimUDPBroadcastSnd As System.Windows.Forms.Timer
    Friend WithEvents Tim_USB_PortOpen As System.Windows.Forms.Timer
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
