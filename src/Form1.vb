' Main window of an antenna rotator controller. The constructor reads settings from RC4.ini,
' builds the MySQL connection string, and picks one link: a serial port if a COM port is set,
' otherwise a TCP client. Form1_Load opens that link, loads the home location and the DXCC table
' into ds2, then starts Timer1, whose ticks poll for direction. Replies from either link are
' marshalled onto the form's thread into ModifyAzimuth, which updates the labels and redraws the
' map. Prefix lookups fill LbPrefix from ds and can set the preset bearing that the Start button
' sends.
Imports System.IO
Imports MySql.Data.MySqlClient

Public Class Form1
    ''' <summary>
    ''' Built once in the constructor from the ini values, and passed to every FillTable,
    ''' FillTablePartial and Open call in this form.
    ''' </summary>
    Public strConn As String
    ''' <summary>
    ''' Scratch set shared by searchDXCC, searchITU and the recalculation menu. Each of them clears
    ''' it first, so results from one call are gone after the next.
    ''' </summary>
    Public ds As New DataSet

    ''' <summary>
    ''' Home position used by CourseDistance until Form1_Load replaces it with the MyLocation row.
    ''' Longitude here has the opposite sign to the database column, because every longitude read
    ''' from the database is multiplied by -1.
    ''' </summary>
    Public latitudeFrom As Double = 34.83880833
    Public longitudeFrom As Double = -133.69995833

    ''' <summary>
    ''' Last bearing reported by the rotator, in degrees, after ModifyAzimuth has removed the
    ''' trailing status digit. DrawGreatCircle points the cyan needle at it.
    ''' </summary>
    Private Azimuth As Integer
    Private RxBuf(1024) As Byte
    Private RxBufLength As Integer
    Private MyCommand As MySqlCommand 'with this command you can supply your query to the database 

    ''' <summary>
    ''' The leading backslash is needed because the name is appended straight to GetDirectoryName's
    ''' result, which has no trailing separator.
    ''' </summary>
    Private Const InitFileName = "\RC4.ini"
    ''' <summary>
    ''' Filled only in Form1_Load with MyLocation and DXCCprefix2. DrawCountries and the My Location
    ''' menu read it and throw if those tables never loaded.
    ''' </summary>
    Private ds2 As New DataSet

#Region "member variables for communation"
    Dim sCOM As String = ""
    Dim sIP As String = ""
    Dim sPort As String = ""
    ''' <summary>
    ''' Chooses the link SendData writes to. It is set true only when the TCP connect in the
    ''' constructor succeeds.
    ''' </summary>
    Dim bTCPIP As Boolean = False
    Public EventDrivenTcpClient1 As EventDrivenTcpClient
#End Region

    Public Sub New()
        InitializeComponent()

        Dim sr As StreamReader = Nothing
        Dim str As String
        Dim Usr As String = ""
        Dim Pss As String = ""
        Dim server As String = ""
        Dim sPath As String = ""

        Debug.Print(vbCrLf & vbCrLf & "program started: " & Now)
        'read RC4.ini file placed in the same directory with this module
        sPath = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        ' A missing RC4.ini makes this constructor throw, so the form cannot be created without
        ' the file.
        sr = New StreamReader(sPath & InitFileName)
        Debug.Print(System.Reflection.Assembly.GetExecutingAssembly.Location & InitFileName)
        Do
            str = sr.ReadLine
            If IsNothing(str) Then
                Exit Do
            End If
            ' Each line is "[KEY]:value": the key is the text before the first colon and the value
            ' everything after it. Unknown keys and lines without a colon, empty ones included, are
            ' ignored.
            If InStr(str, ":") = 0 Then
                Continue Do
            End If
            ' Example: "[USER]:ham" gives InStr 7, key Substring(0, 6) = "[USER]", value Mid(str,
            ' 8) = "ham". Only the first colon splits, so a value may itself contain colons.
            Select Case str.Substring(0, InStr(str, ":") - 1)
                Case "[USER]"
                    Usr = Mid(str, InStr(str, ":") + 1)
                Case "[PASS]"
                    Pss = Mid(str, InStr(str, ":") + 1)
                Case "[SERVER]"
                    server = Mid(str, InStr(str, ":") + 1)
                Case "[COMPORT]"
                    sCOM = Mid(str, InStr(str, ":") + 1)
                Case "[IP]"
                    sIP = Mid(str, InStr(str, ":") + 1)
                Case "[PORT]"
                    sPort = Mid(str, InStr(str, ":") + 1)
            End Select
        Loop
        sr.Close()
        ' The database name is fixed; the user, password and server come unchanged from the ini
        ' file.
        strConn = "Database=ham;User ID=" & Usr & ";Password=" & Pss & ";Data Source=" & server

        'open communication
        If (sCOM <> "") Then
            bTCPIP = False
            ' The port is only named here. Form1_Load checks that it exists and opens it.
            COMPort1.PortName = sCOM
        ElseIf (sIP <> "") And (sPort <> "") Then
            EventDrivenTcpClient1 = New EventDrivenTcpClient()

            ' Add Event handlers to the objects. 

            ' Data Received
            AddHandler EventDrivenTcpClient1.dataReceived, AddressOf _
              TcpClient_dataReceived

            ' Error Handling
            AddHandler EventDrivenTcpClient1.exErr, AddressOf _
              TcpClient_Err

            ' Success requires both IP and port. Only then does SendData use the TCP client.
            If (EventDrivenTcpClient1.connect(sIP, sPort)) Then
                bTCPIP = True
            Else
                bTCPIP = False
                MsgBox("Cannot connect to the Server")
            End If
        End If
    End Sub

    Public Sub addLine(ByVal strData As String)
    End Sub

    ''' <summary>
    ''' ReadLine blocks until a full line arrives, so each reply line is one azimuth report. Invoke
    ''' runs ModifyAzimuth on the form's thread and waits for it to finish. A read or parse failure
    ''' is only printed to the debug output.
    ''' </summary>
    Private Sub COMPort_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles COMPort1.DataReceived
        Dim strData As String
        Dim update As dataRecievedDelegate = AddressOf ModifyAzimuth

        Try
            'read data waiting in the buffer            
            strData = COMPort1.ReadLine

            Debug.Print("data received: " & strData)

            'display the data to the user            
            Me.Invoke(update, New Object() {strData})

        Catch ex As Exception
            Debug.Print(ex.Message & vbCrLf & "RxBufLength = " & RxBufLength.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Takes the same path as the serial handler: each string raised by the TCP client goes through
    ''' Invoke into ModifyAzimuth on the form's thread.
    ''' </summary>
    Public Sub TcpClient_dataReceived(ByVal dataStr As String)
        Dim update As dataRecievedDelegate = AddressOf ModifyAzimuth

        'display the data to the user

        Me.Invoke(update, New Object() {dataStr})
    End Sub

    Public Sub TcpClient_Err(ByVal errmsg As String)
        Debug.Print("Error: " & errmsg)

    End Sub

    ''' <summary>
    ''' Switches the four command buttons together, so they are always in the same state.
    ''' </summary>
    Private Sub EnableOperation()
        btnCW.Enabled = True
        btnCCW.Enabled = True
        btnSTOP.Enabled = True
        btnStart.Enabled = True
    End Sub

    Private Sub DisableOperation()
        btnCW.Enabled = False
        btnCCW.Enabled = False
        btnSTOP.Enabled = False
        btnStart.Enabled = False
    End Sub
    ''' <summary>
    ''' The order matters: open the link first, then load the database tables, then start the
    ''' polling timer, so ticks never fire before setup has been tried.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim ComPortExists = My.Computer.Ports.SerialPortNames

        Try
            If (bTCPIP) Then
                If EventDrivenTcpClient1.isConnected = False Then
                    Me.Close()
                End If
            Else
                If (sCOM <> "") Then
                    ' Checking the system's port list before Open avoids the exception Open would
                    ' throw for a port that is not present.
                    If (ComPortExists.Contains(COMPort1.PortName) = True) Then
                        If COMPort1.IsOpen Then
                            MessageBox.Show(COMPort1.PortName + " is already OPENED", "error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Me.Close()
                        Else
                            COMPort1.Open()
                        End If
                    Else
                        MsgBox(COMPort1.PortName + " is not available")
                        Me.Close()
                    End If
                Else
                    MsgBox("Both SIO and IP are not available")
                    Me.Close()
                End If
            End If
        Catch ex As Exception
            Debug.Print(ex.Message + " in Form1_Load")
            Me.Close()
        End Try

        Debug.Print(vbCrLf & vbCrLf & "program started " & Now)
        LbPrefix.Items.Clear()

        Try
            ' Only row 0 of MyLocation is used as the home position.
            If (FillTable(ds2, "MyLocation", strConn)) Then
                '読み込むのは1レコードのみなので，明示的にrows（0）となっている
                latitudeFrom = CDbl(ds2.Tables("MyLocation").Rows(0).Item("latitude"))
                ' Negated, matching the negation applied to every destination longitude before
                ' CourseDistance is called.
                longitudeFrom = CDbl(ds2.Tables("MyLocation").Rows(0).Item("longitude") * (-1.0))
                Debug.Print("lat = " & latitudeFrom.ToString)
                Debug.Print("lon = " & longitudeFrom.ToString)
            Else
                MsgBox("Database MyLocation is not found")
            End If
            ' This copy in ds2 feeds only the map plot. Prefix searches query the table again into
            ' ds.
            If (Not FillTable(ds2, "DXCCprefix2", strConn)) Then
                MsgBox("Database DXCCprefix2 is not found")
            End If
        Catch ex As Exception
            ' Any exception in this block lands here, including one from the DXCCprefix2 load, and
            ' resets home to 0,0.
            MsgBox("Invalid Data in the Mylocation table")
            latitudeFrom = 0.0D
            longitudeFrom = 0.0D
        End Try

        ' Started last, so polling begins only after the link and the data have been set up.
        Timer1.Enabled = True

    End Sub
    ''' <summary>
    ''' Fills the "*" placeholder in an alias with the digit from the typed prefix. A 2-character
    ''' prefix supplies its second character, a longer one its third, and "1" is used when that
    ''' character is not a digit. Example: prefix "K4" and alias "W*" give "W4"; prefix "9X2" has
    ''' "2" as its third character and gives a digit too. A "*" at index 0 is left as it is, because
    ''' intPos must be greater than 0.
    ''' </summary>
    Private Sub AstrCheck(ByRef strAlias As String, ByVal prefix As String)
        Dim prefixChar As Char() = prefix.ToCharArray
        Dim intPos As Integer

        intPos = strAlias.IndexOf("*")

        'if the prefix is past prefix style, Let's substitute the digit for second
        'character of the prefix for the asperisk in alias
        If (intPos > 0) And (prefix.Length >= 2) Then
            If prefix.Length = 2 Then
                '"5M" case
                If Char.IsNumber(prefixChar(1)) Then
                    strAlias = strAlias.Replace("*"c, prefixChar(1))
                Else
                    'prefix is "4X" case
                    strAlias = strAlias.Replace("*"c, "1"c)
                End If
            ElseIf prefix.Length >= 3 Then
                '"9A1" case
                If Char.IsNumber(prefixChar(2)) Then
                    strAlias = strAlias.Replace("*"c, prefixChar(2))
                Else
                    '"9X2" case
                    strAlias = strAlias.Replace("*"c, "1"c)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Spherical law of cosines on a 6371 km sphere for distance, and the initial great-circle
    ''' bearing for course. Longitudes arrive west-positive, so lon1 - lon2 is the usual eastward
    ''' difference. Example: home 0,0 and target 0 N 90 E (passed as -90) give P = 90°, course 90
    ''' and distance about 10008 km. Callers pass Integer variables ByRef, so results come back
    ''' rounded to whole kilometres and degrees.
    ''' </summary>
    Public Sub CourseDistance(ByVal latitudeTo As Double, ByVal longitudeTo As Double, ByRef course As Double, ByRef distance As Double)
        ' http://www.megasoft.co.jp/mkpoint/tech/vbnet.def.rad.deg.2.htm
        Dim lon1 As Double = longitudeFrom * System.Math.PI / 180.0D
        Dim lat1 As Double = latitudeFrom * System.Math.PI / 180.0D
        Dim lon2 As Double = longitudeTo * System.Math.PI / 180.0D
        Dim lat2 As Double = latitudeTo * System.Math.PI / 180.0D
        Dim P As Double

        P = lon1 - lon2
        distance = 6371.0D * System.Math.Acos(System.Math.Sin(lat1) * System.Math.Sin(lat2) + System.Math.Cos(lat1) * System.Math.Cos(lat2) * System.Math.Cos(P))
        course = System.Math.Atan2(System.Math.Sin(P) * System.Math.Cos(lat2), System.Math.Cos(lat1) * System.Math.Sin(lat2) - System.Math.Sin(lat1) * System.Math.Cos(lat2) * System.Math.Cos(P))
        course = 180.0D * course / System.Math.PI
        ' Atan2 returns -180..180. Negative bearings are wrapped, for example -45 becomes 315.
        If course < 0.0D Then
            course = 360.0D + course
        End If
    End Sub
    ''' <summary>
    ''' Looks up an exact DXCC prefix. It returns -1 when no row matches, 1 when row 0 carries an
    ''' alias (the alias is returned through aliasPrefix and nothing is listed), and 0 when the
    ''' alias is empty, in which case every matching row is added to LbPrefix. Only row 0's alias
    ''' decides the outcome.
    ''' </summary>
    Private Function searchDXCC(ByVal prefix As String, ByRef aliasPrefix As String) As Integer
        '  SEARCH: First search type 1, 2 digit prefix， if hit then display course & DXCC info stop search.
        '         Else if the prefix is past prefix type, modify alias with the second char of the prefix

        Dim strPrefix As String
        Dim course As Integer
        Dim distance As Integer
        Dim temp, i, j As Integer

        ds.Clear()
        ' EscapeString keeps quotes in the typed text from ending the SQL string literal.
        strPrefix = "where prefix = '" & MySqlHelper.EscapeString(prefix) & "'"
        If (FillTablePartial(ds, "DXCCprefix2", "*", strPrefix, strConn)) Then
            '読み込むのは1レコードのみなので，明示的にrows（0）となっている
            aliasPrefix = ds.Tables("DXCCprefix2").Rows(0).Item("alias")
            Debug.Print("search DXCC by " & prefix & ", alias is " & aliasPrefix)

            If aliasPrefix = "" Then
                '   if found prefixes at DXCC, 
                '   use ALL the prefixes to search DXCC table (for 3rd extra digit prefix)
                j = ds.Tables("DXCCprefix2").Rows.Count
                For i = 0 To j - 1
                    ' A row whose latitude and longitude are both 0 counts as having no location,
                    ' so only its country name is listed.
                    If (ds.Tables("DXCCprefix2").Rows(i).Item("longitude") <> 0) Or (ds.Tables("DXCCprefix2").Rows(i).Item("latitude") <> 0) Then
                        Call CourseDistance(CDbl(ds.Tables("DXCCprefix2").Rows(i).Item("latitude")), _
                                            CDbl(ds.Tables("DXCCprefix2").Rows(i).Item("longitude") * (-1)), _
                                            course, distance)

                        ' Reciprocal bearing, for example course 300 gives 480, then 120. The line
                        ' format "country, Nkm, C(T)" is what extractDir later parses.
                        temp = course + 180 '+180 to indicate the beam direction
                        If temp >= 360 Then
                            temp = temp - 360
                        End If
                        LbPrefix.Items.Add(ds.Tables("DXCCprefix2").Rows(i).Item("country") & ", " & distance.ToString & "km, " & course.ToString & "(" & temp.ToString & ")")
                    Else
                        LbPrefix.Items.Add(ds.Tables("DXCCprefix2").Rows(i).Item("country"))
                    End If
                Next i
                searchDXCC = 0
            Else
                searchDXCC = 1
                '  SEARCH: if no matching in step 2 or exceptional case, We search alias.
                '   if found, use alias prefies
            End If
        Else
            searchDXCC = -1
            Debug.Print("search DXCC by " & prefix & ", but no entry in the DXCC table")
        End If

    End Function

    ''' <summary>
    ''' Packs the first three characters into one number, Asc(c1)*10000 + Asc(c2)*100 + Asc(c3), and
    ''' finds the ITU range whose start..stop contains it. Example: "JA0" gives 740000 + 6500 + 48 =
    ''' 746548. At least three characters are required, so callers append "0". Returns 1 with an
    ''' alias, 0 after listing the country, and -1 after listing "Unknown Prefix".
    ''' </summary>
    Private Function searchITU(ByVal strPrefix As String, ByRef aliasPrefix As String) As Integer
        ' SEARCH: search USA, UA9/0, VK9, VU7

        Dim start As Integer

        ds.Clear()
        ' Substring(2, 1) throws for input shorter than three characters.
        start = Asc(strPrefix) * 10000 + (Asc(strPrefix.Substring(1, 1)) * 100) + Asc(strPrefix.Substring(2, 1))

        Dim strPrefix2 As String = "where start <= " & start & " and stop >= " & start
        If (FillTablePartial(ds, "ITUprefix2", "country, alias", strPrefix2, strConn)) Then
            '読み込むのは1レコードのみなので，明示的にrows（0）となっている
            aliasPrefix = ds.Tables("ITUprefix2").Rows(0).Item("alias")
            Debug.Print("search ITU by " & strPrefix & ", alias is " & aliasPrefix)

            If aliasPrefix <> "" Then
                searchITU = 1
            Else
                LbPrefix.Items.Add(ds.Tables("ITUprefix2").Rows(0).Item("country"))
                searchITU = 0
            End If
        Else
            LbPrefix.Items.Add("Unknown Prefix")
            searchITU = -1
            Debug.Print("search ITU by " & strPrefix & ", but no entry in the ITU table")

        End If


    End Function
    ''' <summary>
    ''' Enter clears the list and searches only when the text is 2 or 3 characters long. The DXCC
    ''' table is tried first. A returned alias has its "*" filled and is searched again in DXCC.
    ''' When that alias search misses, it falls back to ITU with the alias padded. Other lengths
    ''' leave the list empty.
    ''' </summary>
    Private Sub TbPrefix_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TbPrefix.KeyDown
        Dim aliasStr As String = ""
        Dim itu As String
        Dim str As String = ""
        Dim hit As Integer

        Select Case e.KeyCode
            Case Keys.Enter 'enter key is pressed; time for search!
                LbPrefix.Items.Clear()
                '3) Search Prefix with 2 digits (Preferably a DXCC Prefix).
                '2) By character length of the Prefix
                '   with 1 digit (Should be an ITU Prefix). After finding,
                '   check if it is list in DXCC, too

                If TbPrefix.Text.Length = 2 Then
                    ' A 2-character miss in DXCC (-1) goes to ITU with a trailing "0". Result 0
                    ' means the rows are already listed.
                    hit = searchDXCC(TbPrefix.Text, aliasStr)
                    If hit > 0 Then
                        AstrCheck(aliasStr, TbPrefix.Text)
                        str = aliasStr
                        If searchDXCC(str, aliasStr) < 0 Then
                            searchITU(str & "0", itu)
                        End If
                    ElseIf hit < 0 Then
                        'not found in DXCC database with 2 digits
                        hit = searchITU(TbPrefix.Text & "0", aliasStr)
                        If hit > 0 Then
                            AstrCheck(aliasStr, TbPrefix.Text)
                            str = aliasStr
                            If searchDXCC(str, aliasStr) < 0 Then
                                searchITU(str & "0", itu)
                            End If
                        End If
                    End If
                ElseIf TbPrefix.Text.Length = 3 Then
                    'Search with 3 digits (DXCC with extra Number–Suffix digit). 
                    'Ignore if found (go to the next step 4), otherwise go to the next step.
                    'Search with 2 digits of the first 2 characters of the Prefix 
                    'in the Prefix (Mostly Exceptional-Alias prefixé, prefixes which 
                    'replaces the number-suffix by number 1 like JA1==>JA, KH6==>KH, HS0==>HS).
                    'Success (go to the next step)


                    '4) By character length of the Prefix (should be an 
                    'ITU Prefix). First search with 1 digit. If the ITU Prefix is not 
                    'found, proceed to the step 5, otherwise do a second search in the 
                    'DXCC Prefix field with this one character prefix.
                    '5) Search with a number '0" after 1 digit of ITU.
                    '6) status ( enable two push button.  CW CCW STOP START)

                    'Step 3
                    hit = searchDXCC(TbPrefix.Text, aliasStr)
                    ' The full 3-character prefix is not in DXCC, so its first two characters are
                    ' tried next.
                    If hit < 0 Then
                        '    Search with 2 digits of the first 2 characters of the Prefix 
                        hit = searchDXCC(TbPrefix.Text.Substring(0, 2), aliasStr)
                        If hit > 0 Then
                            '.  Success (go to the next step)
                            AstrCheck(aliasStr, TbPrefix.Text)
                            str = aliasStr
                            If searchDXCC(str, aliasStr) < 0 Then
                                ' Pads and then cuts to the three characters searchITU reads.
                                ' Example: alias "JA" becomes "JA0".
                                str = str & "0"
                                str = str.Substring(0, 3)
                                searchITU(str, itu)
                            End If
                        ElseIf hit < 0 Then
                            'not found in DXCC database with 2 digits
                            'Search with 1 digit after the first 2 characters of the Prefix 
                            '   with a number '0" after 1 digit of ITU.
                            hit = searchITU(TbPrefix.Text & "0", aliasStr)
                            If hit > 0 Then
                                AstrCheck(aliasStr, TbPrefix.Text)
                                str = aliasStr
                                If searchDXCC(str, aliasStr) < 0 Then
                                    'step 4 or 5
                                    str = str & "0"
                                    str = str.Substring(0, 3)
                                    searchITU(str, itu)
                                End If
                            End If
                        End If
                    ElseIf hit > 0 Then
                        'found in DXCC database
                        str = aliasStr
                        ' A direct 3-character hit that has an alias searches that alias without
                        ' AstrCheck, so any "*" in it stays.
                        hit = searchDXCC(str, aliasStr)
                    End If
                End If

                ' Exactly one line is needed. setPresetValue ignores a line without "km, ", such
                ' as a country-only line or "Unknown Prefix".
                If LbPrefix.Items.Count = 1 Then
                    'if the only one entry hit, strore its location into the Preset TextBox
                    ' set preset value if there is only hit
                    setPresetValue(CStr(LbPrefix.Items(0)))
                End If

            Case Keys.F12
                '   Status: have listboxes and buttons of CW CCW STOP START
                TbPrefix.Text = ""
                LbPrefix.Items.Clear()
        End Select
    End Sub

    Private Sub TbPrefix_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TbPrefix.KeyPress
        ' Marking Enter and Escape as handled stops the text box from beeping, since KeyDown
        ' already acts on Enter.
        If e.KeyChar = ChrW(Keys.Return) Or e.KeyChar = ChrW(Keys.Escape) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Recomputes distance and course from the home position for every DXCC row that has a
    ''' location, and writes them back one UPDATE at a time on a single open connection. The map
    ''' keeps plotting the ds2 copy loaded in Form1_Load.
    ''' </summary>
    Private Sub CalcCToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalcCToolStripMenuItem.Click

        Dim conn As New MySql.Data.MySqlClient.MySqlConnection
        Dim sQuery As String
        Dim id As Integer
        Dim lng As Double
        Dim lat As Double
        Dim distance As Integer
        Dim course As Integer

        If MessageBox.Show("Do you want to Calculate Distance and Course for every DXCC Entity from your location?", "Are you sure?", _
                            MessageBoxButtons.YesNo) = vbNo Then
            Exit Sub
        End If

        LbPrefix.Items.Clear()
        If Not Open(conn, strConn) Then
            MsgBox("can not open the connection to " & strConn)
            Exit Sub
        End If

        ds.Clear()
        If FillTable(ds, "DXCCprefix2", strConn) Then
            For i As Integer = 0 To ds.Tables("DXCCprefix2").Rows.Count() - 1
                lat = CDbl(ds.Tables("DXCCprefix2").Rows(i).Item("latitude"))
                lng = CDbl(ds.Tables("DXCCprefix2").Rows(i).Item("longitude"))
                ' Rows at 0,0 are skipped and keep their stored distance and course.
                If (lat <> 0) Or (lng <> 0) Then
                    CourseDistance(lat, lng * (-1), course, distance)
                    id = ds.Tables("DXCCprefix2").Rows(i).Item("id")
                    sQuery = "update DXCCprefix2 set distance = '" & distance.ToString & "', " & _
                             "course = '" & course.ToString & "' " & _
                             "where id = '" & id.ToString & "';"
                    ExecuteNonQuery(conn, sQuery)
                End If
            Next i
        End If
        ' Qualified with the module name so the call is not taken as the form's own Close.
        DataBaseModule.Close(conn)
        LbPrefix.Items.Add("Calculation completed")
        LbPrefix.Items.Add(" and Database updated")

    End Sub
    ''' <summary>
    ''' Turns a compass bearing (0 is north, clockwise) into a point at the given radius. theta = 90
    ''' - angle, and Y is subtracted because screen Y grows downward. Example: angle 0 gives theta
    ''' 90, straight above the centre; angle 90 gives theta 0, to the right.
    ''' </summary>
    Private Sub endpoint(ByVal radius As Integer, ByVal angle As Integer, ByVal center As Point, ByRef ep As Point)

        'convert angle (north=0, clockwise) to that of a unit circle (east = 0, counter-clockwise)
        Dim theta As Integer
        theta = (angle - 90) * -1

        ep.X = center.X + radius * Math.Cos(Math.PI * theta / 180)
        ep.Y = center.Y - radius * Math.Sin(Math.PI * theta / 180)
    End Sub
    ''' <summary>
    ''' Azimuthal equidistant plot. Half the Earth's circumference, π × 6371 ≈ 20015 km, maps to the
    ''' disk's rim, rad_s. Example: 10008 km lands at about half the radius. Each place is drawn as
    ''' a 2×2 square coloured by continent code, and unknown codes are drawn black.
    ''' </summary>
    Private Sub PlotPoint(ByRef g As Graphics, ByVal dis As Integer, ByVal angle As Integer, ByRef cont As String)
        'plot the destination position by continent name
        'AS()(pink), EU(green), AF(maroon), NA(olive), SA(red), OC(navy)
        'convert angle (north=0, clockwise) to that of a unit circle (east = 0, counter-clockwise)
        Dim theta As Integer
        theta = (angle - 90) * -1

        Dim ORG As Point
        Dim ep As New Point()
        Dim radius As Double
        Dim rad_s As Integer
        ORG = New Point(PbGreatCircle.Width / 2, PbGreatCircle.Height / 2)
        rad_s = (PbGreatCircle.Width - 70) / 2

        radius = (dis * rad_s) / (6371.0 * Math.PI)
        ep.X = ORG.X + radius * Math.Cos(Math.PI * theta / 180)
        ep.Y = ORG.Y - radius * Math.Sin(Math.PI * theta / 180)

        If cont = "AS" Then
            g.FillRectangle(Brushes.Pink, ep.X, ep.Y, 2, 2)
        ElseIf cont = "EU" Then
            g.FillRectangle(Brushes.Green, ep.X, ep.Y, 2, 2)
        ElseIf cont = "AF" Then
            g.FillRectangle(Brushes.Maroon, ep.X, ep.Y, 2, 2)
        ElseIf cont = "NA" Then
            g.FillRectangle(Brushes.Olive, ep.X, ep.Y, 2, 2)
        ElseIf cont = "SA" Then
            g.FillRectangle(Brushes.Red, ep.X, ep.Y, 2, 2)
        ElseIf cont = "OC" Then
            g.FillRectangle(Brushes.Navy, ep.X, ep.Y, 2, 2)
        Else
            g.FillRectangle(Brushes.Black, ep.X, ep.Y, 2, 2)
        End If
    End Sub

    ''' <summary>
    ''' Rows with distance 0 are skipped, meaning never calculated. This requires that ds2 holds
    ''' DXCCprefix2 from Form1_Load.
    ''' </summary>
    Private Sub DrawCountries(ByRef g As Graphics)
        For idx As Integer = 0 To ds2.Tables("DXCCprefix2").Rows.Count() - 1
            If ds2.Tables("DXCCprefix2").Rows(idx).Item("distance") <> 0 Then
                PlotPoint(g, ds2.Tables("DXCCprefix2").Rows(idx).Item("distance"), _
                          ds2.Tables("DXCCprefix2").Rows(idx).Item("course"), _
                          ds2.Tables("DXCCprefix2").Rows(idx).Item("continent"))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds a new bitmap on each call, layered in this order: outer ring, inner disk, 10° and 30°
    ''' ticks, labels, country dots, the azimuth needle, then the preset line. A square picture box
    ''' is assumed, which Form1_Resize keeps.
    ''' </summary>
    Private Sub DrawGreatCircle()
        Dim bm As Bitmap
        Dim g As Graphics
        Dim ORG, Ep, mini_EP As Point
        Dim radius, angle, rate As Integer
        Dim Epp(12) As Point

        Dim drawFont As New Font("MS UI Gothic Bold", 14)

        bm = New Bitmap(Me.PbGreatCircle.Width, Me.PbGreatCircle.Height)
        g = Graphics.FromImage(bm)
        ORG = New Point(PbGreatCircle.Width / 2, PbGreatCircle.Height / 2)
        ' Same value as rad_s in PlotPoint and the same size as rEllipse, so dots, ticks and the
        ' disk share one scale.
        radius = (PbGreatCircle.Width - 70) / 2
        Ep = New Point()
        mini_EP = New Point()
        Dim PP As New Pen(Color.Black, 5) 'sets the pen that will be used to draw on the bitmap (bm) the color and pen width
        Dim P As Pen = New Pen(Color.Black, 3)
        Dim pen_pointer As Pen = New Pen(Color.Cyan, 11)
        Dim pen_preset As Pen = New Pen(Color.Red, 2)

        Dim EOpen As New Rectangle(2, 2, (PbGreatCircle.Width - 4), (PbGreatCircle.Height - 4))
        Dim rEllipse As New Rectangle(35, 35, (PbGreatCircle.Width - 70), (PbGreatCircle.Height - 70))
        g.FillEllipse(Brushes.PapayaWhip, EOpen)
        g.DrawEllipse(Pens.Black, EOpen)
        g.FillEllipse(Brushes.Azure, rEllipse) 'fill ellipse with a color
        g.DrawEllipse(Pens.Black, rEllipse)

        'draw 10 degree spoke
        For angle = 0 To 359 Step 10
            Call endpoint(radius - 20, angle, ORG, mini_EP)
            Call endpoint(radius - 2, angle, ORG, Ep)
            g.DrawLine(P, mini_EP, Ep)
        Next

        'draw 30 degree spoke
        rate = 0
        ' Twelve 30° steps fill Epp(0) to Epp(11), which the labels below use.
        For angle = 0 To 359 Step 30
            Call endpoint(radius - 30, angle, ORG, mini_EP)
            Call endpoint(radius, angle, ORG, Ep)
            Epp(rate) = Ep
            rate = rate + 1
            g.DrawLine(PP, mini_EP, Ep)
        Next

        ' The fixed offsets move each label outward from the rim according to its direction.
        g.DrawString("0", drawFont, Brushes.Blue, Epp(0).X - 8, Epp(0).Y - 24)
        g.DrawString("30", drawFont, Brushes.Blue, Epp(1).X - 4, Epp(1).Y - 22)
        g.DrawString("60", drawFont, Brushes.Blue, Epp(2).X, Epp(2).Y - 18)
        g.DrawString("90", drawFont, Brushes.Blue, Epp(3).X + 2, Epp(3).Y - 12)
        g.DrawString("120", drawFont, Brushes.Blue, Epp(4).X - 2, Epp(4).Y - 6)
        g.DrawString("150", drawFont, Brushes.Blue, Epp(5).X - 8, Epp(5).Y)
        g.DrawString("180", drawFont, Brushes.Blue, Epp(6).X - 18, Epp(6).Y + 2)
        g.DrawString("210", drawFont, Brushes.Blue, Epp(7).X - 28, Epp(7).Y)
        g.DrawString("240", drawFont, Brushes.Blue, Epp(8).X - 34, Epp(8).Y - 6)
        g.DrawString("270", drawFont, Brushes.Blue, Epp(9).X - 36, Epp(9).Y - 12)
        g.DrawString("300", drawFont, Brushes.Blue, Epp(10).X - 34, Epp(10).Y - 18)
        g.DrawString("330", drawFont, Brushes.Blue, Epp(11).X - 28, Epp(11).Y - 22)

        'draw bean pointer on unit circle
        DrawCountries(g)

        Call endpoint(radius - 35, Azimuth, ORG, Ep)
        g.DrawLine(pen_pointer, ORG, Ep)

        ' A thin white line over the wide cyan one gives the needle a light centre.
        g.DrawLine(Pens.White, ORG, Ep)

        If (TbPreset.Text.Length > 0) Then
            Dim preset As Integer
            ' Non-numeric preset text throws here. When called from ModifyAzimuth, that handler
            ' catches it and the map is not redrawn.
            preset = Integer.Parse(TbPreset.Text)
            Call endpoint(radius, preset, ORG, Ep)
            g.DrawLine(pen_preset, ORG, Ep)
        End If

        'release resource
        drawFont.Dispose()
        PP.Dispose()
        P.Dispose()
        pen_pointer.Dispose()
        pen_preset.Dispose()
        g.Dispose()
        ' the bitmap of the previous drawing is no longer shown
        If PbGreatCircle.Image IsNot Nothing Then
            PbGreatCircle.Image.Dispose()
        End If
        PbGreatCircle.Image = bm
    End Sub
    ''' <summary>
    ''' Reads the course number from a LbPrefix line. Example: "X, 9000km, 45(225)" takes the text
    ''' between "km, " and "(", which is "45". It returns -1 when either marker is missing or the
    ''' number fails to parse.
    ''' </summary>
    Private Function extractDir(ByVal str As String) As Integer
        Dim i As Integer
        Dim pos As Integer

        extractDir = -1
        Try
            i = str.IndexOf("km, ")
            pos = str.IndexOf("(")
            If (i > 0) And (pos > 0) Then
                str = str.Substring(0, pos)
                str = str.Substring(i + 4)
                extractDir = Integer.Parse(str)
            End If
        Catch ex As Exception
            Debug.Print(ex.ToString & " in extractDir")
        End Try
    End Function
    ''' <summary>
    ''' Only a non-negative bearing is accepted. Redrawing then shows the red preset line.
    ''' </summary>
    Private Sub setPresetValue(ByVal strLbLine As String)
        Dim preset As Integer

        preset = extractDir(strLbLine)
        If preset >= 0 Then
            TbPreset.Text = preset.ToString()
            Call DrawGreatCircle()
        End If
    End Sub

    Private Sub LbPrefix_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LbPrefix.DoubleClick
        setPresetValue(CStr(LbPrefix.SelectedItem))
    End Sub

    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim bsize As Size
        Dim Xp As Integer
        Dim Yp As Integer

        ' Keeps the picture box square, with a side equal to the smaller of the width left beside
        ' Panel1 (less 20) and Panel1's height. No redraw happens here.
        Xp = Me.Size.Width - Panel1.Size.Width - 20
        Yp = Panel1.Size.Height
        If Xp > Yp Then
            Xp = Yp
        Else
            Yp = Xp
        End If

        bsize.Width = Xp
        bsize.Height = Yp

        PbGreatCircle.Size = bsize
    End Sub

    Private Sub MyLocationMToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyLocationMToolStripMenuItem.Click
        ' Row 0 of MyLocation must exist in ds2, or this throws.
        Form2.TbMyCall.Text = ds2.Tables("MyLocation").Rows(0).Item("MyCall")
        Form2.TbLatitude.Text = ds2.Tables("MyLocation").Rows(0).Item("latitude")
        Form2.TbLongitude.Text = ds2.Tables("MyLocation").Rows(0).Item("longitude")
        Form2.ShowDialog()
    End Sub

    ''' <summary>
    ''' Each command table is indexed by the selected tab, so TabCtrl may have at most four tabs
    ''' (0–3) before the lookup throws.
    ''' </summary>
    Private Function DIR_command() As String
        Dim commands() As String = {"D", "L", "d", "l"}
        DIR_command = commands(TabCtrl.SelectedIndex)
    End Function

    ''' <summary>
    ''' Each tick sends the direction command for the current tab. The rotator's reply comes back
    ''' through the DataReceived handlers.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        SendData(DIR_command)
    End Sub
    Public Sub ModifyAzimuth(ByVal strAzimuth As String)
        Dim remainder As Integer
        Dim str As String = ""
        Dim temp2 As Integer

        '(12345) : return = 0, tenth = 1, hundred = 2, thousand = 3, tenthousand = 4
        Try
            ' The last digit is a status code and the rest is the bearing. Example: "2701" gives
            ' Azimuth 270 and status 1, so CW turns green. "4052" gives 405, status 2 and label
            ' "(45)". Text that is not a number throws, and nothing on screen changes.
            Azimuth = Int32.Parse(strAzimuth)
            remainder = Azimuth Mod 10
            Azimuth \= 10
            lblAzimuth.Text = Azimuth.ToString()

            If Azimuth >= 360 Then
                temp2 = Azimuth - 360
                lblAz2.Text = "(" & temp2.ToString & ")"
                lblAz2.Visible = True
            Else
                lblAz2.Visible = False
            End If
            If remainder = 1 Then
                btnCW.BackColor = Color.LimeGreen
                btnCCW.BackColor = Color.Silver
            ElseIf remainder = 2 Then
                btnCCW.BackColor = Color.LimeGreen
                btnCW.BackColor = Color.Silver
            Else
                btnCW.BackColor = Color.Silver
                btnCCW.BackColor = Color.Silver
            End If
            'display communication data in the textbox (demo purpose)
            TxbRx.AppendText(strAzimuth & vbCrLf)
            ' Within 1000 characters of MaxLength, Mid keeps the text from position MaxLength/2
            ' onward, dropping roughly the first half.
            If Len(TxbRx.Text) > (TxbRx.MaxLength - 1000) Then
                'data is now too long : Truncate 
                str = Mid(TxbRx.Text, TxbRx.MaxLength / 2, Len(TxbRx.Text))
                TxbRx.Text = str
            End If

            Call DrawGreatCircle()
        Catch ex As Exception
            Debug.Print(ex.Message + "in ModifyAzimuth")
        End Try

    End Sub

    Private Function CW_command() As String
        Dim commands() As String = {"A", "I", "a", "i"}
        CW_command = commands(TabCtrl.SelectedIndex)
    End Function

    Private Sub btnCW_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCW.Click
        SendData(CW_command)
    End Sub

    Private Function CCW_command() As String
        Dim commands() As String = {"B", "J", "b", "j"}
        CCW_command = commands(TabCtrl.SelectedIndex)
    End Function

    Private Sub btnCCW_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCCW.Click
        SendData(CCW_command)
    End Sub

    Private Function STOP_command() As String
        Dim commands() As String = {"C", "K", "c", "k"}
        STOP_command = commands(TabCtrl.SelectedIndex)
    End Function
    Private Sub btnSTOP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSTOP.Click
        SendData(STOP_command)
    End Sub

    Private Function START_command() As String
        Dim commands() As String = {"E", "M", "e", "m"}
        START_command = commands(TabCtrl.SelectedIndex)
    End Function
    Private Sub btnStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Try
            Dim preset As Integer
            preset = Integer.Parse(TbPreset.Text)
            ' D3 pads to three digits before the command letter, for example 45 becomes "045"
            ' followed by the tab's letter.
            SendData(preset.ToString("D3") & START_command)
        Catch ex As Exception
            MsgBox("Invalid Preset Value")
            Debug.Print(ex.Message + "in btnPrest")
        End Try
    End Sub

    Private Sub EixtXToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EixtXToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub TbPreset_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TbPreset.KeyDown
        Dim preset As Integer

        Try
            If (TbPreset.Text.Length > 0) Then
                preset = Integer.Parse(TbPreset.Text)
                Select Case e.KeyCode
                    Case Keys.Up, Keys.Down
                        ' Up or Down flips to the reciprocal bearing: 200 becomes 20, 30 becomes
                        ' 210, and 180 becomes 360. The map shows the change at the next redraw.
                        If preset > 180 Then
                            preset = preset - 180
                        Else
                            preset = preset + 180
                        End If
                        TbPreset.Text = preset.ToString
                End Select
            End If
        Catch ex As Exception
            Debug.Print("exception in TbPreset_KeyDown: " & ex.Message)
        End Try
    End Sub

    Private Sub AboutAToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutAToolStripMenuItem.Click
        MsgBox("RC4" & vbCrLf _
             & "  version 2.0  2014.3.10")
    End Sub
    ''' <summary>
    ''' Messages go out as given on the serial port; the TCP client adds CR LF.
    ''' </summary>
    Private Sub SendData(ByVal msg As String)
        If (bTCPIP) Then
            EventDrivenTcpClient1.sendMessage(msg)
        Else
            COMPort1.Write(msg)
        End If
    End Sub

    Public Delegate Sub ModifyAzimuthLabel()
    ''' <summary>
    ''' Matches ModifyAzimuth's signature, so both receive handlers can pass it to Invoke.
    ''' </summary>
    Delegate Sub dataRecievedDelegate(str As String)

End Class
