''' <summary>
''' Keeps four tick counters for the USB port open, Ethernet wait, UDP broadcast send and start wait
''' steps. Each counter is paired with a timer control on a form. InitTimer sets the control
''' intervals and disables the controls, and StartTimer and StopTimer switch the control for a given
''' ID on or off. JobTimer advances that ID's counter, ClrTimer zeroes it and GetTimer reads it. The
''' counters are shared module state, so a count only means elapsed time if JobTimer is called once
''' per tick between ClrTimer and GetTimer.
''' </summary>
Module Mod_Timer

    Public Enum E_TIMER_ID
        ''' <summary>
        ''' COMPORT_WAIT has no case in any method here, so passing it changes nothing, and GetTimer
        ''' returns 0 for it.
        ''' </summary>
        COMPORT_WAIT = 0
        USB_PORT_OPEN
        WAIT_FOR_ETHER
        UDP_BC_SND
        WAIT_START
    End Enum

    ''' <summary>
    ''' Named for 500 ms: with TimUDPBroadcastSnd at 100 ms, a UDP_BC_SND count of 5 equals 500 ms
    ''' if the count advances once per tick.
    ''' </summary>
    Public Const UDP_BROADCAST_SEND_500MSEC As Integer = 5

    ''' <summary>
    ''' These counters start at 0 as module fields, and neither InitTimer nor StopTimer resets them;
    ''' only ClrTimer or the wrap in JobTimer does.
    ''' </summary>
    Dim timUSBPortOpen As Integer
    Dim timWaitForEther As Integer
    Dim timUdpBroadCastSend As Integer
    Dim timWaitStart As Integer

    '===============================================================================
    'タイマ初期設定
    '===============================================================================
    Public Sub InitTimer()

        With Form_Top
            .Tim_USB_PortOpen.Interval = 500
            ' TimTimeout gets an interval but has no ID, so StartTimer and StopTimer cannot switch
            ' it.
            .TimTimeout.Interval = 500
            .TimWaitForEthernet.Interval = 1000
            .TimUDPBroadcastSnd.Interval = 100

            ' The WAIT_START control belongs to Form_Main, not Form_Top, even though this line
            ' sits inside the Form_Top With block.
            Form_Main.Timer_WaitStart.Interval = 100

            ' This leaves all four ID-mapped controls disabled, so each one needs StartTimer
            ' before it ticks.
            StopTimer(E_TIMER_ID.USB_PORT_OPEN)
            StopTimer(E_TIMER_ID.WAIT_FOR_ETHER)
            StopTimer(E_TIMER_ID.UDP_BC_SND)
            StopTimer(E_TIMER_ID.WAIT_START)

        End With

    End Sub

    '===============================================================================
    'タイマースタート
    '===============================================================================
    Public Sub StartTimer(ByVal eId As E_TIMER_ID)
        With Form_Top
            Select Case eId
                Case E_TIMER_ID.USB_PORT_OPEN
                    .Tim_USB_PortOpen.Enabled = True
                Case E_TIMER_ID.WAIT_FOR_ETHER
                    .TimWaitForEthernet.Enabled = True
                Case E_TIMER_ID.UDP_BC_SND
                    .TimUDPBroadcastSnd.Enabled = True
                Case E_TIMER_ID.WAIT_START
                    Form_Main.Timer_WaitStart.Enabled = True
            End Select
        End With
    End Sub

    '===============================================================================
    'タイマー停止
    '===============================================================================
    Public Sub StopTimer(ByVal eId As E_TIMER_ID)
        With Form_Top
            Select Case eId
                Case E_TIMER_ID.USB_PORT_OPEN
                    .Tim_USB_PortOpen.Enabled = False
                Case E_TIMER_ID.WAIT_FOR_ETHER
                    .TimWaitForEthernet.Enabled = False
                Case E_TIMER_ID.UDP_BC_SND
                    .TimUDPBroadcastSnd.Enabled = False
                Case E_TIMER_ID.WAIT_START
                    Form_Main.Timer_WaitStart.Enabled = False
            End Select
        End With

    End Sub

    '===============================================================================
    'タイマー加算
    '===============================================================================
    Public Sub JobTimer(ByVal eId As E_TIMER_ID)
        Select Case eId
            Case E_TIMER_ID.USB_PORT_OPEN
                ' The counter wraps: at 60000 the next call sets it to 0 instead of 60001, so
                ' values stay in 0..60000. At a 100 ms tick this is a wrap after 60001 ticks,
                ' about 100 minutes.
                If timUSBPortOpen = 60000 Then
                    timUSBPortOpen = 0
                Else
                    timUSBPortOpen = timUSBPortOpen + 1
                End If
            Case E_TIMER_ID.WAIT_FOR_ETHER
                ' Uses the same 0..60000 wrap as the USB counter. At the 1000 ms Ethernet
                ' interval, a count of 60000 is reached after about 16.7 hours.
                If timWaitForEther = 60000 Then
                    timWaitForEther = 0
                Else
                    timWaitForEther = timWaitForEther + 1
                End If
            Case E_TIMER_ID.UDP_BC_SND
                If timUdpBroadCastSend = 60000 Then
                    timUdpBroadCastSend = 0
                Else
                    timUdpBroadCastSend = timUdpBroadCastSend + 1
                End If
            Case E_TIMER_ID.WAIT_START
                If timWaitStart = 60000 Then
                    timWaitStart = 0
                Else
                    timWaitStart = timWaitStart + 1
                End If

        End Select
    End Sub

    '===============================================================================
    'タイマークリア
    '===============================================================================
    Public Sub ClrTimer(ByVal eId As E_TIMER_ID)
        Select Case eId
            Case E_TIMER_ID.USB_PORT_OPEN
                timUSBPortOpen = 0
            Case E_TIMER_ID.WAIT_FOR_ETHER
                timWaitForEther = 0
            Case E_TIMER_ID.UDP_BC_SND
                timUdpBroadCastSend = 0
            Case E_TIMER_ID.WAIT_START
                timWaitStart = 0

        End Select
    End Sub

    '===============================================================================
    'タイマーを値を取得
    '===============================================================================
    Public Function GetTimer(ByVal eId As E_TIMER_ID) As Integer
        ' An ID without a case falls out of the Select, and the function then returns the Integer
        ' default of 0.
        Select Case eId
            Case E_TIMER_ID.USB_PORT_OPEN
                Return timUSBPortOpen
            Case E_TIMER_ID.WAIT_FOR_ETHER
                Return timWaitForEther
            Case E_TIMER_ID.UDP_BC_SND
                Return timUdpBroadCastSend
            Case E_TIMER_ID.WAIT_START
                Return timWaitStart
        End Select
    End Function

End Module
