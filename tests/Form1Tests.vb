Imports System.IO

''' <summary>The import window as a user runs it: start, 実行 on a downloaded MSTJUSHO.mst, close.</summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' The import reads its file from the startup folder, so the tests write and delete it there.
    ''' </summary>
    Private ReadOnly MstFile As String = Path.Combine(Application.StartupPath, "MSTJUSHO.mst")

    Public Sub New()
        ' Each test starts with no rows whose code begins with T and no import file, so no result
        ' depends on an earlier test.
        Exec("DELETE FROM MSTJUSHO WHERE JUSHO_CD LIKE 'T%'")
        If File.Exists(MstFile) Then File.Delete(MstFile)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing the shared connection after each test lets the next test's form open its own.
        Db_Access.Dbo_Close()
    End Sub

    Private Shared Function Record(ByVal cd As String, ByVal yubin As String, ByVal nm1 As String, ByVal ksYmd As Integer) As WUP001_M.ST_JUSHO
        ' The old code is the code plus "O", so T0002 gives the T0002O that the rewrite test
        ' checks.
        Return New WUP001_M.ST_JUSHO With {.mJUSHO_CD = cd, .mJUSHO_CD_OLD = cd & "O", .mYUBIN_NO = yubin, .mJUSHO_NM1 = nm1, .mJUSHO_NM2 = "二丁目", .mKS_SB = 2, .mKS_YMD = ksYmd}
    End Function

    Private Function ClickRun(ByVal form As Form1) As MessageBoxAnswer
        ' The answerer exists before the click, so any box shown during the click is answered and
        ' the click returns; after Dispose it still holds what the boxes showed.
        Dim answer As New MessageBoxAnswer(DialogResult.OK)
        form.Button1.PerformClick()
        answer.Dispose()
        Return answer
    End Function

    <Fact>
    Public Sub Start_ConnectsAndShowsTheTotal_Close_Disconnects()
        Dim form As New Form1
        form.Show()
        Assert.NotNull(Db_Access.Cn)
        Assert.Equal(Data.ConnectionState.Open, Db_Access.Cn.Db.State)
        Assert.Equal("      / 329452", form.Label5.Text)
        form.Close()
        Assert.Null(Db_Access.Cn)
    End Sub

    <Fact>
    Public Sub Import_AddsNewRowsRewritesExistingOnes_CountsAndDeletesTheFile()
        ' T0002 with postal number 1000002 exists beforehand and must be rewritten, while the
        ' other two records are new; three rows afterwards shows rows are keyed by code and postal
        ' number together.
        Exec("INSERT INTO MSTJUSHO VALUES ('T0002','','1000002','旧住所','',0,20000101)")
        Dim n As Integer = FreeFile()
        FileOpen(n, MstFile, OpenMode.Binary)
        FilePut(n, Record("T0001", "1000001", "東京都千代田区", 20260401))
        FilePut(n, Record("T0002", "1000002", "大阪府大阪市", 20260402))
        FilePut(n, Record("T0002", "1000003", "京都府京都市", 20260403))
        FileClose(n)

        Dim form As New Form1
        form.Show()
        Dim answer As MessageBoxAnswer = ClickRun(form)

        Assert.Equal("完了", answer.Text)
        Assert.Equal("3 / 329452", form.Label5.Text)
        Assert.False(File.Exists(MstFile))
        Assert.Equal(3L, Scalar("SELECT COUNT(*) FROM MSTJUSHO WHERE JUSHO_CD LIKE 'T%'"))
        Assert.Equal("東京都千代田区", Scalar("SELECT JUSHO_NM1 FROM MSTJUSHO WHERE JUSHO_CD='T0001' AND YUBIN_NO='1000001'"))
        ' Every column of the rewritten row is checked, so the update is shown to replace all
        ' fields and not only the name.
        Assert.Equal("大阪府大阪市|T0002O|二丁目|2|20260402", Scalar("SELECT CONCAT_WS('|',JUSHO_NM1,JUSHO_CD_OLD,JUSHO_NM2,KS_SB,KS_YMD) FROM MSTJUSHO WHERE JUSHO_CD='T0002' AND YUBIN_NO='1000002'"))
        Assert.Equal("京都府京都市", Scalar("SELECT JUSHO_NM1 FROM MSTJUSHO WHERE JUSHO_CD='T0002' AND YUBIN_NO='1000003'"))
        form.Close()
    End Sub

    <Fact>
    Public Sub Import_WithoutTheFile_ShowsTheErrorAndNotDone()
        Dim form As New Form1
        form.Show()
        Dim answer As MessageBoxAnswer = ClickRun(form)

        Assert.Equal("住所マスタの差し替え20100426", answer.Caption)
        Assert.Contains("MSTJUSHO.mst", answer.Text)
        ' Texts holds every box shown, so this proves no completion box followed the error.
        Assert.DoesNotContain("完了", answer.Texts)
        Assert.Equal(0L, Scalar("SELECT COUNT(*) FROM MSTJUSHO WHERE JUSHO_CD LIKE 'T%'"))
        Assert.True(form.Button1.Enabled)
        form.Close()
    End Sub

    <Fact>
    Public Sub Import_AfterTheConnectAtStartFailed_ConnectsAgain()
        Dim n As Integer = FreeFile()
        FileOpen(n, MstFile, OpenMode.Binary)
        FilePut(n, Record("T0001", "1000001", "東京都千代田区", 20260401))
        FileClose(n)
        Dim form As New Form1
        ' Show runs with the INI moved aside, so the connect at start fails and the click must
        ' connect by itself for the import to succeed.
        WithoutIni(AddressOf form.Show)

        Assert.Equal("完了", ClickRun(form).Text)
        Assert.Equal("東京都千代田区", Scalar("SELECT JUSHO_NM1 FROM MSTJUSHO WHERE JUSHO_CD='T0001'"))
        form.Close()
    End Sub

End Class
