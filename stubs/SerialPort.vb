' Stand-in for serial ports: Mono's SerialPort can't open a port here, and there are no devices.
' Compiled into the program on builds that aren't Windows, port "COM<n>" is a TCP connection to
' 127.0.0.1, port 20000 + n, where a device stand-in (stubs/Vaha) listens. Only what the program
' calls is here.
Imports System.Net.Sockets

Namespace Global.System.IO.Ports
    Public Enum StopBits
        One = 1
    End Enum

    Public Enum Parity
        None = 0
    End Enum

    Public Enum Handshake
        None = 0
    End Enum

    Public Class SerialPort
        Implements IDisposable
        Public BaudRate As Integer
        Public StopBits As StopBits
        Public Parity As Parity
        Public Handshake As Handshake
        Public ReadBufferSize As Integer
        Private ReadOnly Cislo As Integer
        Private Spojeni As TcpClient

        Public Sub New(ByVal portName As String)
            Cislo = CInt(portName.Substring(3))
        End Sub

        ' Fails when nothing listens, as a port with no device does.
        Public Sub Open()
            Spojeni = New TcpClient("127.0.0.1", 20000 + Cislo)
        End Sub

        Public Sub Write(ByVal text As String)
            Dim data As Byte() = Global.System.Text.Encoding.ASCII.GetBytes(text)
            Spojeni.GetStream().Write(data, 0, data.Length)
        End Sub

        ' What has arrived so far, without waiting.
        Public Function ReadExisting() As String
            Dim prijato As New Text.StringBuilder
            Dim data(1023) As Byte
            Do While Spojeni.Available > 0
                Dim pocet As Integer = Spojeni.GetStream().Read(data, 0, data.Length)
                prijato.Append(Text.Encoding.ASCII.GetString(data, 0, pocet))
            Loop
            Return prijato.ToString()
        End Function

        Public Sub DiscardInBuffer()
            ReadExisting()
        End Sub

        ' Written data is sent at once, so there is nothing to drop.
        Public Sub DiscardOutBuffer()
        End Sub

        Public Sub Close()
            If Spojeni IsNot Nothing Then Spojeni.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class
End Namespace
