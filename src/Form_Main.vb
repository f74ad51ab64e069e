''' <summary>
''' Hides the main window on load, then busy-waits in a DoEvents loop until the WAIT_START timer
''' count exceeds WAIT_START_CNT. After the wait it ends the program if another process with the
''' same name is running; otherwise it hands control to Load_Main_Job. Any error raised during
''' loading also ends the program.
''' </summary>
Public Class Form_Main
    Private Const WAIT_START_CNT As Integer = 10
    Private Sub Form_Main_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error GoTo Form_Main_Load_Error

        Dim bStart As Boolean = False

        Me.Visible = False

        ClrTimer(E_TIMER_ID.WAIT_START)
        StartTimer(E_TIMER_ID.WAIT_START)
        While True
            ' DoEvents lets Timer_WaitStart's Tick handler, which calls JobTimer, run while this
            ' loop spins.
            System.Windows.Forms.Application.DoEvents()
            Dim tmpMainTimer As Integer = GetTimer(E_TIMER_ID.WAIT_START)
            If tmpMainTimer > WAIT_START_CNT Then
                StopTimer(E_TIMER_ID.WAIT_START)
                Exit While
            End If
        End While

        'Check double excute
        If prevInstance() = False Then
            bStart = True
        Else
            bStart = False
        End If

        'Check start condition
        If bStart = True Then
            Load_Main_Job()
        Else
            End
        End If

        Exit Sub

Form_Main_Load_Error:
        End
    End Sub

    Private Function prevInstance() As Boolean
        Dim sProcessName As String = Process.GetCurrentProcess().ProcessName
        Dim bPrevInst As Boolean = False

        Dim tmpList = Process.GetProcessesByName(sProcessName)

        bPrevInst = False
        ' The returned list includes this process, so two running copies give a Length of 2 and a
        ' result of True.
        If tmpList.Length > 1 Then
            bPrevInst = True
        End If

        prevInstance = bPrevInst
    End Function

    Private Sub Timer_WaitStart_Tick(sender As Object, e As EventArgs) Handles Timer_WaitStart.Tick
        'Using Timer
        Call JobTimer(E_TIMER_ID.WAIT_START)
    End Sub
End Class
