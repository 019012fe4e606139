' Turns a caught exception, or a message number from one of three enums, into a modal MessageBox
' over the calling form. errDialog, excDialog and msgDialog each pick fixed Japanese text with a
' Select Case on their enum and splice the caller's fragment into it. errDialog adds an inquiry
' number and uses the Error icon. excDialog uses the Warning icon. Only msgDialog varies its
' buttons and returns the user's answer. errorCatchDialog shows the exception and then appends an
' entry to a log file; no state is kept between calls, so the routines can be called in any order.
Option Strict On
Option Explicit On 

Module dialogCommon

	''' <summary> EXE異常時のエラーハンドラー
	''' <para>作成日　：2005/11/26
	''' 最終更新日　：2005/11/26</para></summary>
	''' <remarks>
	''' null値は許容せず</remarks>
	Public Sub errorCatchDialog(ByVal e As System.Exception, ByVal progName As String)
		'--- 宣言 ---
		Dim msg As String					'//表示メッセージ
		' The leading backslash is kept because the current working directory is prepended to this
		' before the file is opened, and that directory can differ from the executable's folder.
		Dim fname As String = "\WebpitError.log"	'//出力ファイル
		Dim fno As Integer					'//出力ファイル番号
		Dim wMsg As String
		'--- エラーメッセージ表示 ---
		Try
			' If e or e.TargetSite is Nothing, this line throws and the empty Catch below swallows
			' it, so neither the dialog nor the log entry appears.
			msg = "処理名:" & e.TargetSite.Name & vbCrLf & e.Message
			'基本ダイアログ表示
			MessageBox.Show(msg, progName, MessageBoxButtons.OK, MessageBoxIcon.Error)
			'エラーログ出力 存在すれば追記 なければ新規作成
			fname = System.IO.Directory.GetCurrentDirectory & fname
			'-- 表示メッセージ編集
			wMsg = "-- " & Format(Now(), "yyyy/MM/dd HH:mm:ss") & " --" & vbCrLf & _
						progName & vbCrLf & _
						msg & vbCrLf
			' MessageBox.Show blocks, so the log entry is written only after the user closes the
			' box. OpenMode.Append creates the file when it is missing and otherwise writes after
			' its end. Any failure in these file calls is swallowed as well, so logging never
			' raises an error to the caller.
			fno = FreeFile() 'ファイル番号取得
			FileOpen(fno, fname, OpenMode.Append)
			' PrintLine adds its own line break after wMsg, and wMsg already ends in vbCrLf, so
			' consecutive log entries are separated by a blank line.
			PrintLine(fno, wMsg)
			FileClose(fno)
		Catch ee As Exception
		End Try
	End Sub
	'-------------------------------------------------------------------------
	Public Enum eERR As Integer
	   ''' <summary>
	   ''' Only this member has an explicit value, so the rest count up from it: ERR_DBCONNECT is 2
	   ''' and ERR_NOPAPERSIZE is 7. These numbers appear in the inquiry number that errDialog
	   ''' shows, so inserting a member mid-list renumbers every member after it.
	   ''' </summary>
	   ERR_INITFAILURE = 1			'初期起動に失敗しました。
	   ERR_DBCONNECT				'DBの接続に失敗しました。
	   ERR_NOMEISAIDT				'明細データがありません。
	   ERR_UPDATE					'更新に失敗しました。
	   ERR_NOMSTREG					'マスタ未登録
	   ERR_NOMSTREG2				'マスタ未登録
	   ERR_NOPAPERSIZE				'用紙サイズが設定できない
	End Enum


	''' <summary> メッセージダイアログを表示する機能
	''' <para>作成日　：2005/11/26
	''' 最終更新日　：2005/11/26</para></summary>
	''' <destructor>なし</destructor>
	''' <remarks>
	''' null値は許容せず</remarks>
	Public Sub errDialog( _
			 ByVal errNo As eERR, _
			 ByVal subNo As Integer, _
			 ByVal dialogTtl As String, _
			Optional ByVal errSubMsg As String = "")
		'--- 宣言 ---
		Dim strMsg As String
		'--- メッセージ番号と呼応するメッセージを生成する ---
		Select Case errNo
			' ERR_INITFAILURE, ERR_DBCONNECT and ERR_NOMEISAIDT show fixed text and ignore
			' errSubMsg; the other cases splice errSubMsg in, either in front or after 入力された.
			Case eERR.ERR_INITFAILURE
				strMsg = "初期起動に失敗しました。"
			Case eERR.ERR_DBCONNECT
				strMsg = "DBの接続に失敗しました。"
			Case eERR.ERR_NOMEISAIDT
				strMsg = "明細データがありません。"
			Case eERR.ERR_UPDATE
				strMsg = errSubMsg & "更新に失敗しました。"
			Case eERR.ERR_NOMSTREG
				strMsg = "入力された" & errSubMsg & "マスタに登録されていません。"
			Case eERR.ERR_NOMSTREG2
				' ERR_NOMSTREG2 is the only case whose text spans two lines, asking the user to
				' register the entry and call again.
				strMsg = errSubMsg & "マスタに登録されていません。" & _
						vbCrLf & _
						"登録を行ってから再度呼び出してください。"
			Case eERR.ERR_NOPAPERSIZE
				strMsg = errSubMsg & "印刷用紙を設定できません。"
			' An enum variable can hold any Integer, so a value such as CType(99, eERR) lands
			' here, and the shown text is errSubMsg followed by a marker saying the number is
			' unregistered.
			Case Else	'定義されていないエラー番号
				strMsg = errSubMsg & "。（エラー未登録）"
		End Select
		' Appends the inquiry number as errNo and subNo, each zero-padded. ERR_UPDATE (4) with
		' subNo 12 gives 0004-012. The format strings set only a minimum width, so a subNo of 1234
		' prints as 1234.
		strMsg = strMsg & vbCrLf & _
				"問合せ番号= " & Format(Int(errNo), "0000") & "-" & Format(subNo, "000")
		'　共通ダイアログ機能コール
		MessageBox.Show( _
				strMsg, _
				dialogTtl, _
				MessageBoxButtons.OK, _
				MessageBoxIcon.Error, _
				MessageBoxDefaultButton.Button1)
	End Sub
	'-------------------------------------------------------------------------
	Public Enum eEXC As Integer
	   ''' <summary>
	   ''' Each member without a value takes the previous value plus 1. So EXC_NOZERONUMINPUT is
	   ''' 3003, EXC_DATE is 3010 and EXC_NOPASTDATE is 3019, and the explicit 3020 on
	   ''' EXC_STRENDHANI continues that run without a clash. If two members shared a number, Select
	   ''' Case in excDialog would always take the first matching case.
	   ''' </summary>
	   EXC_INPUT = 3000				   '入力してください
	   EXC_NUMINPUT				       '数値で入力してください
	   EXC_INTEGERINPUT				   '整数で入力してください
	   EXC_NOZERONUMINPUT			   '1以上の数値で入力してください
	   EXC_HANI = 3007				   '範囲内で入力してください
	   EXC_SELECTION				   '選択してください
	   EXC_YEARMONTH				   '正しい年月を入力してください
	   EXC_DATE						   '正しい日付を入力してください
	   EXC_NOPRINTDT = 3012			   '印刷するデータがありません。
	   EXC_NOMSTREG					   'マスタ未登録
	   EXC_NOREG					   '明細に未登録
	   EXC_NOTSYUSEI				   '修正できません。
	   EXC_NOTCANCEL				   '取消できません。
	   EXC_DECKETA					   '小数点以下は１桁以内で入力してください
	   EXC_INPUTKETA				   '＊＊までで入力してください
	   EXC_NOPASTDATE				   '過去の日付は入力できません
	   EXC_STRENDHANI = 3020		   '開始・終了の範囲を正しく入力してください。
	   EXC_PINTEGERINPUT = 3021	       '正数で入力してください。
	   EXC_INPUTEDNOREG = 3022		   '入力された○○は登録できません
	   EXC_INPUTEDNODEL = 3023		   '入力された○○は削除できません
	   EXC_NOMEISAI = 3027	           '明細が入力されていません	
	   EXC_FUSEIINPUT = 3029           '不正な入力がされました。
	   EXC_NOGAITODATA = 3030          '該当する○○がありません。
	   EXC_DELETEDDT = 3035            '入力された○○は削除済みです。
	   EXC_SHIMEBISELECTERR = 3042     '選択された締日は不正です。
	   EXC_TIME = 3048                 '正しい時刻を入力してください。
	   EXC_SPITEMSU = 3056             '常に０または１を入力してください
	   EXC_SURYOOVER = 3062            '以下の数値を入力してください
	   EXC_PRINTFAILURE = 3064         '印刷に失敗しました。
	   EXC_MISSWRITEDATA = 3070        'データの書込みができません。
	   EXC_HANKAKUONLY_ERR = 3084      '半角文字で入力して下さい
	   EXC_ATLEASTONE = 3085           '少なくともひとつの○○を入力して下さい。
	   EXC_NOOBJECT = 3086             '検索対象がありませんでした。
	   EXC_REPEATOBJ = 3087            '重複した○○が入力されました。
	   EXC_INPUTCHECK = 3088           '○○確認してください。
	   EXC_KAKISONDATA = 3089          '書損処理された番号です。
	   EXC_GYOOVER = 3090              '行あふれのため表示できません。
	   EXC_USED = 3091                 '指定された○○は他の処理により使用中です。
	   EXC_STARTING = 3092             '運行予定○○を修正中です。
	   EXC_DBRESTOREERR = 3093         '現在データベースは使用中のため、復旧できませんでした。
	   EXC_HANISTREND = 3094           '対象期間の開始・終了範囲を正しく入力してください。
	   EXC_SEIKYULITTLE = 3095         '請求先'○○'への請求額が入金済みの額を下回るため、修正できません。
	End Enum

	''' <summary>
	''' エラーダイアログを表示する機能
	''' </summary>
	''' <param name="excNo">エラー番号</param>
	''' <param name="subNo">メッセージNO２</param>
	''' <param name="dialogTtl">ダイアログタイトル</param>
	''' <param name="excSubMsg">追加メッセージ</param>
	''' <remarks>作成日：2004/05/24</remarks>
	Public Sub excDialog( _
			ByVal excNo As eEXC, _
			ByVal subNo As Integer, _
			ByVal dialogTtl As String, _
			Optional ByVal excSubMsg As String = "")

		'--- 宣言 ---
		Dim strMsg As String    '//編集用メッセージ

		'--- メッセージ番号と呼応するメッセージを生成する ---
		Select Case excNo
			' Where excSubMsg goes depends on the case. It goes in front of the fixed text for
			' cases like this one. It goes in the middle for cases such as EXC_NOMSTREG or
			' EXC_DECKETA. It is not used for EXC_NOPRINTDT, EXC_NOPASTDATE, EXC_NOMEISAI,
			' EXC_SHIMEBISELECTERR, EXC_NOOBJECT, EXC_KAKISONDATA, EXC_GYOOVER or
			' EXC_DBRESTOREERR. So the fragment a caller passes must read correctly in that
			' position.
			Case eEXC.EXC_INPUT
				strMsg = excSubMsg & "入力してください。"
			Case eEXC.EXC_NUMINPUT
				strMsg = excSubMsg & "数値で入力してください。"
			Case eEXC.EXC_INTEGERINPUT
				strMsg = excSubMsg & "整数で入力してください。"
			Case eEXC.EXC_NOZERONUMINPUT
				strMsg = excSubMsg & "1以上の数値で入力してください。"
			Case eEXC.EXC_HANI
				strMsg = excSubMsg & "範囲内で入力してください。"
			Case eEXC.EXC_SELECTION
				strMsg = excSubMsg & "選択してください。"
			Case eEXC.EXC_YEARMONTH
				strMsg = excSubMsg & "正しい年月を入力してください。"
			Case eEXC.EXC_DATE
				strMsg = excSubMsg & "正しい日付を入力してください。"
			Case eEXC.EXC_NOPRINTDT
				strMsg = "印刷するデータがありません。"
			Case eEXC.EXC_NOMSTREG
				strMsg = "入力された" & excSubMsg & "マスタに登録されていません。"
			Case eEXC.EXC_NOREG
				strMsg = "入力された" & excSubMsg & "登録されていません。"
			Case eEXC.EXC_NOTSYUSEI
				strMsg = "指定された" & excSubMsg & "修正できません。"
			Case eEXC.EXC_NOTCANCEL
				strMsg = "指定された" & excSubMsg & "取消できません。"
			' excSubMsg supplies the digit count here: passing "1" shows 小数点以下は1桁以内で入力してください。
			Case eEXC.EXC_DECKETA
				strMsg = "小数点以下は" & excSubMsg & "桁以内で入力してください。"
			Case eEXC.EXC_INPUTKETA
				strMsg = excSubMsg & "までで入力してください。"
			Case eEXC.EXC_NOPASTDATE
				strMsg = "過去の日付は入力できません。"
			Case eEXC.EXC_STRENDHANI
				strMsg = "開始・終了" & excSubMsg & "の範囲を正しく入力してください。"
			Case eEXC.EXC_PINTEGERINPUT
				strMsg = excSubMsg & "正の整数で入力してください。"
			Case eEXC.EXC_INPUTEDNOREG
				strMsg = "入力された" & excSubMsg & "登録できません。"
			Case eEXC.EXC_INPUTEDNODEL
				strMsg = "入力された" & excSubMsg & "削除できません。"
			Case eEXC.EXC_NOMEISAI
				strMsg = "明細が入力されていません。"
			Case eEXC.EXC_FUSEIINPUT
				strMsg = "不正な" & excSubMsg & "入力されました。"
			Case eEXC.EXC_NOGAITODATA
				strMsg = "該当する" & excSubMsg & "ありません。"
			Case eEXC.EXC_DELETEDDT
				strMsg = "入力された" & excSubMsg & "は削除済みです。"
			Case eEXC.EXC_SHIMEBISELECTERR
				strMsg = "選択された締日は不正です。"
			Case eEXC.EXC_TIME
				strMsg = excSubMsg & "正しい時刻を入力してください。"
			Case eEXC.EXC_SPITEMSU
				strMsg = excSubMsg & "0または1で入力してください。"
			Case eEXC.EXC_SURYOOVER
				strMsg = excSubMsg & "以下の数値を入力してください。"
			Case eEXC.EXC_PRINTFAILURE
				strMsg = excSubMsg & "印刷に失敗しました。"
			Case eEXC.EXC_MISSWRITEDATA
				strMsg = excSubMsg & "データの書込みができません。"
			Case eEXC.EXC_HANKAKUONLY_ERR
				strMsg = excSubMsg & "半角文字で入力して下さい。"
			Case eEXC.EXC_ATLEASTONE
				strMsg = "少なくともひとつの" & excSubMsg & "入力して下さい。"
			Case eEXC.EXC_NOOBJECT
				strMsg = "検索対象がありませんでした。"
			Case eEXC.EXC_REPEATOBJ
				strMsg = "重複した" & excSubMsg & "入力されました。"
			Case eEXC.EXC_INPUTCHECK
				strMsg = excSubMsg & "確認してください。"
			Case eEXC.EXC_KAKISONDATA
				strMsg = "書損処理された番号です。"
			Case eEXC.EXC_GYOOVER
				strMsg = "行あふれのため表示できません。"
			Case eEXC.EXC_USED
				strMsg = "指定された" & excSubMsg & "は他の処理により使用中です。"
			Case eEXC.EXC_STARTING
				strMsg = excSubMsg & "を修正中です。"
			Case eEXC.EXC_DBRESTOREERR
				strMsg = "データベースは使用中のため、復旧できませんでした。"
			Case eEXC.EXC_HANISTREND
				strMsg = excSubMsg & "の開始・終了範囲を正しく入力してください。"
			' This is the only case that wraps excSubMsg in the 『』 brackets, inside a longer fixed
			' sentence.
			Case eEXC.EXC_SEIKYULITTLE
				strMsg = "請求先『" & excSubMsg & "』への請求額が入金済みの額を下回るため、修正できません。"
			' Values outside the listed members show excSubMsg followed by a marker saying the
			' warning is unregistered, always with the Warning icon and a single OK button.
			Case Else
				strMsg = excSubMsg & "。（警告メッセージ未登録）"
		End Select
		'　共通ダイアログ機能コール
		MessageBox.Show( _
				strMsg, _
				dialogTtl, _
				MessageBoxButtons.OK, _
				MessageBoxIcon.Warning, _
				MessageBoxDefaultButton.Button1)
	End Sub
	'-------------------------------------------------------------------------
	Public Enum eMSG As Integer
	   ''' <summary>
	   ''' MSG_REG is 6000, and the implicit members count up to MSG_UPDATE at 6006. After the
	   ''' explicit 6009, 6014 and 6020 the runs continue, so MSG_ADD is 6011, MSG_REG_PRINT is 6018
	   ''' and MSG_COMPLETERESTORE is 6024.
	   ''' </summary>
	   MSG_REG = 6000			  	'登録します。よろしいですか？
	   MSG_PRINT					'印刷します。よろしいですか？
	   MSG_END						'終了します。よろしいですか？
	   MSG_CANCEL					'取消します。よろしいですか？
	   MSG_INPUTCANCEL				'画面の入力内容を取消します。よろしいですか？
	   MSG_DEL						'　　　　　　　　　　　　　　　削除します。よろしいですか？
	   MSG_UPDATE					'更新処理を実行します。よろしいですか？
	   MSG_COMPLETEUPDATING = 6009	'更新処理が終了しました。
	   MSG_DISPCANCEL				'　　　　　　　　　　　　　の画面表示を取消します。よろしいですか？
	   MSG_ADD						'　　　　　　　　　　　　　　追加します。よろしいですか？
	   MSG_SETOK = 6014				'　　　　に設定しました。
	   MSG_REGUPDATE				'上書きします。よろしいですか？
	   MSG_DAIYO					'　　　　　　　　　　　　　代用します。よろしいですか？
	   MSG_REGUPDATE2				'　　　　　　　　　　　　　上書きしてよろしいですか？
	   MSG_REG_PRINT				'　　　　伝票を印刷しますか？
	   MSG_SELECTKSGRP = 6020		'作業点数を算出する型式のグループが特定できません。\r\n選択してください
	   MSG_BACKUP					'データ退避処理を実行します。よろしいですか？
	   MSG_RESTORE					'データ復旧処理を実行します。よろしいですか？
	   MSG_COMPLETEBACKUP			'データ退避処理が終了しました。
	   MSG_COMPLETERESTORE			'データ復旧処理が終了しました。
	End Enum
    ''' <summary>
    ''' メッセージダイアログを表示する機能
    ''' <para>作成日　：2007/10/27
    ''' 最終更新日　：2007/10/27</para></summary>
    ''' <param name="msgNo">メッセージ番号</param>
    ''' <param name="subNo">メッセージNO２</param>
    ''' <param name="dialogTtl">ダイアログタイトル</param>
    ''' <param name="subMsg">追加メッセージ</param>
    ''' <returns>共通ダイアログ戻り値</returns>
    ''' <destructor>なし</destructor>
    ''' <remarks>
    ''' null値は許容せず</remarks>
    Public Function msgDialog( _
            ByVal msgNo As eMSG, _
            ByVal subNo As Integer, _
            ByVal dialogTtl As String, _
           Optional ByVal subMsg As String = "") _
            As System.Windows.Forms.DialogResult
        '--- 宣言 ---
        Dim strMsg As String    '//編集用メッセージ
        ' Every case below assigns buttons, icon and defaultButton, so these starting values never
        ' reach MessageBox.Show. A new case must set all three, or icon and defaultButton go out
        ' as their zero values.
        Dim buttons As MessageBoxButtons = MessageBoxButtons.OK    '//ボタン種類
        Dim defaultButton As MessageBoxDefaultButton    '//デフォルトボタン
        Dim icon As MessageBoxIcon  '//表示記号
        '--- メッセージ番号と呼応するメッセージを生成する ---
        Select Case msgNo
            ' Confirmation prompts use Yes/No with the Question icon and return DialogResult.Yes
            ' or DialogResult.No; notices use OK with the Information icon and return
            ' DialogResult.OK.
            Case eMSG.MSG_REG
                strMsg = "登録します。よろしいですか？"
                buttons = MessageBoxButtons.YesNo
                icon = MessageBoxIcon.Question
                defaultButton = MessageBoxDefaultButton.Button1
            Case eMSG.MSG_PRINT
                strMsg = subMsg & "印刷します。よろしいですか？"
                buttons = MessageBoxButtons.YesNo
                icon = MessageBoxIcon.Question
                defaultButton = MessageBoxDefaultButton.Button1
            ' MSG_END, MSG_CANCEL, MSG_INPUTCANCEL, MSG_DEL, MSG_DISPCANCEL and MSG_ADD default to
            ' Button2, so pressing Enter without choosing answers No. Every other Yes/No prompt
            ' here defaults to Yes.
            Case eMSG.MSG_END
                strMsg = "終了します。よろしいですか？"
                buttons = MessageBoxButtons.YesNo
                icon = MessageBoxIcon.Question
                defaultButton = MessageBoxDefaultButton.Button2
            Case eMSG.MSG_CANCEL
                strMsg = "取消します。よろしいですか？"
                buttons = MessageBoxButtons.YesNo
                icon = MessageBoxIcon.Question
                defaultButton = MessageBoxDefaultButton.Button2
            Case eMSG.MSG_INPUTCANCEL
                strMsg = "画面の入力内容を取消します。よろしいですか？"
                buttons = MessageBoxButtons.YesNo
                icon = MessageBoxIcon.Question
                defaultButton = MessageBoxDefaultButton.Button2
            Case eMSG.MSG_DEL
                strMsg = subMsg & "削除します。よろしいですか？"
                buttons = MessageBoxButtons.YesNo
                icon = MessageBoxIcon.Question
                defaultButton = MessageBoxDefaultButton.Button2
            Case eMSG.MSG_UPDATE
                strMsg = "更新処理を実行します。よろしいですか？"
                buttons = MessageBoxButtons.YesNo
                icon = MessageBoxIcon.Question
                defaultButton = MessageBoxDefaultButton.Button1
            ' MSG_COMPLETEUPDATING, MSG_SETOK, MSG_SELECTKSGRP, MSG_COMPLETEBACKUP and
            ' MSG_COMPLETERESTORE only inform, so they offer a single OK button.
            Case eMSG.MSG_COMPLETEUPDATING
                strMsg = subMsg & "更新処理が終了しました。"
                buttons = MessageBoxButtons.OK
                icon = MessageBoxIcon.Information
                defaultButton = MessageBoxDefaultButton.Button1
            Case eMSG.MSG_DISPCANCEL
                strMsg = subMsg & "画面の表示を取消します。よろしいですか？"
                buttons = MessageBoxButtons.YesNo
                icon = MessageBoxIcon.Question
                defaultButton = MessageBoxDefaultButton.Button2
            Case eMSG.MSG_ADD
                strMsg = subMsg & "追加します。よろしいですか？"
                buttons = MessageBoxButtons.YesNo
                icon = MessageBoxIcon.Question
                defaultButton = MessageBoxDefaultButton.Button2
            Case eMSG.MSG_SETOK
                strMsg = subMsg & "に設定しました。"
                buttons = MessageBoxButtons.OK
                icon = MessageBoxIcon.Information
                defaultButton = MessageBoxDefaultButton.Button1
            Case eMSG.MSG_REGUPDATE
                strMsg = "上書きします。よろしいですか？"
                buttons = MessageBoxButtons.YesNo
                icon = MessageBoxIcon.Question
                defaultButton = MessageBoxDefaultButton.Button1
            Case eMSG.MSG_DAIYO
                strMsg = subMsg & "代用します。よろしいですか？"
                buttons = MessageBoxButtons.YesNo
                icon = MessageBoxIcon.Question
                defaultButton = MessageBoxDefaultButton.Button1
            Case eMSG.MSG_REGUPDATE2
                strMsg = subMsg & "上書きしてよろしいですか？"
                buttons = MessageBoxButtons.YesNo
                icon = MessageBoxIcon.Question
                defaultButton = MessageBoxDefaultButton.Button1
            Case eMSG.MSG_REG_PRINT
                ' One Yes/No box carries both the completion notice and the print question; subMsg
                ' is inserted between the completion sentence and 伝票を印刷しますか？.
                strMsg = "更新処理が終了しました。" & subMsg & "伝票を印刷しますか？"
                buttons = MessageBoxButtons.YesNo
                icon = MessageBoxIcon.Question
                defaultButton = MessageBoxDefaultButton.Button1
            Case eMSG.MSG_SELECTKSGRP
                strMsg = "作業点数を算出する型式のグループが特定できません。" & vbCrLf & _
                            "選択してください。"
                buttons = MessageBoxButtons.OK
                icon = MessageBoxIcon.Information
                defaultButton = MessageBoxDefaultButton.Button1
            Case eMSG.MSG_BACKUP
                strMsg = "データ退避処理を実行します。よろしいですか？"
                buttons = MessageBoxButtons.YesNo
                icon = MessageBoxIcon.Question
                defaultButton = MessageBoxDefaultButton.Button1
            Case eMSG.MSG_RESTORE
                strMsg = "データ復旧処理を実行します。よろしいですか？"
                buttons = MessageBoxButtons.YesNo
                icon = MessageBoxIcon.Question
                defaultButton = MessageBoxDefaultButton.Button1
            Case eMSG.MSG_COMPLETEBACKUP
                strMsg = "データ退避処理が終了しました。"
                buttons = MessageBoxButtons.OK
                icon = MessageBoxIcon.Information
                defaultButton = MessageBoxDefaultButton.Button1
            Case eMSG.MSG_COMPLETERESTORE
                strMsg = "データ復旧処理が終了しました。"
                buttons = MessageBoxButtons.OK
                icon = MessageBoxIcon.Information
                defaultButton = MessageBoxDefaultButton.Button1
            ' Unknown numbers still return a DialogResult, namely OK, so a caller that tests only
            ' for Yes treats them as No.
            Case Else   '定義されていないメッセージ番号
                strMsg = subMsg & "。（メッセージ番号未登録）"
                buttons = MessageBoxButtons.OK
                icon = MessageBoxIcon.Information
                defaultButton = MessageBoxDefaultButton.Button1
        End Select
        '　共通ダイアログ機能コール
        Return MessageBox.Show( _
                strMsg, _
                dialogTtl, _
                buttons, _
                icon, _
                defaultButton)
    End Function
End Module
