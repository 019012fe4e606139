' Reads and writes two master tables, insurance companies in MSTHKNCOMP and inspection periods in
' MSTSHAKEN, through ADODB recordsets on the shared Db_Access connection. Each Access class holds
' one row in public fields keyed by a code. Sansho fills the fields from that row, Toroku inserts
' or updates the row from the fields, and Sakujo marks the row deleted by setting KS_SB to
' KS_SB_DEL instead of removing it. Each method connects only when no connection exists and closes
' only a connection it opened, so a caller may keep one connection open across several calls.
' mstSHAKEN_All reads every non-deleted inspection period into an array once, at construction, and
' serves the rows by index or by code.
Option Strict Off
Option Explicit On

Partial Public Class mstAccessCommon
	
	'保険会社コード・保険会社名称マスターテンーブル(日本語)
	Public Class mstHKNCOMP_Access
		
		'保険会社コード
		Public mHKNCOMP_CD As Byte
		'保険会社名称(日本語)
		Public mHKNCOMP_NM As String
		'保険会社名称(日本語)(6バイト)
		Public mHKNCOMP_RYAKU As String
		'代理店記号(日本語)
		Public mAGENCY_CD As String
		'代理店店舗名称(1)(日本語)
		Public mAGENCY_NM1 As String
		'代理店店舗名称(2)(日本語)
		Public mAGENCY_NM2 As String
		'継続料カード、口座振込依頼書宛支払合計金額1(日本語)
		Public mFURIKOMI_COMMS1 As Integer
		'継続料カード、口座振込依頼書宛支払合計金額2(日本語)
		Public mFURIKOMI_COMMS2 As Integer
		''' <summary>
		''' The constructor does not reset this field, so it stays at the Integer default 0 until
		''' Sansho reads it or a caller sets it.
		''' </summary>
		Public mCOMMS_SHIKII As Integer
		'代理店の業手算出額
		Public mAGENCY_COMMS As Integer
		'データ使用区分（０：未使用(未定)　１：使用　９：削除）
		Public mKS_SB As Byte
		
		'更新日
		Private mKS_YMD As Integer
		
		''' <summary>
		''' Sets every text field to an empty string and every code and amount to 0, so an untouched
		''' instance has key 0, which Sansho rejects as errorKey.
		''' </summary>
		Public Sub New()
			' このクラスの新しいインスタンスを初期化する
			MyBase.New()
			
			mHKNCOMP_CD = 0
			mHKNCOMP_NM = ""
			mHKNCOMP_RYAKU = ""
			mAGENCY_CD = ""
			mAGENCY_NM1 = ""
			mAGENCY_NM2 = ""
			mFURIKOMI_COMMS1 = 0
			mFURIKOMI_COMMS2 = 0
			mKS_SB = 0
			' The update date is fixed here as an eight-digit yyyyMMdd integer, so Toroku and
			' Sakujo write the day the object was created, not the day they run.
			mKS_YMD = CInt(Format(Now, "yyyyMMdd"))
			
		End Sub
		
		''' <summary>
		''' Column names of MSTHKNCOMP, used as the Fields keys by all three methods below.
		''' </summary>
		Private Const nHKNCOMP_CD As String = "HKNCOMP_CD"
		Private Const nHKNCOMP_NM As String = "HKNCOMP_NM"
		Private Const nHKNCOMP_RYAKU As String = "HKNCOMP_RYAKU"
		Private Const nAGENCY_CD As String = "AGENCY_CD"
		Private Const nAGENCY_NM1 As String = "AGENCY_NM1"
		Private Const nAGENCY_NM2 As String = "AGENCY_NM2"
		Private Const nFURIKOMI_COMMS1 As String = "FURIKOMI_COMMS1"
		Private Const nFURIKOMI_COMMS2 As String = "FURIKOMI_COMMS2"
		Private Const nCOMMS_SHIKII As String = "COMMS_SHIKII"
		Private Const nAGENCY_COMMS As String = "AGENCY_COMMS"
		Private Const nKS_SB As String = "KS_SB"
		Private Const nKS_YMD As String = "KS_YMD"
		''' <summary>
		''' Writes the current fields to the row whose HKNCOMP_CD equals mHKNCOMP_CD. torokuInsert
		''' only adds a missing row, torokuUpdate only changes an existing row, and torokuAuto does
		''' either. The result is False for a mismatched case, for a torokuAuto update of a row
		''' marked deleted, on connection failure, or on an exception, which also shows the error
		''' dialog.
		''' </summary>
		Public Function Toroku(ByVal torokuFlg As mstAccessCommon.trkFlg) As Boolean
			Dim OwnCn As Boolean = False
			Dim OrSet As ADODB.Recordset
			Dim strSql As String
			'追加・変更を選択
			Try
				' Starts as success, and each refused branch resets it to False, so True means a
				' row was written.
				Toroku = True
				' A connection is opened only when none exists, and OwnCn records that this call
				' opened it. Finally then closes only its own connection and leaves a caller's
				' shared one open.
				If Db_Access.Cn Is Nothing Then
					If Db_Access.Dbo_Connect = False Then
						Toroku = False
						Exit Function
					End If
					OwnCn = True
				End If
				' The key is a Byte, so the condition is a plain number from 0 to 255. Only the
				' first matching row is read or written.
				strSql = "Select * From MSTHKNCOMP Where HKNCOMP_CD=" & mHKNCOMP_CD.ToString
				OrSet = New ADODB.Recordset
				' The dynamic cursor with optimistic locking makes the recordset updatable, which
				' AddNew and Update need.
				OrSet.Open(strSql, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
				'データあり？
				If OrSet.EOF Then
					' No row has this code, so only the insert modes may create one. torokuUpdate
					' on a missing code returns False.
					If (torokuFlg = mstAccessCommon.trkFlg.torokuInsert) Or (torokuFlg = mstAccessCommon.trkFlg.torokuAuto) Then
						OrSet.AddNew()
						' The key column is written only when the row is added. The update branch
						' leaves it alone because it was the search condition.
						OrSet.Fields(nHKNCOMP_CD).Value = mHKNCOMP_CD
						OrSet.Fields(nHKNCOMP_NM).Value = mHKNCOMP_NM
						OrSet.Fields(nHKNCOMP_RYAKU).Value = mHKNCOMP_RYAKU
						OrSet.Fields(nAGENCY_CD).Value = mAGENCY_CD
						OrSet.Fields(nAGENCY_NM1).Value = mAGENCY_NM1
						OrSet.Fields(nAGENCY_NM2).Value = mAGENCY_NM2
						OrSet.Fields(nFURIKOMI_COMMS1).Value = mFURIKOMI_COMMS1
						OrSet.Fields(nFURIKOMI_COMMS2).Value = mFURIKOMI_COMMS2
						OrSet.Fields(nCOMMS_SHIKII).Value = mCOMMS_SHIKII
						OrSet.Fields(nAGENCY_COMMS).Value = mAGENCY_COMMS
						OrSet.Fields(nKS_SB).Value = mKS_SB
						OrSet.Fields(nKS_YMD).Value = mKS_YMD
						OrSet.Update()
					Else
						Toroku = False
					End If
				Else
					
					If (torokuFlg = mstAccessCommon.trkFlg.torokuUpdate) Or (torokuFlg = mstAccessCommon.trkFlg.torokuAuto) Then
						' Under torokuAuto a row already marked deleted is left untouched. An
						' explicit torokuUpdate overwrites it, including KS_SB, which can bring it
						' back into use.
						If (torokuFlg = mstAccessCommon.trkFlg.torokuAuto) And (OrSet.Fields(nKS_SB).Value = KS_SB_DEL) Then
							Toroku = False
						Else
							OrSet.Fields(nHKNCOMP_NM).Value = mHKNCOMP_NM
							OrSet.Fields(nHKNCOMP_RYAKU).Value = mHKNCOMP_RYAKU
							OrSet.Fields(nAGENCY_CD).Value = mAGENCY_CD
							OrSet.Fields(nAGENCY_NM1).Value = mAGENCY_NM1
							OrSet.Fields(nAGENCY_NM2).Value = mAGENCY_NM2
							OrSet.Fields(nFURIKOMI_COMMS1).Value = mFURIKOMI_COMMS1
							OrSet.Fields(nFURIKOMI_COMMS2).Value = mFURIKOMI_COMMS2
							OrSet.Fields(nCOMMS_SHIKII).Value = mCOMMS_SHIKII
							OrSet.Fields(nAGENCY_COMMS).Value = mAGENCY_COMMS
							OrSet.Fields(nKS_SB).Value = mKS_SB
							OrSet.Fields(nKS_YMD).Value = mKS_YMD
							OrSet.Update()
						End If
					Else
						Toroku = False
					End If
				End If
				OrSet.Close()
				OrSet = Nothing
			Catch e As Exception
				' The error is shown to the user rather than rethrown, so callers only see the
				' False result.
				Call dialogCommon.errorCatchDialog(e, "")
				Toroku = False
			Finally
				If OwnCn Then
					Db_Access.Dbo_Close()
				End If
			End Try
		End Function
		
		''' <summary>
		''' Soft-deletes the row for mHKNCOMP_CD by setting KS_SB to KS_SB_DEL and KS_YMD to
		''' mKS_YMD. The other columns are kept, so Sansho later reports errorDelData. Returns False
		''' when no row has the code, the connection fails, or an exception occurs.
		''' </summary>
		Public Function Sakujo() As Boolean
			Dim OwnCn As Boolean = False
			Dim OrSet As ADODB.Recordset
			Dim strSql As String
			Try
				Sakujo = True
				If Db_Access.Cn Is Nothing Then
					If Db_Access.Dbo_Connect = False Then
						Sakujo = False
						Exit Function
					End If
					OwnCn = True
				End If
				strSql = "Select * From MSTHKNCOMP Where HKNCOMP_CD=" & mHKNCOMP_CD.ToString
				OrSet = New ADODB.Recordset
				OrSet.Open(strSql, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
				'データあり？
				If OrSet.EOF Then
					Sakujo = False
				Else
					OrSet.Fields(nKS_SB).Value = KS_SB_DEL
					OrSet.Fields(nKS_YMD).Value = mKS_YMD
					OrSet.Update()
				End If
				OrSet.Close()
				OrSet = Nothing
				
			Catch e As Exception
				Call dialogCommon.errorCatchDialog(e, "")
				Sakujo = False
			Finally
				If OwnCn Then
					Db_Access.Dbo_Close()
				End If
			End Try
		End Function
		
		''' <summary>
		''' Loads the row for mHKNCOMP_CD into the fields and reports the outcome. errorKey means
		''' the code is 0, checked before any connection. errorNoData means the row is absent, and
		''' errorDelData means it is marked deleted but still fills the fields. errorOther means a
		''' connection failure or exception; otherwise errorNothing is returned.
		''' </summary>
		Public Function Sansho() As mstAccessCommon.sanshoError
			Dim OwnCn As Boolean = False
			Dim OrSet As ADODB.Recordset
			Dim strSql As String
			Try
				Sansho = sanshoError.errorNothing
				' Code 0 is the constructor default, so an unset key is refused without a query.
				If mHKNCOMP_CD = 0 Then
					Sansho = sanshoError.errorKey
					Exit Function
				End If
				If Db_Access.Cn Is Nothing Then
					If Db_Access.Dbo_Connect = False Then
						Sansho = sanshoError.errorOther
						Exit Function
					End If
					OwnCn = True
				End If
				strSql = "Select * From MSTHKNCOMP Where HKNCOMP_CD=" & mHKNCOMP_CD.ToString
				OrSet = New ADODB.Recordset
				OrSet.Open(strSql, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
				'データあり？
				If OrSet.EOF Then
					Sansho = sanshoError.errorNoData
				Else
					' These assignments depend on Option Strict Off to convert the field values
					' implicitly. A NULL column raises a conversion error, which ends in
					' errorOther.
					mHKNCOMP_NM = OrSet.Fields(nHKNCOMP_NM).Value
					mHKNCOMP_RYAKU = OrSet.Fields(nHKNCOMP_RYAKU).Value
					mAGENCY_CD = OrSet.Fields(nAGENCY_CD).Value
					mAGENCY_NM1 = OrSet.Fields(nAGENCY_NM1).Value
					mAGENCY_NM2 = OrSet.Fields(nAGENCY_NM2).Value
					mCOMMS_SHIKII = OrSet.Fields(nCOMMS_SHIKII).Value
					mFURIKOMI_COMMS1 = OrSet.Fields(nFURIKOMI_COMMS1).Value
					mFURIKOMI_COMMS2 = OrSet.Fields(nFURIKOMI_COMMS2).Value
					mAGENCY_COMMS = OrSet.Fields(nAGENCY_COMMS).Value
					' KS_YMD is not read back, so mKS_YMD keeps the construction date for a later
					' Toroku or Sakujo.
					mKS_SB = OrSet.Fields(nKS_SB).Value
					' The fields are already filled from the deleted row, so the caller decides
					' whether to use them.
					If mKS_SB = KS_SB_DEL Then
						Sansho = sanshoError.errorDelData
					End If
				End If
				OrSet.Close()
				OrSet = Nothing
				
			Catch e As Exception
				Call dialogCommon.errorCatchDialog(e, "")
				Sansho = sanshoError.errorOther
			Finally
				If OwnCn Then
					Db_Access.Dbo_Close()
				End If
			End Try
		End Function
		
	End Class
	
	Partial Public Class mstHKNCOMP_All
		'Dbo
		Private Const nHKNCOMP_CD As String = "HKNCOMP_CD"
		''' <summary>
		''' These repeat the MSTHKNCOMP column names of mstHKNCOMP_Access, so a renamed column has
		''' to change in both places.
		''' </summary>
		Private Const nHKNCOMP_NM As String = "HKNCOMP_NM"
		Private Const nHKNCOMP_RYAKU As String = "HKNCOMP_RYAKU"
		Private Const nAGENCY_CD As String = "AGENCY_CD"
		Private Const nAGENCY_NM1 As String = "AGENCY_NM1"
		Private Const nAGENCY_NM2 As String = "AGENCY_NM2"
		Private Const nFURIKOMI_COMMS1 As String = "FURIKOMI_COMMS1"
		Private Const nFURIKOMI_COMMS2 As String = "FURIKOMI_COMMS2"
		Private Const nCOMMS_SHIKII As String = "COMMS_SHIKII"
		Private Const nAGENCY_COMMS As String = "AGENCY_COMMS"
		Private Const nKS_SB As String = "KS_SB"
		Private Const nKS_YMD As String = "KS_YMD"
	End Class
	
	'車検期間コード・車検期間名称マスターテーブル
	Partial Public Class mstSHAKEN_Access
		'車検期間コード
		'車検期間名称
		'初度登録用車検期間（年）
		'新規登録・更新用車検期間（年）
		'（月）
		'摘要名称
		'種別コード
		'用途コード
		'自賠責料金コード
		'データ使用区分（０：未使用(未定)　１：使用　９：削除）
		
		
		'更新日
		
		Public Function Toroku(ByVal torokuFlg As mstAccessCommon.trkFlg) As Boolean
			' Makes the same insert-or-update choice by torokuFlg as the insurance company Toroku,
			' keyed on SHAKEN_KBN. Here torokuAuto also overwrites a row already marked deleted,
			' because KS_SB is not checked before the update.
			Dim OwnCn As Boolean = False
			Dim OrSet As ADODB.Recordset
			Dim strSql As String
			'追加・変更を選択
			Try
				Toroku = True
				If Db_Access.Cn Is Nothing Then
					If Db_Access.Dbo_Connect = False Then
						Toroku = False
						Exit Function
					End If
					OwnCn = True
				End If
				' SHAKEN_KBN is matched as a bare number, and only the first matching row is used.
				strSql = "Select * From MSTSHAKEN Where SHAKEN_KBN=" & mSHAKEN_KBN.ToString
				OrSet = New ADODB.Recordset
				OrSet.Open(strSql, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
				'データあり？
				If OrSet.EOF Then
					If (torokuFlg = mstAccessCommon.trkFlg.torokuInsert) Or (torokuFlg = mstAccessCommon.trkFlg.torokuAuto) Then
						OrSet.AddNew()
						OrSet.Fields(nSHAKEN_KBN).Value = mSHAKEN_KBN
						OrSet.Fields(nSHAKEN_KBNNM).Value = mSHAKEN_KBNNM
						OrSet.Fields(nINI_SHAKEN_YEARS).Value = mINI_SHAKEN_YEARS
						OrSet.Fields(nNOR_SHAKEN_YEARS).Value = mNOR_SHAKEN_YEARS
						OrSet.Fields(nTEIKEN_MONTHS).Value = mTEIKEN_MONTHS
						OrSet.Fields(nTEIKEN_NM).Value = mTEIKEN_NM
						OrSet.Fields(nSHUBETSU_CD).Value = mSHUBETSU_CD
						OrSet.Fields(nYOTO_CD).Value = mYOTO_CD
						OrSet.Fields(nJJ_CD).Value = mJJ_CD
						OrSet.Fields(nKS_SB).Value = mKS_SB
						OrSet.Fields(nKS_YMD).Value = mKS_YMD
						OrSet.Update()
					Else
						Toroku = False
					End If
				Else
					
					' An existing row is overwritten whatever its current KS_SB, and KS_SB is
					' replaced with mKS_SB.
					If (torokuFlg = mstAccessCommon.trkFlg.torokuUpdate) Or (torokuFlg = mstAccessCommon.trkFlg.torokuAuto) Then
						OrSet.Fields(nSHAKEN_KBNNM).Value = mSHAKEN_KBNNM
						OrSet.Fields(nINI_SHAKEN_YEARS).Value = mINI_SHAKEN_YEARS
						OrSet.Fields(nNOR_SHAKEN_YEARS).Value = mNOR_SHAKEN_YEARS
						OrSet.Fields(nTEIKEN_MONTHS).Value = mTEIKEN_MONTHS
						OrSet.Fields(nTEIKEN_NM).Value = mTEIKEN_NM
						OrSet.Fields(nSHUBETSU_CD).Value = mSHUBETSU_CD
						OrSet.Fields(nYOTO_CD).Value = mYOTO_CD
						OrSet.Fields(nJJ_CD).Value = mJJ_CD
						OrSet.Fields(nKS_SB).Value = mKS_SB
						OrSet.Fields(nKS_YMD).Value = mKS_YMD
						OrSet.Update()
					Else
						Toroku = False
					End If
				End If
				OrSet.Close()
				OrSet = Nothing
			Catch e As Exception
				Call dialogCommon.errorCatchDialog(e, "")
				Toroku = False
			Finally
				If OwnCn Then
					Db_Access.Dbo_Close()
				End If
			End Try
		End Function
		
		''' <summary>
		''' Marks the MSTSHAKEN row for mSHAKEN_KBN as deleted and stamps KS_YMD with mKS_YMD.
		''' Returns False when the code is absent, the connection fails, or an exception occurs.
		''' </summary>
		Public Function Sakujo() As Boolean
			Dim OwnCn As Boolean = False
			Dim OrSet As ADODB.Recordset
			Dim strSql As String
			Try
				Sakujo = True
				If Db_Access.Cn Is Nothing Then
					If Db_Access.Dbo_Connect = False Then
						Sakujo = False
						Exit Function
					End If
					OwnCn = True
				End If
				strSql = "Select * From MSTSHAKEN Where SHAKEN_KBN=" & mSHAKEN_KBN.ToString
				OrSet = New ADODB.Recordset
				OrSet.Open(strSql, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
				'データあり？
				If OrSet.EOF Then
					Sakujo = False
				Else
					OrSet.Fields(nKS_SB).Value = KS_SB_DEL
					OrSet.Fields(nKS_YMD).Value = mKS_YMD
					OrSet.Update()
				End If
				OrSet.Close()
				OrSet = Nothing
			Catch e As Exception
				Call dialogCommon.errorCatchDialog(e, "")
				Sakujo = False
			Finally
				If OwnCn Then
					Db_Access.Dbo_Close()
				End If
			End Try
		End Function
		
		''' <summary>
		''' Fills the inspection-period fields from the row for mSHAKEN_KBN, using the same result
		''' codes as the insurance company Sansho: errorKey for code 0, errorNoData, errorDelData
		''' with the fields still filled, and errorOther on failure.
		''' </summary>
		Public Function Sansho() As mstAccessCommon.sanshoError
			Dim OwnCn As Boolean = False
			Dim OrSet As ADODB.Recordset
			Dim strSql As String
			Try
				Sansho = sanshoError.errorNothing
				If mSHAKEN_KBN = 0 Then
					Sansho = sanshoError.errorKey
					Exit Function
				End If
				If Db_Access.Cn Is Nothing Then
					If Db_Access.Dbo_Connect = False Then
						Sansho = sanshoError.errorOther
						Exit Function
					End If
					OwnCn = True
				End If
				strSql = "Select * From MSTSHAKEN Where SHAKEN_KBN=" & mSHAKEN_KBN.ToString
				OrSet = New ADODB.Recordset
				OrSet.Open(strSql, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
				'データあり？
				If OrSet.EOF Then
					Sansho = sanshoError.errorNoData
				Else
					mSHAKEN_KBNNM = OrSet.Fields(nSHAKEN_KBNNM).Value
					mINI_SHAKEN_YEARS = OrSet.Fields(nINI_SHAKEN_YEARS).Value
					mNOR_SHAKEN_YEARS = OrSet.Fields(nNOR_SHAKEN_YEARS).Value
					mTEIKEN_MONTHS = OrSet.Fields(nTEIKEN_MONTHS).Value
					mTEIKEN_NM = OrSet.Fields(nTEIKEN_NM).Value
					mSHUBETSU_CD = OrSet.Fields(nSHUBETSU_CD).Value
					mYOTO_CD = OrSet.Fields(nYOTO_CD).Value
					mJJ_CD = OrSet.Fields(nJJ_CD).Value
					mKS_SB = OrSet.Fields(nKS_SB).Value
					If mKS_SB = KS_SB_DEL Then
						Sansho = sanshoError.errorDelData
					End If
				End If
				OrSet.Close()
				OrSet = Nothing
				' The connection is closed both here and in Catch rather than in Finally. Both
				' early exits return before OwnCn is set, so no connection this call opened stays
				' open.
				If OwnCn Then
					Db_Access.Dbo_Close()
				End If
				
			Catch e As Exception
				Call dialogCommon.errorCatchDialog(e, "")
				If OwnCn Then
					Db_Access.Dbo_Close()
				End If
				Sansho = sanshoError.errorOther
			End Try
		End Function
		
	End Class
	
	Public Class mstSHAKEN_All
		''' <summary>
		''' Rows loaded by the constructor, in SHAKEN_KBN order. When nothing was loaded the array
		''' still has one unused slot, so recCnt, not the array length, bounds every access.
		''' </summary>
		Private AllmSHAKEN As mmSHAKEN()
		''' <summary>
		''' Number of usable rows. It stays 0 after an empty result, a failed connection or an
		''' exception.
		''' </summary>
		Private recCnt As Integer
		'Dbo
		Private Const nSHAKEN_KBN As String = "SHAKEN_KBN"
		Private Const nSHAKEN_KBNNM As String = "SHAKEN_KBNNM"
		Private Const nINI_SHAKEN_YEARS As String = "INI_SHAKEN_YEARS"
		Private Const nNOR_SHAKEN_YEARS As String = "NOR_SHAKEN_YEARS"
		Private Const nTEIKEN_MONTHS As String = "TEIKEN_MONTHS"
		Private Const nTEIKEN_NM As String = "TEIKEN_NM"
		Private Const nSHUBETSU_CD As String = "SHUBETSU_CD"
		Private Const nYOTO_CD As String = "YOTO_CD"
		Private Const nJJ_CD As String = "JJ_CD"
		Private Const nKS_SB As String = "KS_SB"
		Private Const nKS_YMD As String = "KS_YMD"
		
		''' <summary>
		''' Loads every non-deleted inspection period once, at construction. A failed connection or
		''' read leaves an empty list, and a failed read also shows the error dialog.
		''' </summary>
		Public Sub New()
			MyBase.New()
			Dim OwnCn As Boolean = False
			Dim i As Integer
			
			i = 0
			' The one-slot array with count 0 is the state every early exit and the Catch leave
			' behind.
			ReDim AllmSHAKEN(0)
			recCnt = 0
			Try
				If Db_Access.Cn Is Nothing Then
					If Db_Access.Dbo_Connect = False Then
						Exit Sub
					End If
					OwnCn = True
				End If
				' Deleted rows are filtered out here, so GetRecordPK never finds a code whose row
				' is marked deleted. The ordering makes index order follow the code.
				Dim strSql As String = "Select * From MSTSHAKEN Where KS_SB<>" & _
								CStr(KS_SB_DEL) & " Order By SHAKEN_KBN"
				Dim OrSet As ADODB.Recordset
				OrSet = New ADODB.Recordset
				OrSet.Open(strSql, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
				If OrSet.EOF = False Then
					' The code moves to the last row before reading RecordCount so the count
					' covers every row, then rewinds with MoveFirst. For example, 3 rows give
					' recCnt 3 and slots 0 to 2.
					OrSet.MoveLast()
					recCnt = OrSet.RecordCount
					ReDim AllmSHAKEN(recCnt - 1)
					OrSet.MoveFirst()
					Do Until OrSet.EOF
						' Each row gets its own object. KS_YMD is not copied because mmSHAKEN has
						' no field for it.
						AllmSHAKEN(i) = New mmSHAKEN
						AllmSHAKEN(i).mSHAKEN_KBN = OrSet.Fields(nSHAKEN_KBN).Value
						AllmSHAKEN(i).mSHAKEN_KBNNM = OrSet.Fields(nSHAKEN_KBNNM).Value
						AllmSHAKEN(i).mINI_SHAKEN_YEARS = OrSet.Fields(nINI_SHAKEN_YEARS).Value
						AllmSHAKEN(i).mNOR_SHAKEN_YEARS = OrSet.Fields(nNOR_SHAKEN_YEARS).Value
						AllmSHAKEN(i).mTEIKEN_MONTHS = OrSet.Fields(nTEIKEN_MONTHS).Value
						AllmSHAKEN(i).mTEIKEN_NM = OrSet.Fields(nTEIKEN_NM).Value
						AllmSHAKEN(i).mSHUBETSU_CD = OrSet.Fields(nSHUBETSU_CD).Value
						AllmSHAKEN(i).mYOTO_CD = OrSet.Fields(nYOTO_CD).Value
						AllmSHAKEN(i).mJJ_CD = OrSet.Fields(nJJ_CD).Value
						AllmSHAKEN(i).mKS_SB = OrSet.Fields(nKS_SB).Value
						i = i + 1
						OrSet.MoveNext()
					Loop 
				End If
				OrSet.Close()
				OrSet = Nothing
				If OwnCn Then
					Db_Access.Dbo_Close()
				End If
			Catch e As Exception
				' If reading stops partway, recCnt goes back to 0, so no slot that stayed
				' Nothing is handed out.
				Call dialogCommon.errorCatchDialog(e, "")
				recCnt = 0
				If OwnCn Then
					Db_Access.Dbo_Close()
				End If
			End Try
		End Sub
		
		''' <summary>
		''' Valid indexes for GetRecordI run from 0 to this value minus 1.
		''' </summary>
		ReadOnly Property mRecordCount() As Integer
			Get
				mRecordCount = recCnt
			End Get
		End Property
		
		''' <summary>
		''' As the Default property, it lets a caller write list(i) for the row at index i.
		''' </summary>
		Default ReadOnly Property GetRecordI(ByVal recIndex As Integer) As mmSHAKEN
			Get
				' A negative index (-1 from GetRecordPK), an index at or past the count, or any
				' index when the list is empty, gives Nothing instead of raising.
				If recCnt > 0 And recIndex >= 0 And recIndex < recCnt Then
					GetRecordI = AllmSHAKEN(recIndex)
				Else
					GetRecordI = Nothing
				End If
			End Get
		End Property
		
		''' <summary>
		''' Searches linearly for the first loaded row whose code equals scd and returns its index,
		''' or -1 when the list is empty or no loaded row has that code. With loaded codes 1, 2 and
		''' 5, scd 5 returns 2 and scd 3 returns -1.
		''' </summary>
		Public Function GetRecordPK(ByVal scd As Short) As Integer
			Dim i As Integer
			GetRecordPK = -1
			If recCnt < 1 Then
				Exit Function
			End If
			i = 0
			For i = 0 To recCnt - 1
				If AllmSHAKEN(i).mSHAKEN_KBN = scd Then
					GetRecordPK = i
					Exit For
				End If
			Next 
		End Function
		
		''' <summary>
		''' One MSTSHAKEN row as held by mstSHAKEN_All, with every column except KS_YMD.
		''' </summary>
		Public Class mmSHAKEN
			'車検期間コード
			Public mSHAKEN_KBN As Byte
			'車検期間名称
			Public mSHAKEN_KBNNM As String
			'初度登録用車検期間（年）
			Public mINI_SHAKEN_YEARS As Byte
			'新規登録・更新用車検期間（年）
			Public mNOR_SHAKEN_YEARS As Byte
			'（月）
			Public mTEIKEN_MONTHS As Byte
			'摘要名称
			Public mTEIKEN_NM As String
			'種別コード
			Public mSHUBETSU_CD As Byte
			'用途コード
			Public mYOTO_CD As Byte
			'自賠責料金コード
			Public mJJ_CD As Byte
			'データ使用区分（０：未使用(未定)　１：使用　９：削除）
			Public mKS_SB As Byte
			
			''' <summary>
			''' Sets each code to 0 and each text to an empty string, the same defaults a row has
			''' before it is filled from the recordset.
			''' </summary>
			Public Sub New()
				' このクラスの新しいインスタンスを初期化する
				MyBase.New()
				
				mSHAKEN_KBN = 0
				mSHAKEN_KBNNM = ""
				mINI_SHAKEN_YEARS = 0
				mNOR_SHAKEN_YEARS = 0
				mTEIKEN_MONTHS = 0
				mTEIKEN_NM = ""
				mSHUBETSU_CD = 0
				mYOTO_CD = 0
				mJJ_CD = 0
				mKS_SB = 0
				
			End Sub
		End Class
		
	End Class
End Class
