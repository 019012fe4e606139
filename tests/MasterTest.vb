''' <summary>
''' Base of the master-table tests: holds the connection from Dbo_Connect (the shipped INI) as a
''' caller does, answers any error box the code shows and fails the test if one was shown.
''' </summary>
Public MustInherit Class MasterTest
    Implements IDisposable

    Protected ReadOnly Boxes As New MessageBoxAnswer(DialogResult.OK)

    Protected Sub New()
        Assert.True(Db_Access.Dbo_Connect())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Db_Access.Dbo_Close()
        Boxes.Dispose()
        Assert.Empty(Boxes.Texts)
    End Sub

    ''' <summary>
    ''' The trkFlg rules of a Toroku: Update on a missing key and Insert on an existing one write
    ''' nothing and return False; Insert, Update and Auto otherwise write. toroku sets the text
    ''' member that stored() reads back from the table (Nothing while no row exists).
    ''' </summary>
    Protected Shared Sub AssertTorokuRules(ByVal toroku As Func(Of trkFlg, String, Boolean), ByVal stored As Func(Of Object))
        Assert.False(toroku(trkFlg.torokuUpdate, "更新"))
        Assert.Null(stored())
        Assert.True(toroku(trkFlg.torokuInsert, "登録"))
        Assert.Equal("登録", stored())
        Assert.False(toroku(trkFlg.torokuInsert, "二重"))
        Assert.Equal("登録", stored())
        Assert.True(toroku(trkFlg.torokuUpdate, "更新"))
        Assert.Equal("更新", stored())
        Assert.True(toroku(trkFlg.torokuAuto, "自動"))
        Assert.Equal("自動", stored())
    End Sub

End Class
