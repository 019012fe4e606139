' Reads, claims and releases the one MSTSHARYO row chosen by mSHARYO_CD, copying its columns into
' this class's member fields through the column index constants. Sansho only reads the row and
' reports whether it exists or is marked deleted. HAITASansho reads it and sets MNT_FLG to 1 so
' other callers see it as held, or inserts a held placeholder row when none exists. Haita_Reset
' then clears that flag or deletes the row. Each method opens a connection through Db_Access only
' when none is open and closes only the one it opened, so a caller's open Db_Access.Cn stays open.
Option Strict Off
Option Explicit On

Imports ADODB

Partial Public Class mstAccessCommon
	
	Partial Public Class mstSHARYO_Access
		
		'--------------------------------------------------------------------
		'機能：照会処理
		'引数：なし
		'戻値：0= 該当レコードあり
		'   　　1= 車両コード不正
		'   　　2= 該当レコードなし
		'   　　3= 該当レコードあり、但し削除済（助言Ｂ対象）
		'            99= エラー
		'備考：
		'--------------------------------------------------------------------
		Public Function Sansho() As Byte
			
			Dim RecodeSelect As Recordset
			Dim strSelect As String
			Dim OwnCn As Boolean
			
			Try 
				
				' The result starts as errorNothing and is replaced only by a later failure or by
				' the deleted-mark check, so a found live row keeps it.
				Sansho = sanshoError.errorNothing
				
				'車両コード=nullならエラー
				If mSHARYO_CD < 0 Then
					' A negative code counts as unset, so errorKey is returned before any
					' connection is opened.
					Sansho = sanshoError.errorKey
					Exit Function
				End If
				
				' OwnCn records whether this call opened the connection. Only then is the
				' connection closed, on both the normal path and in the Catch.
				OwnCn = False
				'２重オープン回避
				If Db_Access.Cn Is Nothing Then
					If Db_Access.Dbo_Connect() = False Then
						' A failed connect gives errorOther, the same value an exception gives.
						Sansho = sanshoError.errorOther
						Exit Function
					Else
						OwnCn = True
					End If
				End If
				
				'車両基本マスタ読込み
				strSelect = "Select * From MSTSHARYO Where SHARYO_CD=" & mSHARYO_CD
				
				' The key is appended as a number, for example mSHARYO_CD = 120 gives "...Where
				' SHARYO_CD=120". The cursor and lock type match the other two methods.
				RecodeSelect = New Recordset
				RecodeSelect.Open(strSelect, Db_Access.Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				
				'レコードがあれば
				If RecodeSelect.EOF = True Then
					' With no matching row, every member field keeps the value it held before the
					' call.
					Sansho = sanshoError.errorNoData
				Else
					'取得
					mSHANO_RIKUUN = RecodeSelect.Fields(nSHANO_RIKUUN).Value
					mSHANO_KIGO = RecodeSelect.Fields(nSHANO_KIGO).Value
					mSHANO_BANGO = RecodeSelect.Fields(nSHANO_BANGO).Value
					mYUKO_YMD = RecodeSelect.Fields(nYUKO_YMD).Value
					mKATA_NO = RecodeSelect.Fields(nKATA_NO).Value
					mRUI_NO = RecodeSelect.Fields(nRUI_NO).Value
					mSHIRUI_EDA_NO = RecodeSelect.Fields(nSHIRUI_EDA_NO).Value
					mTEBUN_CD = RecodeSelect.Fields(nTEBUN_CD).Value
					mTOROKU_YMD = RecodeSelect.Fields(nTOROKU_YMD).Value
					mSHODO_YM = RecodeSelect.Fields(nSHODO_YM).Value
					mSHUBETSU_CD = RecodeSelect.Fields(nSHUBETSU_CD).Value
					mYOTO_CD = RecodeSelect.Fields(nYOTO_CD).Value
					mJJ_CD = RecodeSelect.Fields(nJJ_CD).Value
					mKEIJO_CD = RecodeSelect.Fields(nKEIJO_CD).Value
					mMAKER_CD = RecodeSelect.Fields(nMAKER_CD).Value
					mSHAMEI_CD = RecodeSelect.Fields(nSHAMEI_CD).Value
					mKATASHIKI = RecodeSelect.Fields(nKATASHIKI).Value
					mKAIZO_FLG = RecodeSelect.Fields(nKAIZO_FLG).Value
					mSHADAI = RecodeSelect.Fields(nSHADAI).Value
					mGENDOKI = RecodeSelect.Fields(nGENDOKI).Value
					mTEIIN1 = RecodeSelect.Fields(nTEIIN1).Value
					mTEIIN2 = RecodeSelect.Fields(nTEIIN2).Value
					mMAX_SEKISAI1 = RecodeSelect.Fields(nMAX_SEKISAI1).Value
					mMAX_SEKISAI2 = RecodeSelect.Fields(nMAX_SEKISAI2).Value
					mZEN_MAEJIKU_JU = RecodeSelect.Fields(nZEN_MAEJIKU_JU).Value
					mZEN_ATOJIKU_JU = RecodeSelect.Fields(nZEN_ATOJIKU_JU).Value
					mNAGASA = RecodeSelect.Fields(nNAGASA).Value
					mHABA = RecodeSelect.Fields(nHABA).Value
					mTAKASA = RecodeSelect.Fields(nTAKASA).Value
					mHAIKIRYO = RecodeSelect.Fields(nHAIKIRYO).Value
					mNENRYO_KBN = RecodeSelect.Fields(nNENRYO_KBN).Value
					mSHARYO_JURYO = RecodeSelect.Fields(nSHARYO_JURYO).Value
					mSUM_JURYO1 = RecodeSelect.Fields(nSUM_JURYO1).Value
					mSUM_JURYO2 = RecodeSelect.Fields(nSUM_JURYO2).Value
					mATO_MAEJIKU_JU = RecodeSelect.Fields(nATO_MAEJIKU_JU).Value
					mATO_ATOJIKU_JU = RecodeSelect.Fields(nATO_ATOJIKU_JU).Value
					mCOLOR_NO = RecodeSelect.Fields(nCOLOR_NO).Value
					mSHUTOKU_KBN = RecodeSelect.Fields(nSHUTOKU_KBN).Value
					mSHOYUSHA_CD = RecodeSelect.Fields(nSHOYUSHA_CD).Value
					mSHIYOSHA_CD = RecodeSelect.Fields(nSHIYOSHA_CD).Value
					mSEIKYU_CD = RecodeSelect.Fields(nSEIKYU_CD).Value
					mSHAKEN_KBN = RecodeSelect.Fields(nSHAKEN_KBN).Value
					mWEGTAX_KBN = RecodeSelect.Fields(nWEGTAX_KBN).Value
					mJBHOKEN_KBN = RecodeSelect.Fields(nJBHOKEN_KBN).Value
					mTRIM_NO = RecodeSelect.Fields(nTRIM_NO).Value
					mBIKO = RecodeSelect.Fields(nBIKO).Value
					mKEY_WORD = RecodeSelect.Fields(nKEY_WORD).Value
					mKEY_WORD1 = RecodeSelect.Fields(nKEY_WORD1).Value
					mKEY_WORD2 = RecodeSelect.Fields(nKEY_WORD2).Value
					mKEY_WORD3 = RecodeSelect.Fields(nKEY_WORD3).Value
					mKEY_WORD4 = RecodeSelect.Fields(nKEY_WORD4).Value
					mKEY_WORD5 = RecodeSelect.Fields(nKEY_WORD5).Value
					mJIBAI_YMD = RecodeSelect.Fields(nJIBAI_YMD).Value
					mJIBAI_HOKEN_CD = RecodeSelect.Fields(nJIBAI_HOKEN_CD).Value
					mJIBAI_SHOKEN_NO = RecodeSelect.Fields(nJIBAI_SHOKEN_NO).Value
					mNINI_YMD = RecodeSelect.Fields(nNINI_YMD).Value
					mNINI_HOKEN_CD = RecodeSelect.Fields(nNINI_HOKEN_CD).Value
					mNINI_SHOKEN_NO = RecodeSelect.Fields(nNINI_SHOKEN_NO).Value
					mRECYC_SHREDDER = RecodeSelect.Fields(nRECYC_SHREDDER).Value
					mRECYC_AIRBAG = RecodeSelect.Fields(nRECYC_AIRBAG).Value
					mRECYC_CFC = RecodeSelect.Fields(nRECYC_CFC).Value
					mRECYC_INFORMATION = RecodeSelect.Fields(nRECYC_INFORMATION).Value
					mRECYC_FUND = RecodeSelect.Fields(nRECYC_FUND).Value
					mRECYCLE_FLG = RecodeSelect.Fields(nRECYCLE_FLG).Value
					mMNT_FLG = RecodeSelect.Fields(nMNT_FLG).Value
					mKS_SB = RecodeSelect.Fields(nKS_SB).Value
					
					' A row marked deleted still fills all members but returns errorDelData (3)
					' rather than errorNoData, so callers can tell a deleted row from a missing
					' one.
					If mKS_SB = KS_SB_DEL Then
						Sansho = sanshoError.errorDelData
					End If
				End If
				
				RecodeSelect.Close()
				RecodeSelect = Nothing
				
				If OwnCn = True Then
					Db_Access.Dbo_Close()
				End If
				
			Catch excp As Exception 
				
				' The exception is shown through errorCatchDialog and the result becomes
				' errorOther (99). Members may be partly filled if the error arose during the
				' copy.
				dialogCommon.errorCatchDialog(excp, "")
				If OwnCn = True Then
					Db_Access.Dbo_Close()
				End If
				Sansho = sanshoError.errorOther
			End Try
			
		End Function
		
		
		'--------------------------------------------------------------------
		'機能：排他チェック処理
		'引数：なし
		'戻値：0= 占有状態にない
		'   　　1= 更新が成功した状態
		'   　　2= 他ユーザーが更新又は削除のために読込んだレコード
		'            99= エラー
		'備考：
		'--------------------------------------------------------------------
		Public Function HAITASansho() As Byte
			
			' Claims the record for editing through MNT_FLG. Returns 1 when this call set the flag
			' and 2 when the flag was already set. When no record exists, it adds one and returns
			' 0. A record marked deleted and not held returns 99, the same value as an error.
			Dim RecodeSelect As Recordset
			Dim strSelect As String
			Dim OwnCn As Boolean
			
			Try 
				
				' OwnCn plays the same role as in Sansho: an owned connection is closed on every
				' exit path below.
				OwnCn = False
				
				'２重オープン回避
				If Db_Access.Cn Is Nothing Then
					If Db_Access.Dbo_Connect() = False Then
						' A failed connect returns 99, the same value an exception or a deleted,
						' unheld row gives.
						HAITASansho = 99
						Exit Function
					Else
						OwnCn = True
					End If
				End If
				
				'車両基本マスタ読込み
				
				strSelect = "SELECT * FROM MSTSHARYO " & "WHERE SHARYO_CD = " & Str(mSHARYO_CD) & " "
				
				' Str puts a space before a non-negative number, so 120 becomes " 120" inside the
				' WHERE clause. Unlike Sansho, there is no check for a negative code here.
				RecodeSelect = New Recordset
				RecodeSelect.Open(strSelect, Db_Access.Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				
				'レコードがあれば
				If RecodeSelect.EOF = False Then
					
					' The same columns as in Sansho are copied, so after results 1, 2 and 99 from
					' this path the members hold the stored row.
					mSHANO_RIKUUN = RecodeSelect.Fields(nSHANO_RIKUUN).Value
					mSHANO_KIGO = RecodeSelect.Fields(nSHANO_KIGO).Value
					mSHANO_BANGO = RecodeSelect.Fields(nSHANO_BANGO).Value
					mYUKO_YMD = RecodeSelect.Fields(nYUKO_YMD).Value
					mKATA_NO = RecodeSelect.Fields(nKATA_NO).Value
					mRUI_NO = RecodeSelect.Fields(nRUI_NO).Value
					mSHIRUI_EDA_NO = RecodeSelect.Fields(nSHIRUI_EDA_NO).Value
					mTEBUN_CD = RecodeSelect.Fields(nTEBUN_CD).Value
					mTOROKU_YMD = RecodeSelect.Fields(nTOROKU_YMD).Value
					mSHODO_YM = RecodeSelect.Fields(nSHODO_YM).Value
					mSHUBETSU_CD = RecodeSelect.Fields(nSHUBETSU_CD).Value
					mYOTO_CD = RecodeSelect.Fields(nYOTO_CD).Value
					mJJ_CD = RecodeSelect.Fields(nJJ_CD).Value
					mKEIJO_CD = RecodeSelect.Fields(nKEIJO_CD).Value
					mMAKER_CD = RecodeSelect.Fields(nMAKER_CD).Value
					mSHAMEI_CD = RecodeSelect.Fields(nSHAMEI_CD).Value
					mKATASHIKI = RecodeSelect.Fields(nKATASHIKI).Value
					mKAIZO_FLG = RecodeSelect.Fields(nKAIZO_FLG).Value
					mSHADAI = RecodeSelect.Fields(nSHADAI).Value
					mGENDOKI = RecodeSelect.Fields(nGENDOKI).Value
					mTEIIN1 = RecodeSelect.Fields(nTEIIN1).Value
					mTEIIN2 = RecodeSelect.Fields(nTEIIN2).Value
					mMAX_SEKISAI1 = RecodeSelect.Fields(nMAX_SEKISAI1).Value
					mMAX_SEKISAI2 = RecodeSelect.Fields(nMAX_SEKISAI2).Value
					mZEN_MAEJIKU_JU = RecodeSelect.Fields(nZEN_MAEJIKU_JU).Value
					mZEN_ATOJIKU_JU = RecodeSelect.Fields(nZEN_ATOJIKU_JU).Value
					mNAGASA = RecodeSelect.Fields(nNAGASA).Value
					mHABA = RecodeSelect.Fields(nHABA).Value
					mTAKASA = RecodeSelect.Fields(nTAKASA).Value
					mHAIKIRYO = RecodeSelect.Fields(nHAIKIRYO).Value
					mNENRYO_KBN = RecodeSelect.Fields(nNENRYO_KBN).Value
					mSHARYO_JURYO = RecodeSelect.Fields(nSHARYO_JURYO).Value
					mSUM_JURYO1 = RecodeSelect.Fields(nSUM_JURYO1).Value
					mSUM_JURYO2 = RecodeSelect.Fields(nSUM_JURYO2).Value
					mATO_MAEJIKU_JU = RecodeSelect.Fields(nATO_MAEJIKU_JU).Value
					mATO_ATOJIKU_JU = RecodeSelect.Fields(nATO_ATOJIKU_JU).Value
					mCOLOR_NO = RecodeSelect.Fields(nCOLOR_NO).Value
					mSHUTOKU_KBN = RecodeSelect.Fields(nSHUTOKU_KBN).Value
					mSHOYUSHA_CD = RecodeSelect.Fields(nSHOYUSHA_CD).Value
					mSHIYOSHA_CD = RecodeSelect.Fields(nSHIYOSHA_CD).Value
					mSEIKYU_CD = RecodeSelect.Fields(nSEIKYU_CD).Value
					mSHAKEN_KBN = RecodeSelect.Fields(nSHAKEN_KBN).Value
					mWEGTAX_KBN = RecodeSelect.Fields(nWEGTAX_KBN).Value
					mJBHOKEN_KBN = RecodeSelect.Fields(nJBHOKEN_KBN).Value
					mTRIM_NO = RecodeSelect.Fields(nTRIM_NO).Value
					mBIKO = RecodeSelect.Fields(nBIKO).Value
					mKEY_WORD = RecodeSelect.Fields(nKEY_WORD).Value
					mKEY_WORD1 = RecodeSelect.Fields(nKEY_WORD1).Value
					mKEY_WORD2 = RecodeSelect.Fields(nKEY_WORD2).Value
					mKEY_WORD3 = RecodeSelect.Fields(nKEY_WORD3).Value
					mKEY_WORD4 = RecodeSelect.Fields(nKEY_WORD4).Value
					mKEY_WORD5 = RecodeSelect.Fields(nKEY_WORD5).Value
					mJIBAI_YMD = RecodeSelect.Fields(nJIBAI_YMD).Value
					mJIBAI_HOKEN_CD = RecodeSelect.Fields(nJIBAI_HOKEN_CD).Value
					mJIBAI_SHOKEN_NO = RecodeSelect.Fields(nJIBAI_SHOKEN_NO).Value
					mNINI_YMD = RecodeSelect.Fields(nNINI_YMD).Value
					mNINI_HOKEN_CD = RecodeSelect.Fields(nNINI_HOKEN_CD).Value
					mNINI_SHOKEN_NO = RecodeSelect.Fields(nNINI_SHOKEN_NO).Value
					mRECYC_SHREDDER = RecodeSelect.Fields(nRECYC_SHREDDER).Value
					mRECYC_AIRBAG = RecodeSelect.Fields(nRECYC_AIRBAG).Value
					mRECYC_CFC = RecodeSelect.Fields(nRECYC_CFC).Value
					mRECYC_INFORMATION = RecodeSelect.Fields(nRECYC_INFORMATION).Value
					mRECYC_FUND = RecodeSelect.Fields(nRECYC_FUND).Value
					mRECYCLE_FLG = RecodeSelect.Fields(nRECYCLE_FLG).Value
					mMNT_FLG = RecodeSelect.Fields(nMNT_FLG).Value
					mKS_SB = RecodeSelect.Fields(nKS_SB).Value
					
					' This check comes before the MNT_FLG test, so a record marked deleted is
					' never flagged as being edited. A held one, such as the placeholder another
					' user's call added, goes on to that test and gets 2.
					If mKS_SB = KS_SB_DEL And mMNT_FLG <> 1 Then
						' The recordset and the owned connection are closed here because this
						' early exit skips the closing code at the end.
						HAITASansho = 99
						RecodeSelect.Close()
						RecodeSelect = Nothing
						If OwnCn = True Then
							Db_Access.Dbo_Close()
						End If
						Exit Function
					End If
					
					If mMNT_FLG = 1 Then
						RecodeSelect.Close()
						RecodeSelect = Nothing
						If OwnCn = True Then
							Db_Access.Dbo_Close()
						End If
						' The row is already held, so 2 is returned and the row is left unchanged.
						HAITASansho = 2
						Exit Function
					Else
						' The flag is written through the pessimistically locked recordset and
						' saved by Update. mMNT_FLG keeps the value that was read, not 1.
						RecodeSelect.Fields(nMNT_FLG).Value = 1
						RecodeSelect.Update()
					End If
					
					RecodeSelect.Close()
					RecodeSelect = Nothing
					
					' 1 means this call claimed an existing row; Haita_Reset with Mode 1 releases
					' it.
					HAITASansho = 1
				Else
					
					' The empty recordset is closed before the insert below.
					RecodeSelect.Close()
					RecodeSelect = Nothing
					
					' The placeholder is written both held and deleted. A later HAITASansho on it
					' returns 2, and Sansho reports it as errorDelData.
					mMNT_FLG = 1
					mKS_SB = KS_SB_DEL
					
					' Toroku is called with trkFlg.torokuInsert while an owned connection is still
					' open. Its return value is not checked.
					Call Toroku(trkFlg.torokuInsert)
					' 0 tells the caller the row was newly added, so undoing it means deleting it
					' through Haita_Reset with a Mode other than 1.
					HAITASansho = 0
				End If
				
				If OwnCn = True Then
					Db_Access.Dbo_Close()
				End If
				
			Catch excp As Exception 
				
				' After the dialog, the recordset goes to Db_Access.Rs_Close and an owned
				' connection is closed, then 99 is returned.
				dialogCommon.errorCatchDialog(excp, "")
				Db_Access.Rs_Close(RecodeSelect)
				If OwnCn = True Then
					Db_Access.Dbo_Close()
				End If
				
				HAITASansho = 99
			End Try
			
		End Function
		
		'--------------------------------------------------------------------
		'機能：排他チェック後戻り処理
		'引数：なし
		'戻値：True:正常終了、False:エラー終了
		'   　　
		'備考：
		'--------------------------------------------------------------------
		Public Function Haita_Reset(ByVal Mode As Byte) As Boolean
			
			Dim RecodeSelect As Recordset
			Dim strSelect As String
			Dim OwnCn As Boolean
			
			Try 
				
				OwnCn = False
				
				'２重オープン回避
				If Db_Access.Cn Is Nothing Then
					If Db_Access.Dbo_Connect() = False Then
						' A failed connect returns False without touching the row.
						Haita_Reset = False
						Exit Function
					Else
						OwnCn = True
					End If
				End If
				
				'車両基本マスタ読込み
				
				strSelect = "SELECT * FROM MSTSHARYO " & "WHERE SHARYO_CD = " & Str(mSHARYO_CD) & " "
				
				' This is the same query, cursor and lock as HAITASansho, so the reset acts on
				' exactly the row that call claimed or inserted.
				RecodeSelect = New Recordset
				RecodeSelect.Open(strSelect, Db_Access.Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				
				'レコードがあれば
				If RecodeSelect.EOF = False Then
					' Mode 1 clears MNT_FLG, releasing a claim on an existing row. Any other Mode
					' deletes the row, which suits the placeholder HAITASansho inserts when it
					' returns 0. The delete checks neither flag, so it removes whatever row has
					' this code.
					If Mode = 1 Then
						RecodeSelect.Fields(nMNT_FLG).Value = 0
						RecodeSelect.Update()
					Else
						RecodeSelect.Delete()
					End If
				End If
				
				' A missing row is not treated as an error: the reset still returns True.
				RecodeSelect.Close()
				RecodeSelect = Nothing
				
				If OwnCn = True Then
					Db_Access.Dbo_Close()
				End If
				
				Haita_Reset = True
			Catch excp As Exception 
				
				' Any exception is shown through the dialog, an owned connection is closed, and
				' False is returned.
				dialogCommon.errorCatchDialog(excp, "")
				If OwnCn = True Then
					Db_Access.Dbo_Close()
				End If
				
				Haita_Reset = False
				
			End Try
			
		End Function
	End Class
End Class
