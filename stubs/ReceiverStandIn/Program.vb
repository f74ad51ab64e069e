'************************************************************************************************
' Stand-in for a receiver unit (the real device can't be had here), for tries and tests.
' Console entry: reads the settings, starts a ReceiverUnit and serves until killed.
'   mono ReceiverStandIn.exe [--model 3] [--dest 101] [--version 1.50] [--ip 127.0.0.1]
' Defaults: model 3 (DWR-R02D, boot port 50001), destination 101 (WL, location 1), version 1.50.
'************************************************************************************************
Imports System.Net
Imports System.Threading

Module Program

    Sub Main(args As String())
        Dim model As Byte = 3
        Dim dest As Byte = 101
        Dim ver As String = "1.50"
        Dim ip As String = "127.0.0.1"
        For i = 0 To args.Length - 1 Step 2
            Select Case If(i + 1 < args.Length, args(i), "")
                Case "--model" : model = CByte(args(i + 1))
                Case "--dest" : dest = CByte(args(i + 1))
                Case "--version" : ver = args(i + 1)
                Case "--ip" : ip = args(i + 1)
                Case Else
                    Console.Error.WriteLine("usage: ReceiverStandIn.exe [--model N] [--dest N] [--version TEXT] [--ip ADDRESS]")
                    Environment.Exit(2)
            End Select
        Next
        Dim unit As New ReceiverUnit(model, dest, ver, IPAddress.Parse(ip))
        unit.Trace = Console.Out
        unit.Start()
        Console.WriteLine("receiver stand-in: model " & model & ", destination " & dest & ", version " & ver &
                          ", address " & ip & ", boot port " & ReceiverUnit.BootPort(model))
        Thread.Sleep(Timeout.Infinite)
    End Sub

End Module
