Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports MySql.Data.MySqlClient

''' <summary>
''' Starts RC4 as the program itself does (My.Application's Main on a UI thread of its own), with
''' the rotator controller stand-in on the port of RC4.ini and test rows (prefixes starting with
''' "Q", which no station uses) in the database of RC4.ini.
''' </summary>
Public Class ProgramFixture
    Implements IDisposable

    Public ReadOnly Controller As New Stubs.RotatorController
    Public Form As RC4.Form1
    ' MyLocation as stored; the test rows sit 10 degrees due south of it: 1112 km at course 180.
    Public MyCall As String
    Public Latitude, Longitude As Double
    Private ReadOnly strConn As String

    Public Sub New()
        Dim ini As String() = File.ReadAllLines(Path.Combine(Path.GetDirectoryName(GetType(RC4.Form1).Assembly.Location), "RC4.ini"))
        Dim value = Function(key As String) ini.First(Function(l) l.StartsWith(key & ":")).Substring(key.Length + 1)
        strConn = "Database=ham;User ID=" & value("[USER]") & ";Password=" & value("[PASS]") & ";Data Source=" & value("[SERVER]")

        Using reader = Query("select MyCall, latitude, longitude from MyLocation")
            reader.Read()
            MyCall = reader.GetString(0)
            Latitude = reader.GetDouble(1)
            Longitude = reader.GetDouble(2)
        End Using
        RemoveRows()
        For Each row In {({"QA", "", "Testland", Latitude - 10}), ({"QA7", "", "Testland 7", Latitude - 10}),
                         ({"QB", "QA*", "", 0}), ({"QD", "", "Twinland", Latitude - 10}), ({"QD", "", "Twinland Isle", 0})}
            Execute("insert into DXCCprefix2 (prefix, alias, country, continent, latitude, longitude) values (@p0, @p1, @p2, 'EU', @p3, @p4)",
                    row(0), row(1), row(2), row(3), If(row(3) = 0, 0, Longitude))
        Next
        ' "QC0" to "QC9" as searchITU packs them
        Execute("insert into ITUprefix2 (start, stop, country, alias) values (@p0, @p1, 'Rangeland', '')", 816748, 816757)

        Controller.Start(CInt(value("[PORT]")))
        Dim ui As New Thread(Sub() Global.RC4.My.MyApplication.Main(New String() {}))
        ui.SetApartmentState(ApartmentState.STA)
        ui.IsBackground = True
        ui.Start()
        Form = CType(WaitForForm("Form1"), RC4.Form1)
        ' Form1_Load has run once the timer polls
        Dim polled = Function() Received().Contains("D")
        WaitFor("the first query", polled)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Invoke(New Action(AddressOf Form.Close))
        Controller.Stop()
        RemoveRows()
        Execute("replace into MyLocation (MyCall, latitude, longitude) values (@p0, @p1, @p2)", MyCall, Latitude, Longitude)
    End Sub

    Private Sub RemoveRows()
        Execute("delete from DXCCprefix2 where prefix like 'Q%'")
        Execute("delete from ITUprefix2 where country = 'Rangeland'")
    End Sub

    Public Function Query(ByVal sql As String, ParamArray values() As Object) As MySqlDataReader
        Dim conn As New MySqlConnection(strConn)
        conn.Open()
        Dim cmd As New MySqlCommand(sql, conn)
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, values(i))
        Next
        Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    Public Sub Execute(ByVal sql As String, ParamArray values() As Object)
        Query(sql, values).Close()
    End Sub

    ''' <summary>What the stand-in has read so far, as one string of commands.</summary>
    Public Function Received() As String
        SyncLock Controller.Rotators
            Return Controller.Received.ToString()
        End SyncLock
    End Function

    ''' <summary>Runs on the UI thread, as the program's own handlers do.</summary>
    Public Sub Ui(ByVal action As Action)
        Form.Invoke(action)
    End Sub

    Public Function Read(Of T)(ByVal f As Func(Of T)) As T
        Return CType(Form.Invoke(f), T)
    End Function

    ''' <summary>Calls a private member of Form1, such as a handler.</summary>
    Public Function CallPrivate(ByVal name As String, ParamArray args() As Object) As Object
        Return GetType(RC4.Form1).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form, args)
    End Function

    ''' <summary>Waits up to 30 s for a condition read on the UI thread (on this one before the form exists).</summary>
    Public Sub WaitFor(ByVal what As String, ByVal condition As Func(Of Boolean))
        Dim deadline As Date = Now.AddSeconds(30)
        Do Until If(Form Is Nothing, condition(), Read(condition))
            If Now > deadline Then Assert.Fail("timed out waiting for " & what)
            Thread.Sleep(100)
        Loop
    End Sub

    ''' <summary>Waits for an open form, a modal dialog included, whose class has this name.</summary>
    Public Function WaitForForm(ByVal typeName As String) As Form
        Dim found As Form = Nothing
        WaitFor(typeName, Function()
                              found = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = typeName AndAlso f.Visible)
                              Return found IsNot Nothing
                          End Function)
        Return found
    End Function

    ''' <summary>Answers the message box that an action on the UI thread opens.</summary>
    Public Sub AnswerMessageBox(ByVal action As Action, ByVal answer As DialogResult)
        Form.BeginInvoke(action)
        Dim box As Form = WaitForForm("MessageBoxForm")
        Ui(Sub() box.DialogResult = answer)
    End Sub
End Class

<CollectionDefinition("RC4")>
Public Class RC4Collection
    Implements ICollectionFixture(Of ProgramFixture)
End Class
