' Dumps a fixed binary file as hexadecimal text and also displays text arriving on a serial port.
' GetFile fills two shared builders: one holds spaced hex in rows of sixteen bytes for tb1, and
' the other holds unbroken hex. cmdSend later copies the unbroken hex into tb2, so it shows
' nothing until a read has run. Incoming serial text is appended to the same screen builder and
' shown through the UI thread.
Imports System.Text

Public Class Form1
    Private fs As System.IO.FileStream
    Private myWriter As System.IO.BinaryReader
    Private myReader As System.IO.BinaryReader
    Dim ScreenBuffer As String
    Dim ScreenBuff As StringBuilder = New StringBuilder(Short.MaxValue + 1)
    Dim SerialBuffer As String
    Dim SerialBuff As StringBuilder = New StringBuilder(Short.MaxValue + 1)
    ''' <summary>
    ''' Set only when opening the port at load succeeds; while it is False, the receive handler
    ''' closes the port after each read.
    ''' </summary>
    Private PortOpen As Boolean
    Private Loaded As Boolean


    Private Sub cmdRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRead.Click
        GetFile()

    End Sub

    Private Sub displayFile()
        tb1.Text = ScreenBuffer

    End Sub
    Private Sub GetFile()
        Dim StringBit As String
        Dim byteread As Byte
        Dim loopresult As Integer
        fs = New System.IO.FileStream("C:\testfold\reload.eeprom", IO.FileMode.Open)
        myReader = New System.IO.BinaryReader(fs)
        ScreenBuff.Clear()
        SerialBuff.Clear()


        ' Reads exactly 32768 bytes, one per pass, from index 0 through 32767 inclusive.
        For loopresult = 0 To Short.MaxValue

            StringBit = Hex(myReader.ReadByte)

            ' Hex drops leading zeros, so a byte of 10 gives "A" and is padded to "0A", keeping
            ' every byte two characters wide.
            If StringBit.Length < 2 Then
                ScreenBuff.Append("0" & StringBit)
                SerialBuff.Append("0" & StringBit)
            Else
                ScreenBuff.Append(StringBit)
                SerialBuff.Append(StringBit)
            End If

            ScreenBuff.Append(" ")

            ScreenBuffer = ScreenBuff.ToString
            SerialBuffer = SerialBuff.ToString

            ' Shows the running byte index in the window title.
            Me.Text = loopresult
            byteread += 1

            ' After every sixteenth byte a line break goes into the screen text only, while the
            ' serial text stays one unbroken run.
            If byteread = 16 Then
                byteread = 0
                ScreenBuff.Append(vbNewLine)
                ScreenBuffer = ScreenBuff.ToString
            End If

        Next

        fs.Flush()  '// Flushes what is in the buffer into the file
        fs.Close()  '// Closes the file
        myReader.Close()


        Loaded = True
        displayFile()


    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Loaded = False
        Try
            ' A failure here is swallowed, leaving PortOpen False.
            SP1.Open()
            PortOpen = True
        Catch
        End Try

    End Sub

    Private Sub cmdSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSend.Click

        fs = New System.IO.FileStream("C:\testfold\reload.eeprom", IO.FileMode.Open)
        myReader = New System.IO.BinaryReader(fs)
        Try
            tb2.Visible = False
            tb2.Text = SerialBuffer
            tb2.Visible = True

            fs.Flush()  '// Flushes what is in the buffer into the file
            fs.Close()  '// Closes the file
            myReader.Close()
        Catch ex As IO.IOException
            ' The message appears only when the port is not open.
            If Not SP1.IsOpen Then
                MsgBox("Check connection with device", , "Serial Port")
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Runs on a serial-port worker thread, so the textbox update is passed to the UI thread with
    ''' Invoke.
    ''' </summary>
    Private Sub SP1_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SP1.DataReceived
        Try

            ' Blocks until the marker arrives or ReadTimeout (3000 ms) expires; the marker is not
            ' returned. On a timeout the text so far stays in the port for the next event.
            ScreenBuff.Append(SP1.ReadTo("endofstring"))
            ' Received text joins whatever the file read left in the builder, so tb1 shows both.
            ScreenBuffer = ScreenBuff.ToString
            If PortOpen = False Then
                SP1.Close()
            End If
            Me.Invoke(New EventHandler(AddressOf getsamples))
        Catch ex As IO.IOException
            If PortOpen = False Then
                SP1.Close()
            End If
        Catch ex As TimeoutException
        End Try
    End Sub

    Private Sub getsamples()
        tb1.Text = ScreenBuffer

    End Sub


End Class
