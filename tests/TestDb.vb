Imports MySqlConnector

<Assembly: CollectionBehavior(CollectionBehavior.CollectionPerAssembly)>

''' <summary>Direct access to the test database (the shipped INI's), to set up rows and check what the code wrote.</summary>
Public Module TestDb

    Public Function ConnectionString() As String
        Dim buffer As String = StrDup(128, " ")
        Dim n As Integer = GetPrivateProfileString("DATABASE", "OLEDBSTRING", "", buffer, 128, Application.StartupPath & "\Ini\WebPit.ini")
        Return buffer.Substring(0, n)
    End Function

    Public Sub Exec(ByVal sql As String)
        Scalar(sql)
    End Sub

    ''' <summary>The first column of the first row, or Nothing when no row matches.</summary>
    Public Function Scalar(ByVal sql As String) As Object
        Using cn As New MySqlConnection(ConnectionString()), cmd As New MySqlCommand(sql, cn)
            cn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>Runs action with the shipped INI moved aside, so Dbo_Connect fails, and puts it back.</summary>
    Public Sub WithoutIni(ByVal action As Action)
        Dim ini As String = IO.Path.Combine(Application.StartupPath, "Ini", "WebPit.ini")
        IO.File.Move(ini, ini & ".off")
        Try
            action()
        Finally
            IO.File.Move(ini & ".off", ini)
        End Try
    End Sub

End Module
