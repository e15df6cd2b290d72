' Stand-in for the rotator controller, a device this machine lacks. It listens on 127.0.0.1 at
' the port given on the command line and speaks the protocol Form1 uses: one letter per command
' and tab, START preceded by the preset ("045E"), CR and LF ignored. A bearing query is answered
' with one line, the bearing in whole degrees followed by a flag digit: 1 turning CW, 2 turning
' CCW, 0 stopped. A turning rotator moves one step at each query of it.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Public Class Rotator
    Public Bearing As Integer
    ' 0 stopped, 1 CW, 2 CCW; it stops on reaching Target.
    Public Turning As Integer
    Public Target As Integer

    Public Sub Turn(ByVal direction As Integer, ByVal toBearing As Integer)
        Turning = direction
        Target = toBearing
    End Sub

    Public Function Query() As String
        If Turning = 1 Then
            Bearing = Math.Min(Bearing + RotatorController.StepDegrees, Target)
        ElseIf Turning = 2 Then
            Bearing = Math.Max(Bearing - RotatorController.StepDegrees, Target)
        End If
        If Bearing = Target Then Turning = 0
        Return Bearing.ToString() & Turning.ToString()
    End Function
End Class

Public Class RotatorController
    Public Const StepDegrees As Integer = 10
    ' Bearings past 360 are beyond the overlap point; 450 is the CW end stop, 0 the CCW one.
    Public Const MaxBearing As Integer = 450
    ' One row per command (query, CW, CCW, STOP, START), one letter per tab in tab order.
    Private Shared ReadOnly Letters() As String = {"DLdl", "AIai", "BJbj", "CKck", "EMem"}

    Public ReadOnly Rotators() As Rotator = {New Rotator, New Rotator, New Rotator, New Rotator}
    ' Every command as read, preset digits included.
    Public ReadOnly Received As New StringBuilder
    Private listener As TcpListener

    Public Sub Start(ByVal port As Integer)
        listener = New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Dim t As New Thread(AddressOf AcceptClients)
        t.IsBackground = True
        t.Start()
    End Sub

    Public Sub [Stop]()
        listener.Stop()
    End Sub

    Private Sub AcceptClients()
        Try
            Do
                Dim client As TcpClient = listener.AcceptTcpClient()
                Dim t As New Thread(Sub() Serve(client))
                t.IsBackground = True
                t.Start()
            Loop
        Catch ex As SocketException
            ' the listener was stopped
        End Try
    End Sub

    Private Sub Serve(ByVal client As TcpClient)
        Dim digits As String = ""
        Try
            Dim stream As NetworkStream = client.GetStream()
            Dim b As Integer = stream.ReadByte()
            Do While b >= 0
                Dim c As Char = ChrW(b)
                If Char.IsDigit(c) Then
                    digits &= c
                ElseIf Char.IsLetter(c) Then
                    Dim reply As String = Command(c, digits)
                    digits = ""
                    If reply IsNot Nothing Then
                        Dim bytes() As Byte = Encoding.ASCII.GetBytes(reply & vbCrLf)
                        stream.Write(bytes, 0, bytes.Length)
                    End If
                End If
                b = stream.ReadByte()
            Loop
        Catch ex As Exception
            Console.WriteLine("client closed: " & ex.Message)
        End Try
        client.Close()
    End Sub

    ''' <summary>
    ''' Carries out one command letter; returns the reply to a bearing query, else Nothing.
    ''' </summary>
    Public Function Command(ByVal letter As Char, ByVal digits As String) As String
        SyncLock Rotators
            Received.Append(digits & letter)
            Console.WriteLine("received " & digits & letter)
            For kind As Integer = 0 To Letters.Length - 1
                Dim tab As Integer = Letters(kind).IndexOf(letter)
                If tab >= 0 Then
                    Dim r As Rotator = Rotators(tab)
                    Select Case kind
                        Case 0
                            Return r.Query()
                        Case 1
                            r.Turn(1, MaxBearing)
                        Case 2
                            r.Turn(2, 0)
                        Case 3
                            r.Turn(0, r.Bearing)
                        Case 4
                            If digits <> "" Then
                                Dim preset As Integer = Math.Min(CInt(digits), MaxBearing)
                                r.Turn(If(preset > r.Bearing, 1, 2), preset)
                            End If
                    End Select
                End If
            Next
        End SyncLock
        Return Nothing
    End Function
End Class

Module Program
    Sub Main(ByVal args() As String)
        Dim controller As New RotatorController
        controller.Start(CInt(args(0)))
        Console.WriteLine("rotator controller stand-in listening on 127.0.0.1:" & args(0))
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module
