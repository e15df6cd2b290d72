' Wraps MySQL access for the program: opening and closing a caller-owned connection, running a
' statement that returns no rows on it, and loading rows into a DataSet. Open, ExecuteNonQuery and
' Close work on the same MySqlConnection object in that order, while the two fill methods build,
' open and close their own connection from a connection string. Failures come back as Boolean
' results, and MySqlException details go to Debug output rather than reaching the caller.
' OutputLog shows a message box rather than writing a log.
Imports MySql.Data
Imports System.Windows.Forms
Imports MySql.Data.MySqlClient

Module DataBaseModule
   ''' <summary>
   ''' MySQL用DBオープン関数
   ''' </summary>
   ''' <param name="myConn">Connection Object</param>
   ''' <param name="connectionString">Connection String</param>
   ''' <returns>成否</returns>
   Public Function Open(ByRef myConn As MySqlConnection, ByVal connectionString As String) As Boolean
      Dim flgRetCode As Boolean = False

      Try
         myConn.ConnectionString = connectionString
         myConn.Open()
         flgRetCode = True
      Catch myEcp As MySqlException
         flgRetCode = False
         Debug.Print("[" & Now() & "]Open関数を実行中に例外発生(" & myEcp.Number & ") " & myEcp.Message)
      End Try
      Return flgRetCode
   End Function
   ''' <summary>
   ''' DBクローズ
   ''' </summary>
   Public Sub Close(ByRef myConn As MySqlConnection)
      Try
         myConn.Close()
      Catch myEcp As MySqlException
         Debug.Print("[" & Now() & "]Close関数を実行中に例外発生(" & myEcp.Number & ") " & myEcp.Message)
      End Try
   End Sub
   ''' <summary>
   ''' SQL分実行関数
   ''' </summary>
   ''' <param name="myConn">DB Connection Object</param>
   ''' <param name="strSqlCommand">Sql Command</param>
   ''' <returns>成否</returns>
   Public Function ExecuteNonQuery(ByRef myConn As MySqlConnection, ByVal strSqlCommand As String) As Boolean
      ' The command runs on myConn as passed, so the connection must already be open through Open.
      Dim myCommand As New MySqlCommand(strSqlCommand, myConn)
      Dim flgRetCode As Boolean = False

      Try
         ' The affected-row count is discarded, so a statement that matches zero rows still
         ' returns True.
         myCommand.ExecuteNonQuery()
         flgRetCode = True
      Catch myEcp As MySqlException
         Debug.Print("[" & Now() & "]ExecuteNonQuery関数を実行中に例外発生(" & myEcp.Number & ") " & myEcp.Message)
      End Try

      Return flgRetCode
   End Function
   ''' <summary>
   ''' テーブルに埋める
   ''' </summary>
   ''' <param name="dataset">DataSetへの参照</param>
   ''' <param name="strTableName">テーブル名</param>
   ''' <param name="myConnectionString">Connection String</param>
   ''' <returns>成否</returns>
   Public Function FillTable(ByRef dataset As DataSet, ByVal strTableName As String, ByVal myConnectionString As String) As Boolean
      ' This connection is separate from the one used by Open and Close, and the Finally block
      ' closes it on every path.
      Dim myConnection As New MySqlConnection(myConnectionString)
      Dim flgRetCode As Boolean = False

      Try
         Dim myDataAdapter As MySqlDataAdapter
         myConnection.Open()
         myDataAdapter = New MySqlDataAdapter
         myDataAdapter.SelectCommand = New MySqlCommand("select * from " & strTableName, myConnection)
         ' Fill adds rows to the DataTable named strTableName, creating it if absent; rows already
         ' in that table are kept.
         myDataAdapter.Fill(dataset, strTableName)

         ' An empty result gives False, just like a failure, and the count includes rows left from
         ' earlier fills of the same table.
         If dataset.Tables(strTableName).Rows.Count > 0 Then
            flgRetCode = True
         Else
            flgRetCode = False
         End If
      Catch myEcp As MySqlException
         Debug.Print("[" & Now() & "]FillTable関数を実行中に例外発生(" & myEcp.Number & ") " & myEcp.Message)
      Catch ex As Exception
         Debug.Print("[" & Now() & "]FillTable関数を実行中に例外発生)" & ex.Message)
      Finally
         myConnection.Close()
      End Try

      Return flgRetCode
   End Function

   ''' <summary>
   ''' DBから一部取得しテーブルに埋める
   ''' </summary>
   ''' <param name="dataset">DataSet</param>
   ''' <param name="strTableName">Table Name</param>
   ''' <param name="strItems">Items of</param>
   ''' <param name="strConditions">Conditions</param>
   ''' <param name="myConnectionString">Connection String</param>
   ''' <returns>成否</returns>
   Public Function FillTablePartial(ByRef dataset As DataSet, ByVal strTableName As String, ByVal strItems As String, ByVal strConditions As String, ByVal myConnectionString As String) As Boolean
      Dim myConnection As New MySqlConnection(myConnectionString)
      Dim flgRetCode As Boolean = False

      Try
         Dim myDataAdapter As MySqlDataAdapter
         myConnection.Open()
         myDataAdapter = New MySqlDataAdapter
         ' For example, items "id,name", table "t" and conditions "where id > 3" give "select
         ' id,name from t where id > 3", so strConditions must carry its own keyword.
         myDataAdapter.SelectCommand = New MySqlCommand("select " & strItems & " from " & strTableName & " " & strConditions, myConnection)
         myDataAdapter.Fill(dataset, strTableName)

         If dataset.Tables(strTableName).Rows.Count > 0 Then
            flgRetCode = True
         Else
            flgRetCode = False
         End If
      Catch myEcp As MySqlException
         ' These messages reuse the FillTable label, so Debug output does not tell the two fill
         ' methods apart.
         Debug.Print("[" & Now() & "]FillTable関数を実行中に例外発生(" & myEcp.Number & ") " & myEcp.Message)
      Catch ex As Exception
         Debug.Print("[" & Now() & "]FillTable関数を実行中に例外発生)" & ex.Message)
      Finally
         myConnection.Close()
      End Try

      Return flgRetCode
   End Function
   ''' <summary>
   ''' メッセージ
   ''' </summary>
   Public Sub OutputLog(ByRef message As String)
      ' MsgBox blocks the calling thread until the user closes the box.
      MsgBox(message)
   End Sub

End Module
