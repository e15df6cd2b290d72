' Saves the call sign, latitude and longitude typed into this form as a MyLocation row, using
' Form1's connection string and closing the connection once it has opened.
Imports MySql.Data.MySqlClient

Public Class Form2

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click

        Dim dbConn As New MySqlConnection
        ' REPLACE INTO overwrites any row that collides on a unique key instead of failing; each
        ' escaped value is quoted, so latitude and longitude go in as strings.
        Dim strSQL As String = "REPLACE INTO MyLocation (MyCall, latitude, longitude) values ('"
        strSQL = strSQL & MySqlHelper.EscapeString(TbMyCall.Text) & "', '"
        strSQL = strSQL & MySqlHelper.EscapeString(TbLatitude.Text) & "', '"
        strSQL = strSQL & MySqlHelper.EscapeString(TbLongitude.Text) & "');"

        'open the database connection
        If Not Open(dbConn, Form1.strConn) Then
            MsgBox("can not open the connection to " & Form1.strConn)
            Exit Sub
        End If


        'SQL to replace data in the MyLocation table
        If Not ExecuteNonQuery(dbConn, strSQL) Then
            MsgBox("Error on while replacing data in MyLocation")
            ' Close here because Exit Sub skips the close below.
            DataBaseModule.Close(dbConn)
            Exit Sub
        End If

        ' and close the connection
        DataBaseModule.Close(dbConn)

    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        ' just close the form
        Me.Close()
    End Sub
End Class
