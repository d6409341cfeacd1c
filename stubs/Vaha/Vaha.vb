' Stand-in for the devices on the serial ports, a scale or a display, for the serial port
' stand-in (stubs/SerialPort.vb): it listens on 127.0.0.1, port 20000 + n, for COM<n>.
'   Vaha <n> <weight> [<weight>...]   a scale: answers ENQ with ACK and DC1 with a weight frame;
'                                     each DC1 takes the next weight given and stays on the last.
'   Vaha <n>                          a display: prints each frame it receives, once for a run
'                                     of the same frame.
Imports System.Net
Imports System.Net.Sockets

Module Vaha
    Sub Main(ByVal args As String())
        Dim dalsi As Integer = 1
        Dim posluchac As New TcpListener(IPAddress.Loopback, 20000 + CInt(args(0)))
        posluchac.Start()
        Console.WriteLine("COM" & args(0) & ": " & If(args.Length > 1, "vaha", "displej"))
        Do
            Using spojeni As TcpClient = posluchac.AcceptTcpClient()
                Dim proud As NetworkStream = spojeni.GetStream()
                Dim ramec As String = ""
                Dim posledni As String = ""
                Try
                    Dim znak As Integer = proud.ReadByte()
                    Do While znak >= 0
                        If args.Length = 1 Then
                            If znak = 10 Then
                                If ramec <> posledni Then Console.WriteLine(ramec.TrimEnd(Chr(13)))
                                posledni = ramec
                                ramec = ""
                            Else
                                ramec = ramec & Chr(znak)
                            End If
                        ElseIf znak = 5 Then
                            Posli(proud, Chr(6))
                        ElseIf znak = 17 Then
                            ' SOH, STX, status, the weight right-aligned, "kg", ETX, CR, LF.
                            Posli(proud, Chr(1) & Chr(2) & "S" & args(dalsi).PadLeft(8) & "kg" & Chr(3) & vbCrLf)
                            dalsi = Math.Min(dalsi + 1, args.Length - 1)
                        End If
                        znak = proud.ReadByte()
                    Loop
                Catch ex As IO.IOException
                    ' The program closed the port.
                End Try
            End Using
        Loop
    End Sub

    Private Sub Posli(ByVal proud As NetworkStream, ByVal zprava As String)
        Dim data As Byte() = Text.Encoding.ASCII.GetBytes(zprava)
        proud.Write(data, 0, data.Length)
    End Sub
End Module
