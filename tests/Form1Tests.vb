' Drives Form1 as a user does, each test in a new folder that holds the EEPROM file under the name
' that the program opens: under Mono, C:\testfold\reload.eeprom and COM19 are files of those names
' in the current folder. The tests of one class run one after another.
Public Class Form1Tests

    ''' <summary>
    ''' Holds 32768 bytes, since a Visual Basic array bound is the last index, and fills the EEPROM
    ''' file that each test reads back.
    ''' </summary>
    Private ReadOnly data(Short.MaxValue) As Byte

    Public Sub New()
        ' Each test gets a fresh random folder as the process-wide current folder, so files from
        ' one test never show in another.
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Directory.SetCurrentDirectory(folder)
        For i As Integer = 0 To Short.MaxValue
            ' Values run 0 to 250 and so always fit a Byte; for example, i = 300 gives 49.
            data(i) = CByte(i Mod 251)
        Next
        File.WriteAllBytes("C:\testfold\reload.eeprom", data)
    End Sub

    <Fact>
    Public Sub StartOpensForm1AndLeavesPortOpenFalseWhereNoDeviceAnswers()
        Dim shown As Form1 = Nothing
        ' Closes Form1 at the first idle moment after it shows, so that app.Run returns, and keeps
        ' the form for the assertion.
        Dim closeMainForm As EventHandler =
            Sub()
                shown = Application.OpenForms.OfType(Of Form1)().FirstOrDefault()
                If shown IsNot Nothing Then shown.Close()
            End Sub
        AddHandler Application.Idle, closeMainForm
        Try
            Dim app As New My.MyApplication
            app.Run(New String() {})
        Finally
            RemoveHandler Application.Idle, closeMainForm
        End Try
        ' Reads the private PortOpen field by reflection from the form that was closed.
        Assert.False(GetType(Form1).GetField("PortOpen", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(shown))
    End Sub

    <Fact>
    Public Sub ReadShowsTheFileAsHexSixteenBytesALineOnceOnEachClick()
        Using form As New Form1
            form.Show()
            form.cmdRead.PerformClick()
            Dim expected As New Text.StringBuilder
            For i As Integer = 0 To Short.MaxValue Step 16
                ' Gives 2048 lines such as "00 01 … 0F " plus a newline; the line at 240 wraps
                ' from FA to 00.
                expected.Append(BitConverter.ToString(data, i, 16).Replace("-", " ") & " " & vbLf)
            Next
            ' Dropping carriage returns lets CRLF and LF line ends compare equal.
            Assert.Equal(expected.ToString, form.tb1.Text.Replace(vbCr, ""))
            Assert.Equal("32767", form.Text)
            form.cmdRead.PerformClick()
            ' The same text after a second click shows that the read replaces the text rather than
            ' appending to it.
            Assert.Equal(expected.ToString, form.tb1.Text.Replace(vbCr, ""))
        End Using
    End Sub

    <Fact>
    Public Sub SendShowsNothingBeforeReadAndTheBytesAsUnbrokenHexAfter()
        Using form As New Form1
            form.Show()
            form.cmdSend.PerformClick()
            Assert.Equal("", form.tb2.Text)
            form.cmdRead.PerformClick()
            form.cmdSend.PerformClick()
            Assert.Equal(BitConverter.ToString(data).Replace("-", ""), form.tb2.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ReceivedTextShowsInTb1EachMessageOnceThoughItsMarkerComesLate()
        ' socat links two pseudo-terminals, so text written to "device" arrives at COM19, which
        ' Form1 opens.
        Using device As Process = Process.Start("socat", "pty,raw,echo=0,link=COM19 pty,raw,echo=0,link=device")
            Try
                WaitFor(Function() File.Exists("COM19") AndAlso File.Exists("device"))
                Using form As New Form1
                    form.Show()
                    File.WriteAllText("device", "ONE ")
                    Dim late As Stopwatch = Stopwatch.StartNew()
                    WaitFor(Function() late.ElapsedMilliseconds > 4000)
                    File.WriteAllText("device", "endofstring")
                    WaitFor(Function() form.tb1.Text <> "")
                    File.WriteAllText("device", "TWO endofstring")
                    WaitFor(Function() form.tb1.Text.Contains("TWO"))
                    ' The stub keeps raising DataReceived while text waits, so this checks that
                    ' each message still appears only once.
                    Assert.Equal("ONE TWO ", form.tb1.Text)
                End Using
            Finally
                device.Kill()
            End Try
        End Using
    End Sub

    ' Lets this thread handle the form's messages (Form1's Invoke among them) until done, or 10 s.
    Private Shared Sub WaitFor(ByVal done As Func(Of Boolean))
        Dim watch As Stopwatch = Stopwatch.StartNew()
        ' This returns after 10 s without an error, which leaves the assertion that follows to
        ' report the failure.
        Do Until done() OrElse watch.ElapsedMilliseconds > 10000
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

End Class
