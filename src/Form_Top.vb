' Main window of a settings tool whose event handlers mostly hand their work straight to Mod_Top.
' When a button belongs to one of five rows, the handler also passes a row index from DEST_INDEX_0
' to DEST_INDEX_4. The form keeps state for two context menus of its own. A right-clicked tree
' node is written into tMyInfo.tTopSetting before ContextMenuStrip1 opens, and the row of the
' file-name box that opened ContextMenuStrip2 is held in a field that is read when that menu is
' clicked. Serial bytes go into the shared Mod_Define receive buffer and the timeout timer sets
' ComStatus, so other modules learn of received data and timeouts through shared state, while
' three other timers only forward their ticks to JobTimer with their own E_TIMER_ID.
Option Strict On
Public Class Form_Top

    ''' <summary>
    ''' Row index of the file-name box whose right-click last opened ContextMenuStrip2. Only the
    ''' five Txt_FileName MouseUp handlers set it, and nothing here clears it, so it keeps the last
    ''' row after the menu closes. Until the first such right-click it holds 255, and that is the
    ''' value ContextMenuStrip2_Click would pass on.
    ''' </summary>
    Private selectedMouseDownTextBoxIndex As Integer = 255
    ''' <summary>
    ''' Press point of the last mouse press on any of the five file-name boxes, in that box's client
    ''' coordinates, shared by all five boxes. Both fields start at 0 and are only ever assigned 0
    ''' or non-negative values, which lets the MouseUp handlers check them against upper bounds
    ''' alone.
    ''' </summary>
    Private selectedMouseDownX As Integer
    Private selectedMouseDownY As Integer

