Imports System.IO

''' <summary>dialogCommon's four calls, run as a caller runs them; each test answers the box itself.</summary>
Public Class DialogTests

    <Fact>
    Public Sub ErrDialog_ShowsTheErrorWithItsInquiryCode()
        ' Each MessageBoxAnswer is built with the result the box will return. After the call, its
        ' Caption, Text, Icon and Buttons hold what the dialog showed.
        Using answer As New MessageBoxAnswer(DialogResult.OK)
            ' The inquiry code joins the error kind's number, padded to four digits, and the
            ' second argument, padded to three. Here ERR_UPDATE with 12 gives "0004-012", after
            ' the subject text and the registered message.
            dialogCommon.errDialog(dialogCommon.eERR.ERR_UPDATE, 12, "顧客登録", "顧客マスタの")
            Assert.Equal("顧客登録", answer.Caption)
            Assert.Equal("顧客マスタの更新に失敗しました。" & vbCrLf & "問合せ番号= 0004-012", answer.Text)
            Assert.Equal("Error", answer.Icon)
        End Using
        Using answer As New MessageBoxAnswer(DialogResult.OK)
            ' An eERR value with no registered message still shows the subject and a
            ' not-registered note. The code keeps the same padding: 50 and 1 give "0050-001".
            dialogCommon.errDialog(CType(50, dialogCommon.eERR), 1, "題", "何か")
            Assert.Equal("何か。（エラー未登録）" & vbCrLf & "問合せ番号= 0050-001", answer.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ExcDialog_ShowsTheWarningOfItsNumber()
        Using answer As New MessageBoxAnswer(DialogResult.OK)
            ' The last argument is placed into the registered warning text, so "1" yields the
            ' one-digit limit shown. Unlike errDialog, no inquiry code is added.
            dialogCommon.excDialog(dialogCommon.eEXC.EXC_DECKETA, 0, "作業登録", "1")
            Assert.Equal("作業登録", answer.Caption)
            Assert.Equal("小数点以下は1桁以内で入力してください。", answer.Text)
            Assert.Equal("Warning", answer.Icon)
        End Using
        Using answer As New MessageBoxAnswer(DialogResult.OK)
            ' An unregistered eEXC value falls back to the subject followed by the not-registered
            ' note.
            dialogCommon.excDialog(CType(1, dialogCommon.eEXC), 0, "題", "何か")
            Assert.Equal("何か。（警告メッセージ未登録）", answer.Text)
        End Using
    End Sub

    <Fact>
    Public Sub MsgDialog_ReturnsTheButtonChosen()
        Using answer As New MessageBoxAnswer(DialogResult.No)
            ' msgDialog returns whatever the box answered, so choosing No comes straight back.
            ' MSG_END asks with Yes and No buttons.
            Assert.Equal(DialogResult.No, dialogCommon.msgDialog(dialogCommon.eMSG.MSG_END, 0, "終了"))
            Assert.Equal("終了します。よろしいですか？", answer.Text)
            Assert.Equal(MessageBoxButtons.YesNo, answer.Buttons)
        End Using
        Using answer As New MessageBoxAnswer(DialogResult.Yes)
            Assert.Equal(DialogResult.Yes, dialogCommon.msgDialog(dialogCommon.eMSG.MSG_REG, 0, "登録"))
        End Using
        Using answer As New MessageBoxAnswer(DialogResult.OK)
            ' The optional fourth argument is put in front of the registered message text. This
            ' message shows only an OK button and the Information icon.
            Assert.Equal(DialogResult.OK, dialogCommon.msgDialog(dialogCommon.eMSG.MSG_COMPLETEUPDATING, 0, "更新", "顧客の"))
            Assert.Equal("顧客の更新処理が終了しました。", answer.Text)
            Assert.Equal(MessageBoxButtons.OK, answer.Buttons)
            Assert.Equal("Information", answer.Icon)
        End Using
        Using answer As New MessageBoxAnswer(DialogResult.OK)
            ' An unregistered eMSG value still returns the box's answer, and it falls back to a
            ' single OK button.
            Assert.Equal(DialogResult.OK, dialogCommon.msgDialog(CType(1, dialogCommon.eMSG), 0, "題", "何か"))
            Assert.Equal("何か。（メッセージ番号未登録）", answer.Text)
            Assert.Equal(MessageBoxButtons.OK, answer.Buttons)
        End Using
    End Sub

    <Fact>
    Public Sub ErrorCatchDialog_ShowsTheMethodAndMessage_AndAppendsToTheLog()
        ' errorCatchDialog writes WebpitError.log into the current directory. The test therefore
        ' switches to a new temporary directory, and the Finally block restores and deletes it.
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim before As String = Directory.GetCurrentDirectory()
        Directory.SetCurrentDirectory(dir)
        Try
            Using answer As New MessageBoxAnswer(DialogResult.OK)
                ' The exception is really thrown and caught here, so the 処理名 line shows this
                ' test's own name as the method where it was thrown.
                Try
                    Throw New InvalidOperationException("失敗しました")
                Catch ex As Exception
                    dialogCommon.errorCatchDialog(ex, "住所マスタ")
                End Try
                Assert.Equal("住所マスタ", answer.Caption)
                Assert.Equal("処理名:ErrorCatchDialog_ShowsTheMethodAndMessage_AndAppendsToTheLog" & vbCrLf & "失敗しました", answer.Text)
            End Using
            Dim log As String = File.ReadAllText(Path.Combine(dir, "WebpitError.log"))
            ' The anchored pattern expects the log to begin with this entry. That entry is a
            ' timestamp line between "-- " markers, then the caption, the method line and the
            ' message, each ending in CRLF.
            Assert.Matches("^-- \d{4}/\d\d/\d\d \d\d:\d\d:\d\d --\r\n住所マスタ\r\n処理名:ErrorCatchDialog_ShowsTheMethodAndMessage_AndAppendsToTheLog\r\n失敗しました\r\n", log)
        Finally
            Directory.SetCurrentDirectory(before)
            Directory.Delete(dir, True)
        End Try
    End Sub

End Class
