' Stand-in for the serial port driver, compiled into the program only off Windows: Mono's own
' SerialPort cannot open a pseudo-terminal and never raises DataReceived on Linux. It opens
' PortName as a file; a background thread reads what arrives, and another raises DataReceived
' while received text waits, so that reading goes on while a handler waits in ReadTo.
Namespace Global.System.IO.Ports

    Public Class SerialPort
        Inherits ComponentModel.Component

        Public Property PortName As String
        Public Property ReadBufferSize As Integer
        Public Property ReadTimeout As Integer
        Public Property WriteBufferSize As Integer
        Public Event DataReceived As SerialDataReceivedEventHandler

        Private port As FileStream
        Private ReadOnly received As New Text.StringBuilder

        Public Sub New(ByVal container As ComponentModel.IContainer)
            container.Add(Me)
        End Sub

        Public ReadOnly Property IsOpen As Boolean
            Get
                Return port IsNot Nothing
            End Get
        End Property

        ' Throws an IOException (FileNotFoundException among them) where PortName can't be opened.
        Public Sub Open()
            port = New FileStream(PortName, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
            Dim reader As New Threading.Thread(AddressOf ReadPort) With {.IsBackground = True}
            reader.Start()
            Dim raiser As New Threading.Thread(AddressOf RaiseDataReceived) With {.IsBackground = True}
            raiser.Start()
        End Sub

        Public Sub Close()
            port.Close()
            port = Nothing
        End Sub

        Private Sub ReadPort()
            Dim chunk(ReadBufferSize - 1) As Byte
            Try
                Dim count As Integer = port.Read(chunk, 0, chunk.Length)
                Do While count > 0
                    SyncLock received
                        received.Append(Text.Encoding.ASCII.GetString(chunk, 0, count))
                        Threading.Monitor.PulseAll(received)
                    End SyncLock
                    count = port.Read(chunk, 0, chunk.Length)
                Loop
            Catch ex As Exception
                ' The port was closed, or its other end went away.
            End Try
        End Sub

        ' SerialDataReceivedEventArgs has no public constructor, and Form1 reads none of it.
        Private Sub RaiseDataReceived()
            Do While IsOpen
                SyncLock received
                    Do While received.Length = 0
                        Threading.Monitor.Wait(received)
                    Loop
                End SyncLock
                RaiseEvent DataReceived(Me, Nothing)
            Loop
        End Sub

        ' Returns the text before value and keeps what follows it for the next call.
        Public Function ReadTo(ByVal value As String) As String
            Dim deadline As Integer = Environment.TickCount + ReadTimeout
            SyncLock received
                Dim at As Integer = received.ToString.IndexOf(value, StringComparison.Ordinal)
                Do While at < 0
                    If Not Threading.Monitor.Wait(received, Math.Max(0, deadline - Environment.TickCount)) Then
                        Throw New TimeoutException
                    End If
                    at = received.ToString.IndexOf(value, StringComparison.Ordinal)
                Loop
                Dim text As String = received.ToString(0, at)
                received.Remove(0, at + value.Length)
                Return text
            End SyncLock
        End Function

    End Class

End Namespace
