''' <summary>
''' The rules the jobs rest on: course and distance, the alias digit, reading the course back
''' from a listed line, and the error paths of the database and network parts.
''' </summary>
<Collection("RC4")>
Public Class RuleTests
    ''' <summary>
    ''' This class shares the same program fixture as JobTests.
    ''' </summary>
    Private ReadOnly Fx As ProgramFixture
    Private ReadOnly Form As RC4.Form1

    Public Sub New(ByVal fixture As ProgramFixture)
        Fx = fixture
        Form = fixture.Form
    End Sub

    <Fact>
    Public Sub CourseDistanceGivesTheGreatCircle()
        ' The origin fields are restored in Finally, so a failing assert does not leave the shared
        ' form computing from London or Tokyo.
        Dim saved() As Double = {Form.latitudeFrom, Form.longitudeFrom}
        Dim course, distance As Double
        Try
            ' London to Tokyo and back; longitudes negated, as the callers pass them
            Form.latitudeFrom = 51.5074 : Form.longitudeFrom = 0.1278
            Form.CourseDistance(35.6762, -139.6503, course, distance)
            Assert.Equal(9558.6, distance, 1)
            ' Great-circle courses are not reciprocal. The distance is 9558.6 km both ways, yet
            ' the course back is 336.24 and not 31.73 + 180 = 211.73.
            Assert.Equal(31.73, course, 2)
            Form.latitudeFrom = 35.6762 : Form.longitudeFrom = -139.6503
            Form.CourseDistance(51.5074, 0.1278, course, distance)
            Assert.Equal(9558.6, distance, 1)
            Assert.Equal(336.24, course, 2)
        Finally
            Form.latitudeFrom = saved(0) : Form.longitudeFrom = saved(1)
        End Try
    End Sub

    ''' <summary>
    ''' The asterisk takes the prefix character at its position when that character is a digit,
    ''' otherwise "1". The alias is left as it stands when the asterisk leads, when the prefix is
    ''' too short, or when there is no asterisk.
    ''' </summary>
    <Theory>
    <InlineData("UA*", "UA9", "UA9")>
    <InlineData("UA*", "UAX", "UA1")>
    <InlineData("V*", "V5", "V5")>
    <InlineData("V*", "VK", "V1")>
    <InlineData("*A", "UA9", "*A")>
    <InlineData("UA*", "U", "UA*")>
    <InlineData("UA", "UA9", "UA")>
    Public Sub AstrCheckFillsTheAsterisk(ByVal [alias] As String, ByVal prefix As String, ByVal expected As String)
        ' The alias goes in an array because reflection writes a ByRef parameter's new value back
        ' into it, where args(0) reads it.
        Dim args() As Object = {[alias], prefix}
        Fx.CallPrivate("AstrCheck", args)
        Assert.Equal(expected, args(0))
    End Sub

    <Fact>
    Public Sub ExtractDirReadsTheCourseOfAListedLine()
        ' A listed line without a course, such as "Twinland Isle", gives −1.
        Assert.Equal(315, Fx.CallPrivate("extractDir", "Somewhere, 8900km, 315(135)"))
        Assert.Equal(-1, Fx.CallPrivate("extractDir", "Twinland Isle"))
    End Sub

    <Fact>
    Public Sub StartWithoutAPresetSendsNothing()
        Fx.Ui(Sub() Form.TbPreset.Text = "")
        Dim mark As Integer = Fx.Received().Length
        Fx.AnswerMessageBox(AddressOf Form.btnStart.PerformClick, DialogResult.OK)
        ' No START letter of any tab may follow the mark once the message box is answered.
        Assert.DoesNotMatch("[EMem]", Fx.Received().Substring(mark))
    End Sub

    <Fact>
    Public Sub ReplyThatDoesNotParseLeavesTheBearing()
        ' The reply's last digit is the flag, so "1805" shows 180. "x" does not parse and must
        ' leave 180 in place.
        Assert.Equal("180", Fx.Read(Function()
                                        Form.ModifyAzimuth("1805")
                                        Form.ModifyAzimuth("x")
                                        Return Form.lblAzimuth.Text
                                    End Function))
    End Sub

    <Fact>
    Public Sub DatabaseErrorsGiveFalse()
        Dim conn As New MySql.Data.MySqlClient.MySqlConnection
        Assert.False(RC4.DataBaseModule.Open(conn, Form.strConn.Replace("Password=", "Password=wrong")))
        Assert.True(RC4.DataBaseModule.Open(conn, Form.strConn))
        Assert.False(RC4.DataBaseModule.ExecuteNonQuery(conn, "update NoSuchTable set x = 1"))
        RC4.DataBaseModule.Close(conn)
        Dim ds As New DataSet
        ' No row matches 'QQQ', which gives False. The fixture inserted two QD rows, which gives
        ' True with 2 rows.
        Assert.False(RC4.DataBaseModule.FillTablePartial(ds, "DXCCprefix2", "*", "where prefix = 'QQQ'", Form.strConn))
        Assert.True(RC4.DataBaseModule.FillTablePartial(ds, "DXCCprefix2", "country", "where prefix = 'QD'", Form.strConn))
        Assert.Equal(2, ds.Tables("DXCCprefix2").Rows.Count)
        ' a failed select closes its connection, so the pool reuses it rather than opening more
        Dim connections = Function()
                              Using reader = Fx.Query("select count(*) from information_schema.processlist where user = substring_index(user(), '@', 1)")
                                  reader.Read()
                                  Return reader.GetInt32(0)
                              End Using
                          End Function
        Dim before As Integer = connections()
        Assert.False(RC4.DataBaseModule.FillTable(ds, "NoSuchTable", Form.strConn))
        Assert.False(RC4.DataBaseModule.FillTablePartial(ds, "NoSuchTable", "*", "", Form.strConn))
        Assert.InRange(connections(), 0, before)
    End Sub

    <Fact>
    Public Sub ConnectToNoServerGivesFalse()
        Dim client As New RC4.EventDrivenTcpClient
        Dim errors As New List(Of String)
        AddHandler client.exErr, Sub(e) errors.Add(e)
        ' Port 0 lets the system pick a free port. Stopping the listener right away leaves nothing
        ' listening there.
        Dim closed As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        closed.Start()
        Dim port As Integer = CType(closed.LocalEndpoint, Net.IPEndPoint).Port
        closed.Stop()
        Assert.False(client.connect("127.0.0.1", port))
        Assert.False(client.isConnected())
        ' The failed connect must raise exErr exactly once.
        Assert.Single(errors)
    End Sub

    <Fact>
    Public Sub ClosedPeerEndsTheReads()
        Dim client As New RC4.EventDrivenTcpClient
        Dim server As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        server.Start()
        Assert.True(client.connect("127.0.0.1", CType(server.LocalEndpoint, Net.IPEndPoint).Port))
        server.AcceptTcpClient().Close()
        server.Stop()
        ' reading on after the close would keep a processor busy
        Dim cpu As TimeSpan = Process.GetCurrentProcess().TotalProcessorTime
        Threading.Thread.Sleep(1000)
        Assert.InRange((Process.GetCurrentProcess().TotalProcessorTime - cpu).TotalMilliseconds, 0, 500)
    End Sub
End Class