#Region "Top Form's Event Handler"

    ''' <summary>
    ''' All start-up work is delegated to Load_Top_Job, which runs once when the form loads, before
    ''' it first becomes visible.
    ''' </summary>
    Private Sub Form_Top_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Override New Event Handler
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Function     : Load_Top_Job
        'Namespace    : Mod_Top
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Mod_Top.Load_Top_Job()
    End Sub

    ''' <summary>
    ''' The form holds no state for this menu item; region settings are handled entirely inside
    ''' Mod_Top.
    ''' </summary>
    Private Sub RegionSettingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegionSettingToolStripMenuItem.Click
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Call RegionSetting Form
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Function     : Menu_RegionSetting_Job
        'Namespace    : Mod_Top
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Mod_Top.Menu_RegionSetting_Job()
    End Sub

    Private Sub GUIVersionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GUIVersionToolStripMenuItem.Click
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Show Version Infomation
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Function     : Menu_GUIVersion_Job
        'Namespace    : Mod_Top
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Mod_Top.Menu_GUIVersion_Job()
    End Sub

    ''' <summary>
    ''' Search, Add and New take no row index, so any target they act on is chosen inside Mod_Top,
    ''' not by this form.
    ''' </summary>
    Private Sub Btn_Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Search.Click
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'This Code is executed by clicking Search Button
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Function     : Btn_Search_Top_Job
        'Namespace    : Mod_Top
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Mod_Top.Btn_Search_Top_Job()
    End Sub

    Private Sub Btn_Add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Add.Click
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'This Code is executed by clicking Add Button
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Function     : Btn_Add_Top_Job
        'Namespace    : Mod_Top
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Mod_Top.Btn_Add_Top_Job()
    End Sub

    Private Sub Btn_New_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_New.Click
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Call New Form
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Function     : Btn_New_Top_Job
        'Namespace    : Mod_Top
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Mod_Top.Btn_New_Top_Job()
    End Sub

    ''' <summary>
    ''' The five Read handlers differ only in the row index: Btn_Read1 passes DEST_INDEX_0, and so
    ''' on up to Btn_Read5 with DEST_INDEX_4, so each button's number is one more than its index
    ''' constant's digit.
    ''' </summary>
    Private Sub Btn_Read1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Read1.Click
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Read Customer Setting File
        'Parameter is index of target model
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Function     : Btn_Read_Top_Job
        'Namespace    : Mod_Top
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Mod_Top.Btn_Read_Top_Job(DEST_INDEX_0)
    End Sub

    ''' <summary>
    ''' Second row: the same job with DEST_INDEX_1.
    ''' </summary>
    Private Sub Btn_Read2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Read2.Click
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Read Customer Setting File
        'Parameter is index of target model
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Function     : Btn_Read_Top_Job
        'Namespace    : Mod_Top
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Mod_Top.Btn_Read_Top_Job(DEST_INDEX_1)
    End Sub

    ''' <summary>
    ''' Third row: the same job with DEST_INDEX_2.
    ''' </summary>
    Private Sub Btn_Read3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Read3.Click
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Read Customer Setting File
        'Parameter is index of target model
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Function     : Btn_Read_Top_Job
        'Namespace    : Mod_Top
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Mod_Top.Btn_Read_Top_Job(DEST_INDEX_2)
    End Sub

    ''' <summary>
    ''' Fourth row: the same job with DEST_INDEX_3.
    ''' </summary>
    Private Sub Btn_Read4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Read4.Click
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Read Customer Setting File
        'Parameter is index of target model
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Function     : Btn_Read_Top_Job
        'Namespace    : Mod_Top
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Mod_Top.Btn_Read_Top_Job(DEST_INDEX_3)
    End Sub

    ''' <summary>
    ''' Fifth row: the same job with DEST_INDEX_4.
    ''' </summary>
    Private Sub Btn_Read5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Read5.Click
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Read Customer Setting File
        'Parameter is index of target model
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Function     : Btn_Read_Top_Job
        'Namespace    : Mod_Top
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Mod_Top.Btn_Read_Top_Job(DEST_INDEX_4)
    End Sub

    ''' <summary>
    ''' The Property buttons follow the same numbering as the Read buttons, so Btn_Property1 through
    ''' Btn_Property5 map to DEST_INDEX_0 through DEST_INDEX_4 for the same rows.
    ''' </summary>
    Private Sub Btn_Property1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Property1.Click
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Call Property form
        'Parameter is index of target model
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Function     : Btn_Property_Top_Job
        'Namespace    : Mod_Top
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Mod_Top.Btn_Property_Top_Job(DEST_INDEX_0)
    End Sub

    ''' <summary>
    ''' Second row, DEST_INDEX_1.
    ''' </summary>
    Private Sub Btn_Property2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Property2.Click
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Call Property form
        'Parameter is index of target model
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Function     : Btn_Property_Top_Job
        'Namespace    : Mod_Top
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Mod_Top.Btn_Property_Top_Job(DEST_INDEX_1)
    End Sub

    ''' <summary>
    ''' Third row, DEST_INDEX_2.
    ''' </summary>
    Private Sub Btn_Property3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Property3.Click
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Call Property form
        'Parameter is index of target model
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Function     : Btn_Property_Top_Job
        'Namespace    : Mod_Top
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Mod_Top.Btn_Property_Top_Job(DEST_INDEX_2)
    End Sub

    ''' <summary>
    ''' Fourth row, DEST_INDEX_3.
    ''' </summary>
    Private Sub Btn_Property4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Property4.Click
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Call Property form
        'Parameter is index of target model
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Function     : Btn_Property_Top_Job
        'Namespace    : Mod_Top
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Mod_Top.Btn_Property_Top_Job(DEST_INDEX_3)
    End Sub

    ''' <summary>
    ''' Fifth row, DEST_INDEX_4.
    ''' </summary>
    Private Sub Btn_Property5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Property5.Click
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Call Property form
        'Parameter is index of target model
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Function     : Btn_Property_Top_Job
        'Namespace    : Mod_Top
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Mod_Top.Btn_Property_Top_Job(DEST_INDEX_4)
    End Sub

    ''' <summary>
    ''' Like Write, Erase passes no row index, so what it erases is decided inside Mod_Top.
    ''' </summary>
    Private Sub Btn_Erase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Erase.Click
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Erase Customer Setting File
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Function     : Btn_Erase_Top_Job
        'Namespace    : Mod_Top
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Mod_Top.Btn_Erase_Top_Job()
    End Sub

    Private Sub Btn_Write_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Write.Click
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Write Customer Setting File
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Function     : Btn_Write_Top_Job
        'Namespace    : Mod_Top
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Mod_Top.Btn_Write_Top_Job()
    End Sub

    ''' <summary>
    ''' Exit goes through Btn_Exit_Top_Job rather than calling Close here. If that job closes the
    ''' form, the FormClosing handler below ends the whole process.
    ''' </summary>
    Private Sub Btn_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Exit.Click
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Exit custom setting tool
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Function     : Btn_Exit_Top_Job
        'Namespace    : Mod_Top
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Mod_Top.Btn_Exit_Top_Job()
    End Sub

    ''' <summary>
    ''' Selects the node under the pointer on a press of any mouse button, so a right-click also
    ''' moves the tree's selection, which a TreeView does not do by itself. A press over empty space
    ''' clears the selection.
    ''' </summary>
    Private Sub TreeView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseDown
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Get Selected tree 
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'PointToClientメソッドでマウスポインタの座標をTreeView1上の座標に変換後、
        'GetNodeAtメソッドでその位置にあるTreeNodeを取得
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Dim p As Point = TreeView1.PointToClient(System.Windows.Forms.Cursor.Position)
        ' The hit-test point is the current screen cursor position mapped into TreeView1's client
        ' area, rather than e.X and e.Y from the event.
        Dim selectedNode As Windows.Forms.TreeNode
        selectedNode = TreeView1.GetNodeAt(p)

        ' GetNodeAt returns Nothing when no node lies at that point. Assigning Nothing clears the
        ' selection, so both branches end with SelectedNode matching what is under the pointer,
        ' and they differ only in the early exit.
        If selectedNode Is Nothing Then
            TreeView1.SelectedNode = selectedNode
            Exit Sub
        End If

        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Get Selected tree
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        TreeView1.SelectedNode = selectedNode
    End Sub

    ''' <summary>
    ''' Shows ContextMenuStrip1 only for a right-button release over a node at Level 1, a direct
    ''' child of a root node. Releases over root nodes, deeper nodes or empty space open no menu.
    ''' </summary>
    Private Sub TreeView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseUp
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Show Menu Strip by using right click
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Dim selectedNode As Windows.Forms.TreeNode
        Dim targetTree As Windows.Forms.TreeView

        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The cast holds because this handler is attached only to TreeView1, so sender is
            ' always a TreeView.
            targetTree = DirectCast(sender, System.Windows.Forms.TreeView)
            ' Unlike the MouseDown handler, this hit test uses the event's own coordinates, which
            ' are already in the tree's client space.
            selectedNode = targetTree.GetNodeAt(e.X, e.Y)

            If Not selectedNode Is Nothing Then
                If selectedNode.Level = 1 Then
                    ' The node is stored in the shared tMyInfo settings before the menu opens.
                    ' Code reached through ContextMenuStrip1_Click_Job can then find which node
                    ' was right-clicked without consulting the tree.
                    tMyInfo.tTopSetting.selectedNode = selectedNode
                    ' The menu opens at the release point, given relative to the tree control.
                    ContextMenuStrip1.Show(targetTree, New Point(e.X, e.Y))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The handler is attached to the strip's own Click event rather than to an individual item.
    ''' The node it should act on is the one stored by the MouseUp handler above.
    ''' </summary>
    Private Sub ContextMenuStrip1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextMenuStrip1.Click
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Show Property form by menu strip
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Function     : ContextMenuStrip1_Click_Job
        'Namespace    : Mod_Top
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Mod_Top.ContextMenuStrip1_Click_Job()
    End Sub

    ''' <summary>
    ''' SerialPort raises DataReceived on a secondary thread rather than the UI thread. Each call
    ''' drains every byte available at that moment into Mod_Define.RxBuffer, starting at
    ''' RxReceivedIndex.
    ''' </summary>
    Private Sub SerialPort1_DataReceived(ByVal sender As System.Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort1.DataReceived
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Save the received comman
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        While SerialPort1.BytesToRead <> 0
            ' Each byte is read even when it cannot be stored, so the port's input is always
            ' consumed and the loop ends once BytesToRead reaches 0. Because bytes are waiting,
            ' ReadByte returns a value from 0 to 255, which CByte accepts.
            Dim rxByte As Byte = CByte(SerialPort1.ReadByte())
            ' A byte is stored only while the index lies inside the buffer; once the index reaches
            ' RxBuffer.Length, later bytes are dropped and the index stops growing. Example: with
            ' a 16-byte buffer and the index at 15, three arriving bytes store the first at 15,
            ' move the index to 16, and discard the other two.
            If Mod_Define.RxReceivedIndex >= 0 AndAlso Mod_Define.RxReceivedIndex < Mod_Define.RxBuffer.Length Then
                Mod_Define.RxBuffer(Mod_Define.RxReceivedIndex) = rxByte
                ' Nothing in this handler resets the index. It must be set back from outside
                ' before new bytes can be stored from the start of the buffer again.
                Mod_Define.RxReceivedIndex = Mod_Define.RxReceivedIndex + 1
            End If
        End While
    End Sub

    ''' <summary>
    ''' Stopping the timer first makes each start produce a single tick. It stays stopped until
    ''' other code starts it again.
    ''' </summary>
    Private Sub TimTimeout_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimTimeout.Tick
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Time out event
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        TimTimeout.Stop()
        ' The value Sts_TimeOut is what other code sees in ComStatus once the 500 ms have passed without a
        ' stop.
        ComStatus = Sts_TimeOut
    End Sub

    ''' <summary>
    ''' One routine in Mod_Timer serves all three timers below. It tells them apart only by the
    ''' E_TIMER_ID passed, here WAIT_FOR_ETHER.
    ''' </summary>
    Private Sub TimWaitForEthernet_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimWaitForEthernet.Tick
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Time interval of detecting MELMELOR via ethernet
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Function     : JobTimer
        'Namespace    : Mod_Timer
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        JobTimer(E_TIMER_ID.WAIT_FOR_ETHER)
    End Sub

    ''' <summary>
    ''' Same routine, identified by UDP_BC_SND.
    ''' </summary>
    Private Sub TimUDPBroadcastSnd_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimUDPBroadcastSnd.Tick
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Time interval of search MELMELOR via ethernet
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Function     : JobTimer
        'Namespace    : Mod_Timer
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        JobTimer(E_TIMER_ID.UDP_BC_SND)
    End Sub

    ''' <summary>
    ''' Same routine, identified by USB_PORT_OPEN.
    ''' </summary>
    Private Sub Tim_USB_PortOpen_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tim_USB_PortOpen.Tick
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Time Interval of Seraching MELMELOR via USB-Serial Conversion Cable
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Function     : JobTimer
        'Namespace    : Mod_Timer
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        JobTimer(E_TIMER_ID.USB_PORT_OPEN)
    End Sub

    ''' <summary>
    ''' The End statement stops the whole application at once. Closing this window therefore ends
    ''' the program, and other open forms do not get their own closing events.
    ''' </summary>
    Private Sub Form_Top_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Call When Form is Closed
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        End
    End Sub

    ''' <summary>
    ''' Drawing is redone on every repaint, so the line reappears after the form is covered or
    ''' resized. The PaintEventArgs is not passed on, so DrawLine_Top does not use this event's
    ''' Graphics object.
    ''' </summary>
    Private Sub Form_Top_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Draw a line on the top of form
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Function     : DrawLine_Top
        'Namespace    : Mod_top
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Mod_Top.DrawLine_Top()
    End Sub

    ''' <summary>
    ''' Records the press point only for the right button, and only when both coordinates are
    ''' non-negative; a right press with a negative coordinate keeps the previous point. Any other
    ''' button resets the point to 0,0, which always passes the MouseUp upper-bound checks.
    ''' </summary>
    Private Sub Txt_FileName1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Txt_FileName1.MouseDown
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Get  the mouse point 
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If e.X >= 0 And e.Y >= 0 Then
                selectedMouseDownX = e.X
                selectedMouseDownY = e.Y
            End If
        Else
            selectedMouseDownX = 0
            selectedMouseDownY = 0
        End If
    End Sub

    ''' <summary>
    ''' Same rules as Txt_FileName1_MouseDown, writing the same two shared fields.
    ''' </summary>
    Private Sub Txt_FileName2_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Txt_FileName2.MouseDown
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Get  the mouse point 
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If e.X >= 0 And e.Y >= 0 Then
                selectedMouseDownX = e.X
                selectedMouseDownY = e.Y
            End If
        Else
            selectedMouseDownX = 0
            selectedMouseDownY = 0
        End If
    End Sub

    ''' <summary>
    ''' Same rules as Txt_FileName1_MouseDown, writing the same two shared fields.
    ''' </summary>
    Private Sub Txt_FileName3_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Txt_FileName3.MouseDown
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Get  the mouse point 
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If e.X >= 0 And e.Y >= 0 Then
                selectedMouseDownX = e.X
                selectedMouseDownY = e.Y
            End If
        Else
            selectedMouseDownX = 0
            selectedMouseDownY = 0
        End If
    End Sub

    ''' <summary>
    ''' Same rules as Txt_FileName1_MouseDown, writing the same two shared fields.
    ''' </summary>
    Private Sub Txt_FileName4_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Txt_FileName4.MouseDown
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Get  the mouse point 
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If e.X >= 0 And e.Y >= 0 Then
                selectedMouseDownX = e.X
                selectedMouseDownY = e.Y
            End If
        Else
            selectedMouseDownX = 0
            selectedMouseDownY = 0
        End If
    End Sub

    ''' <summary>
    ''' Same rules as Txt_FileName1_MouseDown, writing the same two shared fields.
    ''' </summary>
    Private Sub Txt_FileName5_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Txt_FileName5.MouseDown
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Get  the mouse point 
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If e.X >= 0 And e.Y >= 0 Then
                selectedMouseDownX = e.X
                selectedMouseDownY = e.Y
            End If
        Else
            selectedMouseDownX = 0
            selectedMouseDownY = 0
        End If
    End Sub

    ''' <summary>
    ''' Opens ContextMenuStrip2 only for a right-button release with X from 0 to the box's Width and
    ''' Y from 0 to its Height, both inclusive, and a recorded press point no larger than Width and
    ''' Height. Example: for a 100 by 20 box, a press at (30,5) and release at (40,8) records
    ''' DEST_INDEX_0 and shows the menu at (40,8). A release at (105,8) does nothing.
    ''' </summary>
    Private Sub Txt_FileName1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Txt_FileName1.MouseUp
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Evaluate the point and show context menu strip
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim i_TextboxSizeWidth As Integer
        Dim i_TextboxSizeHeight As Integer
        ' Size is the outer size of the box including any border, while e.X and e.Y are client
        ' coordinates. A release slightly past the client edge but within Size therefore still
        ' passes.
        i_TextboxSizeWidth = Txt_FileName1.Size.Width
        i_TextboxSizeHeight = Txt_FileName1.Size.Height
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If e.X >= 0 And e.Y >= 0 Then
                ' The press point is checked only against upper bounds because the MouseDown
                ' handlers never store a negative value.
                If e.X <= i_TextboxSizeWidth And selectedMouseDownX <= i_TextboxSizeWidth Then
                    If e.Y <= i_TextboxSizeHeight And selectedMouseDownY <= i_TextboxSizeHeight Then
                        ' The row is recorded before the menu opens, because
                        ' ContextMenuStrip2_Click reads it only after the user clicks the menu.
                        selectedMouseDownTextBoxIndex = DEST_INDEX_0
                        ContextMenuStrip2.Show(Txt_FileName1, New Point(e.X, e.Y))
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same test as Txt_FileName1_MouseUp against this box's own size, recording DEST_INDEX_1.
    ''' </summary>
    Private Sub Txt_FileName2_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Txt_FileName2.MouseUp
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Evaluate the point and show context menu strip
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim i_TextboxSizeWidth As Integer
        Dim i_TextboxSizeHeight As Integer
        i_TextboxSizeWidth = Txt_FileName2.Size.Width
        i_TextboxSizeHeight = Txt_FileName2.Size.Height
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If e.X >= 0 And e.Y >= 0 Then
                If e.X <= i_TextboxSizeWidth And selectedMouseDownX <= i_TextboxSizeWidth Then
                    If e.Y <= i_TextboxSizeHeight And selectedMouseDownY <= i_TextboxSizeHeight Then
                        selectedMouseDownTextBoxIndex = DEST_INDEX_1
                        ContextMenuStrip2.Show(Txt_FileName2, New Point(e.X, e.Y))
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same test as Txt_FileName1_MouseUp against this box's own size, recording DEST_INDEX_2.
    ''' </summary>
    Private Sub Txt_FileName3_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Txt_FileName3.MouseUp
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Evaluate the point and show context menu strip
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim i_TextboxSizeWidth As Integer
        Dim i_TextboxSizeHeight As Integer
        i_TextboxSizeWidth = Txt_FileName3.Size.Width
        i_TextboxSizeHeight = Txt_FileName3.Size.Height
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If e.X >= 0 And e.Y >= 0 Then
                If e.X <= i_TextboxSizeWidth And selectedMouseDownX <= i_TextboxSizeWidth Then
                    If e.Y <= i_TextboxSizeHeight And selectedMouseDownY <= i_TextboxSizeHeight Then
                        selectedMouseDownTextBoxIndex = DEST_INDEX_2
                        ContextMenuStrip2.Show(Txt_FileName3, New Point(e.X, e.Y))
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same test as Txt_FileName1_MouseUp against this box's own size, recording DEST_INDEX_3.
    ''' </summary>
    Private Sub Txt_FileName4_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Txt_FileName4.MouseUp
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Evaluate the point and show context menu strip
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim i_TextboxSizeWidth As Integer
        Dim i_TextboxSizeHeight As Integer
        i_TextboxSizeWidth = Txt_FileName4.Size.Width
        i_TextboxSizeHeight = Txt_FileName4.Size.Height
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If e.X >= 0 And e.Y >= 0 Then
                If e.X <= i_TextboxSizeWidth And selectedMouseDownX <= i_TextboxSizeWidth Then
                    If e.Y <= i_TextboxSizeHeight And selectedMouseDownY <= i_TextboxSizeHeight Then
                        selectedMouseDownTextBoxIndex = DEST_INDEX_3
                        ContextMenuStrip2.Show(Txt_FileName4, New Point(e.X, e.Y))
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same test as Txt_FileName1_MouseUp against this box's own size, recording DEST_INDEX_4.
    ''' </summary>
    Private Sub Txt_FileName5_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Txt_FileName5.MouseUp
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Evaluate the point and show context menu strip
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim i_TextboxSizeWidth As Integer
        Dim i_TextboxSizeHeight As Integer
        i_TextboxSizeWidth = Txt_FileName5.Size.Width
        i_TextboxSizeHeight = Txt_FileName5.Size.Height
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If e.X >= 0 And e.Y >= 0 Then
                If e.X <= i_TextboxSizeWidth And selectedMouseDownX <= i_TextboxSizeWidth Then
                    If e.Y <= i_TextboxSizeHeight And selectedMouseDownY <= i_TextboxSizeHeight Then
                        selectedMouseDownTextBoxIndex = DEST_INDEX_4
                        ContextMenuStrip2.Show(Txt_FileName5, New Point(e.X, e.Y))
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Passes the row recorded by the MouseUp handler that showed this menu. The menu is only
    ''' opened from those handlers, and each sets the row first, so the value matches the box that
    ''' was right-clicked.
    ''' </summary>
    Private Sub ContextMenuStrip2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextMenuStrip2.Click
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Delete the File Name
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Function     : ContextMenuStrip2_Click_Job
        'Namespace    : Mod_Top
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Mod_Top.ContextMenuStrip2_Click_Job(selectedMouseDownTextBoxIndex)
    End Sub

#End Region

End Class
