Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Jobs 1, 2, 3 and 8 over the null-modem stand-in: run under stubs/nullmodem, which makes COM100
' and COM99 in the directory the tests are started from.
Public Class SerialTests

    Shared Sub New()
        ' File.WriteAllBytes with "COM99" is a relative path, so this sets the current directory
        ' to the PWD variable. If PWD is unset, the setter gets Nothing and throws.
        Environment.CurrentDirectory = Environment.GetEnvironmentVariable("PWD")
    End Sub

    Private Shared Function StartForm() As Form1
        ' Fails here, rather than in Form1's modal "Connection Error" box, when COM100 can't open.
        Using port As New IO.Ports.SerialPort("COM100")
            ' Opened and closed again at once, so the port is free for Form1 to open.
            port.Open()
        End Using
        Dim f As New Form1
        f.Show()
        Return f
    End Function

    Private Shared Function Port(ByVal f As Form1) As Rs232
        ' moRS232 is a non-public instance property, so it is read through reflection.
        Return GetType(Form1).GetProperty("moRS232", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
    End Function

    <Fact>
    Public Sub Start_ShowsPlaceholdersAndTwoBlankLinesAndOpensCom100()
        Dim f As Form1 = StartForm()
        Try
            Assert.Equal(2, f.ImageList1.Images.Count)
            Assert.Equal(New Size(256, 36), f.ImageList1.Images(1).Size)
            Assert.Equal(2, f.ImageList2.Images.Count)
            Assert.Equal(New Size(54, 198), f.ImageList2.Images(1).Size)
            Assert.Equal(1, f.ImageList3.Images.Count)
            Assert.Equal(New Size(32, 32), f.ImageList3.Images(0).Size)
            Assert.Equal(Space(20), f.cd1.Text)
            Assert.Equal(Space(20), f.cd2.Text)
            ' Each of the nine picture boxes is expected to have an image loaded at start.
            For Each pb As PictureBox In New PictureBox() {f.PictureBox1, f.PictureBox2, f.PictureBox3, f.PictureBox4, f.PictureBox5, f.PictureBox6, f.PictureBox7, f.PictureBox8, f.PictureBox9}
                Assert.NotNull(pb.Image)
            Next
            Assert.True(Port(f).IsOpen)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ConnectionError_OpenThrowsWhenThePortIsMissing()
        Dim rs As New Rs232
        rs.Port = 101
        rs.BaudRate = 19200
        rs.DataBit = 8
        rs.StopBit = Rs232.DataStopBit.StopBit_1
        rs.Parity = Rs232.DataParity.Parity_None
        ' Open throws because COM101 cannot be opened, but moPort has already been assigned by
        ' then.
        Assert.ThrowsAny(Of Exception)(AddressOf rs.Open)
        ' Form1_Closing after a failed open
        rs.DisableEvents()
        Assert.False(rs.IsOpen)
    End Sub

    <Fact>
    Public Sub ShowWhatArrives_BytesOnCom99ReachTheLines()
        Dim f As Form1 = StartForm()
        Try
            Dim s As String = ChrW(&H1B) & "@Hello" & ChrW(&H1F) & "$" & ChrW(1) & ChrW(2) & "World"
            ' Each character becomes one byte, and every code used here is below 256.
            IO.File.WriteAllBytes("COM99", Array.ConvertAll(s.ToCharArray(), Function(c) CByte(AscW(c))))
            Dim sw As Stopwatch = Stopwatch.StartNew()
            ' Polls for up to five seconds. DoEvents lets the port's timer ticks run on this
            ' thread while it waits.
            While f.cd2.Text <> "World" & Space(15) AndAlso sw.ElapsedMilliseconds < 5000
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            End While
            Assert.Equal("Hello" & Space(15), f.cd1.Text)
            Assert.Equal("World" & Space(15), f.cd2.Text)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Close_ClosesThePort()
        Dim f As Form1 = StartForm()
        Dim rs As Rs232 = Port(f)
        f.Close()
        ' The Rs232 is fetched before Close, so its state can still be checked after the form is
        ' gone.
        Assert.False(rs.IsOpen)
    End Sub

End Class
