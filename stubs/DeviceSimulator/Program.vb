' Simulated device, not a real one: reads what the port sends on standard input and writes its
' answers to standard output (stubs/simulate.sh puts it behind a pseudo-terminal).
' Arguments: MODEL [LOADFILE].
Public Module Program
    Public Function Main(args As String()) As Integer
        Dim device As Device = Device.Create(args(0))
        If device Is Nothing Then Console.Error.WriteLine("unknown model " & args(0)) : Return 1
        If args.Length > 1 Then device.LoadFile = args(1)
        Dim input = Console.OpenStandardInput()
        Dim output = Console.OpenStandardOutput()
        ' A load file that is there tells that the device answers.
        If device.LoadFile <> "" AndAlso Not IO.File.Exists(device.LoadFile) Then IO.File.WriteAllText(device.LoadFile, "0")
        Dim send = Sub(answer As String)
                       If answer = "" Then Return
                       Dim bytes = Text.Encoding.ASCII.GetBytes(answer)
                       SyncLock output
                           output.Write(bytes, 0, bytes.Length)
                           output.Flush()
                       End SyncLock
                   End Sub
        Dim streamer As New Threading.Thread(Sub()
                                                 Do
                                                     Dim stream = device.Stream
                                                     If stream IsNot Nothing Then send(stream())
                                                     Threading.Thread.Sleep(100)
                                                 Loop
                                             End Sub) With {.IsBackground = True}
        streamer.Start()
        Do
            Dim b = input.ReadByte()
            If b < 0 Then Return 0
            send(device.Receive(ChrW(b)))
        Loop
    End Function
End Module
