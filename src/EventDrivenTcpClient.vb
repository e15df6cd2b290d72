Imports System.Net.Sockets
Imports System.IO
Imports System.Text

Public Class EventDrivenTcpClient
	
       'represents a standard client
       Dim objClient As TcpClient

       'Holds data that is available to be read
       Private Const BYTES_TO_READ As Integer = 255
       ''' <summary>
       ''' An upper bound of 255 gives 256 bytes, but each read asks for only BYTES_TO_READ (255).
       ''' </summary>
       Private byReadBuffer(BYTES_TO_READ) As Byte
       Dim bConnected As Boolean
       'Define the events

       'Defines the client events
       Public Event dataReceived(ByVal szData As String)
       
       Public Event exErr(ByVal szErr As String)

       ''' <summary>
       ''' Only connect sets this flag; later read or send failures leave it unchanged.
       ''' </summary>
       Public Function isConnected()
           Return bConnected
       End Function

       Public Function connect(ByVal szIP As String, ByVal Port As Integer) As Boolean
           bConnected = True
           'attempts to connect to the IP
           Try
               objClient = New TcpClient(szIP, Port)


               'Start reading in data
               objClient.GetStream.BeginRead(byReadBuffer, 0, BYTES_TO_READ, New AsyncCallback(AddressOf doRead), Nothing)

           Catch ex As Exception
               RaiseEvent exErr(ex.ToString)
               bConnected = False
           End Try

           Return bConnected
       End Function

       ''' <summary>
       ''' Runs on a thread-pool thread, so dataReceived and exErr handlers must use Invoke before
       ''' touching Windows Forms controls.
       ''' </summary>
       Private Sub doRead(ByVal ar As System.IAsyncResult)
           Dim intBytesRead As Integer
           Try
               intBytesRead = objClient.GetStream.EndRead(ar)
           Catch ex As Exception
               RaiseEvent exErr(ex.ToString)
           End Try

           'check for no data
           If intBytesRead > 0 Then
               Dim szData As String = Encoding.ASCII.GetString(byReadBuffer, 0, intBytesRead)

               'Raise the event with the data as a string
               RaiseEvent dataReceived(szData)

           Else
               ' the peer closed the connection: a new read would complete at once with no data
               Exit Sub
           End If

           'allow us to read
           Try
               ' The next read starts only after the current data is decoded, because every read
               ' reuses the same buffer.
               objClient.GetStream.BeginRead(byReadBuffer, 0, BYTES_TO_READ, New AsyncCallback(AddressOf doRead), Nothing)
           Catch ex As Exception
               RaiseEvent exErr(ex.ToString)
           End Try
	End Sub
       Public Sub sendMessage(ByVal SzMsg As String)
           Try
               'create a streamwriter to send message
               Dim sw As New StreamWriter(objClient.GetStream)

               'write our message
               sw.Write(SzMsg + vbCr + vbLf)
               'flush the stream
               sw.Flush()
           Catch ex As Exception
               RaiseEvent exErr(ex.ToString)
           End Try
	End Sub
   End Class
