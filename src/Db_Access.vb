Module Db_Access

	Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" ( _
	 ByVal lpApplicationName As String, _
	 ByVal lpKeyName As String, _
	 ByVal lpString As String, _
	 ByVal lpFileName As String) As Integer


	'***	 Database Declarations
	Public Cn As ADODB.Connection		   '*Connectionオブジェクト
	Public Rs As ADODB.Recordset             '*Recordsetオブジェクト
	'-------------------------------------------------------
	'.NET ADOオブジェクト
	Public objCn As System.Data.SqlClient.SqlConnection = New System.Data.SqlClient.SqlConnection	'//Connectionオブジェクト
	Public objCm As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand		   '//Commandオブジェクト
	'------------------------------------------------------------------
	' Name			    ： Dbo_Connect
	' Description 	    ： リモートデータベースの接続を行う
	' Parameters	    ： なし
	' Returns		    ： True, None
	' Special Restrains :
	'------------------------------------------------------------------
	Public Function Dbo_Connect() As Boolean
		Try

			Dim mPath As String = System.Windows.Forms.Application.StartupPath
			' nSize 128 counts the terminating null, so at most 127 characters of the value
			' arrive. A longer value is cut short.
			Dim connStr As String = StrDup(128, " ")
			Dim iLong As Integer = 128
			Dim ret As Integer = _
			  GetPrivateProfileString("DATABASE", _
								"OLEDBSTRING", _
								"XXX", _
								connStr, _
								iLong, _
								mPath & "\Ini\WebPit.ini")

			Cn = New ADODB.Connection
			' ret is the count of characters copied, without the terminator, so Substring drops
			' the space padding. A missing key or INI file returns the default "XXX". Open rejects
			' it, so the function returns False.
			Cn.Open(connStr.Substring(0, ret))
			Return True
		Catch
			' Any failure, including Open, lands here. Cn goes back to Nothing, so the next caller
			' that finds no connection connects again.
			Cn = Nothing
			Return False
		End Try
	End Function



	'------------------------------------------------------------------
	' Name			    ： Dbo_Close
	' Description	    ： リモートデータベースの切断を行う
	' Parameters	    ： なし
	' Returns		    ： None, None
	'------------------------------------------------------------------
	Public Sub Dbo_Close()

		' Close on a Nothing Cn throws and the exception is ignored, so calling this without a
		' connection has no visible effect.
		Try
			'***  Database は閉じる
			Cn.Close()
			Cn = Nothing		 ' Connectionオブジェクトは開放する
		Catch
		End Try

	End Sub
	'------------------------------------------------------------------
	' Name			    ： Rs_Close
	' Description	    ： エラーで開いたままのレコードセットを、未確定の編集を取り消して閉じる
	' Parameters	    ： rs (Nothing・クローズ済みなら何もしない)
	' Returns		    ： None, None
	'------------------------------------------------------------------
	Public Sub Rs_Close(ByVal rs As ADODB.Recordset)
		If rs Is Nothing Then Exit Sub
		If rs.State = ADODB.ObjectStateEnum.adStateOpen Then
			If rs.EditMode <> ADODB.EditModeEnum.adEditNone Then rs.CancelUpdate()
			rs.Close()
		End If
	End Sub
	'------------------------------------------------------------------
	' Name			    ： Back_Menu
	' Description	    ： メニュー画面を起動する
	' Parameters	    ： なし
	' Returns		    ： None, None
	'------------------------------------------------------------------
	Public Sub Back_Menu()
		Dim mRtn As Integer		   '//戻り値
		' The whole argument string is run as the command line to start. With no arguments nothing
		' is launched.
		If Command() <> "" Then
			mRtn = Shell(Command(), AppWinStyle.NormalFocus)
		End If
	End Sub

End Module
