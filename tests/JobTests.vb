''' <summary>
''' One test a job of RC4, through the running program.
''' </summary>
<Collection("RC4")>
Public Class JobTests
    Private ReadOnly Fx As ProgramFixture
    Private ReadOnly Form As RC4.Form1

    Public Sub New(ByVal fixture As ProgramFixture)
        Fx = fixture
        Form = fixture.Form
    End Sub

    ''' <summary>
    ''' Control properties are read through Fx.Read, which runs on the form's UI thread.
    ''' </summary>
    Private Function Azimuth() As String
        Return Fx.Read(Function() Form.lblAzimuth.Text)
    End Function

    ''' <summary>
    ''' Fx.Ui waits until the handler has returned, so a Listed call right after a Search sees its
    ''' result.
    ''' </summary>
    Private Sub Search(ByVal prefix As String)
        Fx.Ui(Sub()
                  Form.TbPrefix.Text = prefix
                  Fx.CallPrivate("TbPrefix_KeyDown", Form.TbPrefix, New KeyEventArgs(Keys.Enter))
              End Sub)
    End Sub

    Private Function Listed() As String()
        Return Fx.Read(Function() Form.LbPrefix.Items.Cast(Of Object).Select(Function(i) CStr(i)).ToArray())
    End Function

    <Fact>
    Public Sub PollingShowsTheBearingOfTheFirstTab()
        Fx.Ui(Sub() Form.TabCtrl.SelectedIndex = 0)
        Fx.Controller.Rotators(0).Bearing = 123
        ' Only the commands read after this mark count. A "D" seen before the bearing was set
        ' would prove nothing.
        Dim mark As Integer = Fx.Received().Length
        Fx.WaitFor("bearing 123", Function() Form.lblAzimuth.Text = "123")
        Assert.Contains("D", Fx.Received().Substring(mark))
    End Sub

    ''' <summary>
    ''' Tab 3 uses "l" to query and "j" for CCW. Turning CCW from 400 goes 390, 380, 370 in
    ''' 10-degree steps, one step per query, so a few polls still show a bearing past 360.
    ''' </summary>
    <Fact>
    Public Sub BearingPastTheOverlapTurningCcw()
        Fx.Ui(Sub() Form.TabCtrl.SelectedIndex = 3)
        Fx.Controller.Rotators(3).Bearing = 400
        Fx.Ui(AddressOf Form.btnCCW.PerformClick)
        Fx.WaitFor("CCW past 360", Function() Form.btnCCW.BackColor = Color.LimeGreen AndAlso Form.lblAz2.Visible)
        Fx.Ui(AddressOf Form.btnSTOP.PerformClick)
        Dim shown As String() = Fx.Read(Function() {Form.lblAzimuth.Text, Form.lblAz2.Text})
        Assert.Equal("(" & (CInt(shown(0)) - 360) & ")", shown(1))
        Assert.Contains("j", Fx.Received())
    End Sub

    <Fact>
    Public Sub SecondTabTurnsAndStopsItsOwnRotator()
        Dim first As Integer = Fx.Controller.Rotators(0).Bearing
        Fx.Ui(Sub() Form.TabCtrl.SelectedIndex = 1)
        Fx.Ui(AddressOf Form.btnCW.PerformClick)
        ' The text is compared with a number. This rotator starts at 0, so 20 means the CW turn
        ' has moved it through at least two queries.
        Fx.WaitFor("CW", Function() Form.btnCW.BackColor = Color.LimeGreen AndAlso Form.lblAzimuth.Text >= 20)
        Fx.Ui(AddressOf Form.btnCCW.PerformClick)
        Fx.WaitFor("CCW", Function() Form.btnCCW.BackColor = Color.LimeGreen)
        Fx.Ui(AddressOf Form.btnSTOP.PerformClick)
        Fx.WaitFor("STOP", Function() Form.btnCW.BackColor = Color.Silver AndAlso Form.btnCCW.BackColor = Color.Silver)
        Dim stopped As String = Azimuth()
        Dim mark As Integer = Fx.Received().Length
        Fx.WaitFor("two more queries", Function() Fx.Received().Substring(mark).Count(Function(c) c = "L"c) >= 2)
        Assert.Equal(stopped, Azimuth())
        Assert.Matches("I.*J.*K", Fx.Received())
        Assert.Equal(first, Fx.Controller.Rotators(0).Bearing)
    End Sub

    <Fact>
    Public Sub StartTurnsToThePreset()
        Fx.Ui(Sub()
                  Form.TabCtrl.SelectedIndex = 0
                  Form.TbPreset.Text = "45"
                  Form.btnStart.PerformClick()
              End Sub)
        Fx.WaitFor("bearing 45", Function() Form.lblAzimuth.Text = "45")
        Assert.Contains("045E", Fx.Received())
    End Sub

    ''' <summary>
    ''' The QA row sits 10 degrees due south of MyLocation. It is therefore listed at 1112 km and
    ''' course 180, and that course becomes the preset.
    ''' </summary>
    <Fact>
    Public Sub PrefixSearchWithEnter()
        Search("QA")
        Assert.Equal({"Testland, 1112km, 180(0)"}, Listed())
        Assert.Equal("180", Fx.Read(Function() Form.TbPreset.Text))
        ' "QB" points at "QA*": the digit of "QB7" fills the asterisk
        Search("QB7")
        Assert.Equal({"Testland 7, 1112km, 180(0)"}, Listed())
        ' No DXCCprefix2 row starts with "QC". The match comes from the Rangeland row of
        ' ITUprefix2 and shows only the country.
        Search("QC")
        Assert.Equal({"Rangeland"}, Listed())
        Search("QZ")
        Assert.Equal({"Unknown Prefix"}, Listed())
        ' Any key other than Enter, here F12, must empty both the list and the prefix box.
        Fx.Ui(Sub() Fx.CallPrivate("TbPrefix_KeyDown", Form.TbPrefix, New KeyEventArgs(Keys.F12)))
        Assert.Empty(Listed())
        Assert.Equal("", Fx.Read(Function() Form.TbPrefix.Text))
    End Sub

    ''' <summary>
    ''' The preset starts at 7. Index 1 is double-clicked first: that line has no course, so the
    ''' preset must stay 7, and only then does index 0 set it to 180.
    ''' </summary>
    <Fact>
    Public Sub DoubleClickSetsThePresetFromALineWithACourse()
        Fx.Ui(Sub() Form.TbPreset.Text = "7")
        Search("QD")
        Assert.Equal({"Twinland, 1112km, 180(0)", "Twinland Isle"}, Listed())
        ' Setting the selection, running the handler and reading the preset happen in one UI call.
        Dim doubleClick = Function(index As Integer) Fx.Read(Function()
                                                                  Form.LbPrefix.SelectedIndex = index
                                                                  Fx.CallPrivate("LbPrefix_DoubleClick", Form.LbPrefix, EventArgs.Empty)
                                                                  Return Form.TbPreset.Text
                                                              End Function)
        Assert.Equal("7", doubleClick(1))
        Assert.Equal("180", doubleClick(0))
    End Sub

    <Fact>
    Public Sub UpAndDownGiveTheReverseHeading()
        ' Each key gives the reverse heading: 200 − 180 = 20 and 90 + 180 = 270.
        Dim press = Function(preset As String, key As Keys) Fx.Read(Function()
                                                                          Form.TbPreset.Text = preset
                                                                          Fx.CallPrivate("TbPreset_KeyDown", Form.TbPreset, New KeyEventArgs(key))
                                                                          Return Form.TbPreset.Text
                                                                      End Function)
        Assert.Equal("20", press("200", Keys.Up))
        Assert.Equal("270", press("90", Keys.Down))
    End Sub

    <Fact>
    Public Sub MyLocationDialogShowsAndUpdatesTheRow()
        ' BeginInvoke keeps this thread free to find and drive Form2 even if the click does not
        ' return while the dialog is open.
        Form.BeginInvoke(New Action(AddressOf Form.MyLocationMToolStripMenuItem.PerformClick))
        Dim dialog As RC4.Form2 = CType(Fx.WaitForForm("Form2"), RC4.Form2)
        Assert.Equal({Fx.MyCall, CStr(Fx.Latitude), CStr(Fx.Longitude)},
                     Fx.Read(Function() {dialog.TbMyCall.Text, dialog.TbLatitude.Text, dialog.TbLongitude.Text}))
        ' BeginInvoke: an error would open a message box, which must not block this thread
        Form.BeginInvoke(New Action(Sub()
                                        dialog.TbMyCall.Text = "QQ1TEST"
                                        dialog.TbLatitude.Text = "-12.5"
                                        dialog.TbLongitude.Text = "45.25"
                                        dialog.btnUpdate.PerformClick()
                                        dialog.btnQuit.PerformClick()
                                    End Sub))
        Fx.WaitFor("the dialog to close", Function() Not dialog.Visible)
        ' MyLocation must hold exactly one row, carrying the new values.
        Using reader = Fx.Query("select MyCall, latitude, longitude from MyLocation")
            Assert.True(reader.Read())
            Assert.Equal("QQ1TEST -12.5 45.25", reader.GetString(0) & " " & reader.GetDouble(1) & " " & reader.GetDouble(2))
            Assert.False(reader.Read())
        End Using
        ' The stored row is put back so later tests measure from the location the fixture's Q rows
        ' were placed 10 degrees south of.
        Fx.Execute("replace into MyLocation (MyCall, latitude, longitude) values (@p0, @p1, @p2)", Fx.MyCall, Fx.Latitude, Fx.Longitude)
    End Sub

    <Fact>
    Public Sub CalcWritesDistanceAndCourse()
        ' as right after start: no search has filled the scratch set yet
        Fx.Ui(Sub() Form.ds = New DataSet)
        ' Zeroing the Q rows means the distance and course checked below can only have come from
        ' Calc.
        Fx.Execute("update DXCCprefix2 set distance = 0, course = 0 where prefix like 'Q%'")
        ' The click runs asynchronously, and answering Yes leads to the " and Database updated"
        ' line that the next wait looks for.
        Fx.AnswerMessageBox(AddressOf Form.CalcCToolStripMenuItem.PerformClick, DialogResult.Yes)
        Fx.WaitFor("Calc", Function() Form.LbPrefix.Items.Contains(" and Database updated"))
        Assert.Equal({"Calculation completed", " and Database updated"}, Listed())
        Using reader = Fx.Query("select country, distance, course from DXCCprefix2 where prefix = 'QD' order by country")
            Dim rows As New List(Of String)
            While reader.Read()
                rows.Add(reader.GetString(0) & " " & reader.GetInt32(1) & " " & reader.GetInt32(2))
            End While
            ' Twinland gets 1112 km at course 180. Twinland Isle, at latitude 0 and longitude 0,
            ' is expected to stay 0 0.
            Assert.Equal({"Twinland 1112 180", "Twinland Isle 0 0"}, rows)
        End Using
    End Sub
End Class
