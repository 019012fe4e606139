' Loads one system master row, and reads and writes one system file row, through ADODB recordsets,
' with shared status enums for the results. Each method checks whether Db_Access already has a
' connection and opens one if not. In Finally it closes only a connection it opened itself, so a
' caller's open connection stays open. Reads copy columns into member fields and return a
' sanshoError. Toroku copies the public fields into the row, choosing insert or update from its
' trkFlg and whether the row exists. Exceptions are shown through dialogCommon.errorCatchDialog
' and returned as a failure result, not rethrown.
Imports ADODB

Partial Public Class mstAccessCommon

#Region "enum"
	''' <summary>
	''' Values are 0 to 2 in declaration order. torokuAuto lets Toroku insert when the row is
	''' missing and update when it exists.
	''' </summary>
	Public Enum trkFlg As Byte
		torokuInsert
		torokuUpdate
		torokuAuto
	End Enum

	''' <summary>
	''' errorNothing is 0 and means success. errorOther is set to 99, so the codes are 0, 1, 2, 3
	''' and 99, not contiguous.
	''' </summary>
	Public Enum sanshoError As Byte
		errorNothing
		errorKey
		errorNoData
		errorDelData
		errorOther = 99
	End Enum
#End Region

#Region "システムマスター"
	Partial Public Class mstSYSTEM_Access

#Region "フィールド定数"
#End Region

		''' <summary>
		''' 一件参照
		''' </summary>
		Public Function Sansho() As sanshoError
			' True only when this call opened the connection. Finally reads it so that a
			' connection the caller already had stays open.
			Dim flgDbConnect As Boolean = False
			Dim r As sanshoError

			'一件参照

			Dim Rs As ADODB.Recordset
			Try
				Dim strSQL As String

				r = sanshoError.errorNothing

				'一件参照

				'ｷｰIN CAHR(2) Not null
				If mKEY_CD = 0 Then
					' A zero key is refused before any database access. Exit Try still runs
					' Finally, where flgDbConnect is still False, so nothing is closed.
					r = sanshoError.errorKey
					Exit Try
				End If

				'コネクションチェック
				If Db_Access.Cn Is Nothing Then
					If Db_Access.Dbo_Connect() = False Then
						r = sanshoError.errorOther
						Exit Try
					End If
					flgDbConnect = True
				End If

				' The key is appended as its number text; for example, key 1 gives "Select * From
				' MSTSYSTEM Where KEY_CD=1".
				strSQL = "Select * From MSTSYSTEM Where KEY_CD=" & mKEY_CD.ToString
				Rs = New ADODB.Recordset
				' Keyset cursor with pessimistic locking, the same open mode Toroku uses for
				' writing, although this method only reads.
				Rs.Open(strSQL, Db_Access.Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				With Rs
					If .EOF Then
						r = sanshoError.errorNoData
					Else

						' Columns read without an IsDBNull check must not be Null: CStr, CInt or
						' CByte of DBNull.Value throws InvalidCastException, which the Catch turns
						' into errorOther. Fields assigned before the failing one keep their new
						' values.
						mGYOSHA_NM1 = CStr(.Fields(nGYOSHA_NM1).Value)
						mGYOSHA_NM2 = CStr(.Fields(nGYOSHA_NM2).Value)
						mJUSHO1 = CStr(.Fields(nJUSHO1).Value)
						mJUSHO2 = CStr(.Fields(nJUSHO2).Value)
						mYUBIN_NO = CStr(.Fields(nYUBIN_NO).Value)
						mTEL_NO = CStr(.Fields(nTEL_NO).Value)
						mFAX_NO = CStr(.Fields(nFAX_NO).Value)
						mNINSHO_NO = CStr(.Fields(nNINSHO_NO).Value)
						mSHITEI_NO = CStr(.Fields(nSHITEI_NO).Value)
						mSB_LABORRATE = CInt(.Fields(nSB_LABORRATE).Value)
						mBK_LABORRATE = CInt(.Fields(nBK_LABORRATE).Value)
						mSHZEI_KBN = CByte(.Fields(nSHZEI_KBN).Value)
						mSHZEI_RITSU = .Fields(nSHZEI_RITSU).Value
						mHASU_PROC = CByte(.Fields(nHASU_PROC).Value)
						mHASU_PROC_KETA = CByte(.Fields(nHASU_PROC_KETA).Value)
						mRIKUUN_NM = CStr(.Fields(nRIKUUN_NM).Value)
						mREQ_TDHKEN_CD1 = CShort(.Fields(nREQ_TDHKEN_CD1).Value)
						mREQ_TDHKEN_CD2 = CShort(.Fields(nREQ_TDHKEN_CD2).Value)
						mREQ_TDHKEN_CD3 = CShort(.Fields(nREQ_TDHKEN_CD3).Value)
						mREQ_TDHKEN_CD4 = CShort(.Fields(nREQ_TDHKEN_CD4).Value)
						mREQ_TDHKEN_CD5 = CShort(.Fields(nREQ_TDHKEN_CD5).Value)
						mSETVAL_NM = CStr(.Fields(nSETVAL_NM).Value)
						mGYSNM_PRN_FLG = CByte(.Fields(nGYSNM_PRN_FLG).Value)

						' From here on, most nullable columns fall back to "" for text or 0 for
						' numbers, so a Null never reaches a conversion.
						If IsDBNull(.Fields(nBANK1_NM).Value) = False Then
							mBANK1_NM = CStr(.Fields(nBANK1_NM).Value)
						Else
							mBANK1_NM = ""
						End If

						If IsDBNull(.Fields(nBRANCH1_NM).Value) = False Then
							mBRANCH1_NM = CStr(.Fields(nBRANCH1_NM).Value)
						Else
							mBRANCH1_NM = ""
						End If

						If IsDBNull(.Fields(nKOZA1_KD).Value) = False Then
							mKOZA1_KD = CByte(.Fields(nKOZA1_KD).Value)
						Else
							mKOZA1_KD = 0
						End If

						If IsDBNull(.Fields(nKOZA1_NO).Value) = False Then
							mKOZA1_NO = CStr(.Fields(nKOZA1_NO).Value)
						Else
							mKOZA1_NO = ""
						End If

						If IsDBNull(.Fields(nKOZA1_NM).Value) = False Then
							mKOZA1_NM = CStr(.Fields(nKOZA1_NM).Value)
						Else
							mKOZA1_NM = ""
						End If



						If IsDBNull(.Fields(nBANK2_NM).Value) = False Then
							mBANK2_NM = CStr(.Fields(nBANK2_NM).Value)
						Else
							mBANK2_NM = ""
						End If

						If IsDBNull(.Fields(nBRANCH2_NM).Value) = False Then
							mBRANCH2_NM = CStr(.Fields(nBRANCH2_NM).Value)
						Else
							mBRANCH2_NM = ""
						End If

						If IsDBNull(.Fields(nKOZA2_KD).Value) = False Then
							mKOZA2_KD = CByte(.Fields(nKOZA2_KD).Value)
						Else
							mKOZA2_KD = 0
						End If

						If IsDBNull(.Fields(nKOZA2_NO).Value) = False Then
							mKOZA2_NO = CStr(.Fields(nKOZA2_NO).Value)
						Else
							mKOZA2_NO = ""
						End If

						If IsDBNull(.Fields(nKOZA2_NM).Value) = False Then
							mKOZA2_NM = CStr(.Fields(nKOZA2_NM).Value)
						Else
							mKOZA2_NM = ""
						End If

						If IsDBNull(.Fields(nBANK3_NM).Value) = False Then
							mBANK3_NM = CStr(.Fields(nBANK3_NM).Value)
						Else
							mBANK3_NM = ""
						End If

						If IsDBNull(.Fields(nBRANCH3_NM).Value) = False Then
							mBRANCH3_NM = CStr(.Fields(nBRANCH3_NM).Value)
						Else
							mBRANCH3_NM = ""
						End If

						If IsDBNull(.Fields(nKOZA3_KD).Value) = False Then
							mKOZA3_KD = CByte(.Fields(nKOZA3_KD).Value)
						Else
							mKOZA3_KD = 0
						End If

						If IsDBNull(.Fields(nKOZA3_NO).Value) = False Then
							mKOZA3_NO = CStr(.Fields(nKOZA3_NO).Value)
						Else
							mKOZA3_NO = ""
						End If

						If IsDBNull(.Fields(nKOZA3_NM).Value) = False Then
							mKOZA3_NM = CStr(.Fields(nKOZA3_NM).Value)
						Else
							mKOZA3_NM = ""
						End If

						If IsDBNull(.Fields(nDEF_RIKUUN).Value) = False Then
							mDEF_RIKUUN = CByte(.Fields(nDEF_RIKUUN).Value)
						Else
							mDEF_RIKUUN = 0			 'nothing
						End If

						If IsDBNull(.Fields(nSHIMEBI).Value) = False Then
							mSHIMEBI = CByte(.Fields(nSHIMEBI).Value)
						Else
							' A Null SHIMEBI becomes 99 instead of the 0 used for the other
							' numeric fallbacks.
							mSHIMEBI = 99
						End If

						' Unlike its neighbours, mKSN_START_MONTH has no Null check.
						mKSN_START_MONTH = CByte(.Fields(nKSN_START_MONTH).Value)

						If IsDBNull(.Fields(nVER_STR).Value) = False Then
							mVER_STR = CStr(.Fields(nVER_STR).Value)
						Else
							mVER_STR = ""
						End If

						If IsDBNull(.Fields(nKOUJOU_CD).Value) = False Then
							mKOUJOU_CD = CStr(.Fields(nKOUJOU_CD).Value)
						Else
							mKOUJOU_CD = ""
						End If

						' A row whose KS_SB equals KS_SB_DEL still has all its fields loaded. Only
						' the result changes to errorDelData, so callers must check the return
						' value before using the fields.
						mKS_SB = CByte(.Fields(nKS_SB).Value)
						If mKS_SB = KS_SB_DEL Then
							r = sanshoError.errorDelData
						End If
					End If

				End With
				' Reached only when no exception occurred. On error, the Catch closes the
				' recordset through Db_Access.Rs_Close instead.
				Rs.Close()
				Rs = Nothing

			Catch ex As Exception
				' The error is shown to the user and becomes errorOther. Finally still closes a
				' connection this call opened.
				Call dialogCommon.errorCatchDialog(ex, "")
				Call Db_Access.Rs_Close(Rs)
				r = sanshoError.errorOther

			Finally
				If flgDbConnect = True Then
					Call Db_Access.Dbo_Close()
				End If
			End Try
			Return r
		End Function
	End Class
#End Region

#Region "システムファイル"
	Public Class filSYSTEM_Access

		''' <summary>
		''' Private and fixed at 1, and nothing in this class changes it, so every query and insert
		''' here uses KEY_CD=1.
		''' </summary>
		Private mKEY_CD As Byte = 1
		''' <summary>
		''' Public values that Toroku writes and Sansho fills in; each starts at 0.
		''' </summary>
		Public mSBDNP_NO As Integer = 0
		Public mNKDNP_NO As Integer = 0
		Public mBPDNP_NO As Integer = 0
		Public mSHDNP_NO As Integer = 0
		Public mSKDNP_NO As Integer = 0
		Public mGSDNP_NO As Integer = 0
		Public mRSDNP_NO As Integer = 0
		Public mHOTEKI_NO As Integer = 0
		Public mSHARYO_CD As Integer = 0
		Public mLAST_SKOSIN_YMD As Integer = 0
		Public mLAST_GKOSIN_YMD As Integer = 0

#Region "フィールド定数"
		''' <summary>
		''' Column names used as Fields indexes; each must match a FILSYSTEM column.
		''' </summary>
		Private Const nKEY_CD As String = "KEY_CD"
		Private Const nSBDNP_NO As String = "SBDNP_NO"
		Private Const nNKDNP_NO As String = "NKDNP_NO"
		Private Const nBPDNP_NO As String = "BPDNP_NO"
		Private Const nSHDNP_NO As String = "SHDNP_NO"
		Private Const nSKDNP_NO As String = "SKDNP_NO"
		Private Const nGSDNP_NO As String = "GSDNP_NO"
		Private Const nRSDNP_NO As String = "RSDNP_NO"
		Private Const nHOTEKI_NO As String = "HOTEKI_NO"
		Private Const nSHARYO_CD As String = "SHARYO_CD"
		Private Const nLAST_SKOSIN_YMD As String = "LAST_SKOSIN_YMD"
		Private Const nLAST_GKOSIN_YMD As String = "LAST_GKOSIN_YMD"
#End Region

		''' <summary>
		''' Returns True on success. With no row, torokuInsert or torokuAuto adds one and
		''' torokuUpdate returns False. With a row, torokuUpdate or torokuAuto overwrites it and
		''' torokuInsert returns False. Every call writes all eleven values, so a field the caller
		''' never set writes 0 over the stored value. Calling Sansho first keeps the stored values.
		''' </summary>
		Public Function Toroku(torokuFlg As trkFlg) As Boolean
			Dim flgDbConnect As Boolean = False
			Dim r As Boolean
			Dim Rs As ADODB.Recordset
			Try
				Dim strSQL As String

				r = True

				'コネクションチェック
				If Db_Access.Cn Is Nothing Then
					If Db_Access.Dbo_Connect() = False Then
						r = False
						Exit Try
					End If
					flgDbConnect = True
				End If

				strSQL = "Select * From FILSYSTEM Where KEY_CD=" & mKEY_CD.ToString
				Rs = New ADODB.Recordset
				Rs.Open(strSQL, Db_Access.Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				With Rs
					If .EOF Then
						If torokuFlg = trkFlg.torokuInsert Or torokuFlg = trkFlg.torokuAuto Then
							' AddNew starts a new row and the Update below commits it; KEY_CD
							' comes from mKEY_CD.
							.AddNew()
							.Fields(nKEY_CD).Value = mKEY_CD
							.Fields(nSBDNP_NO).Value = mSBDNP_NO
							.Fields(nNKDNP_NO).Value = mNKDNP_NO
							.Fields(nBPDNP_NO).Value = mBPDNP_NO
							.Fields(nSHDNP_NO).Value = mSHDNP_NO
							.Fields(nSKDNP_NO).Value = mSKDNP_NO
							.Fields(nGSDNP_NO).Value = mGSDNP_NO
							.Fields(nRSDNP_NO).Value = mRSDNP_NO
							.Fields(nHOTEKI_NO).Value = mHOTEKI_NO
							.Fields(nSHARYO_CD).Value = mSHARYO_CD
							.Fields(nLAST_SKOSIN_YMD).Value = mLAST_SKOSIN_YMD
							.Fields(nLAST_GKOSIN_YMD).Value = mLAST_GKOSIN_YMD

							.Update()
						Else
							r = False
						End If
					Else
						If torokuFlg = trkFlg.torokuUpdate Or torokuFlg = trkFlg.torokuAuto Then
							' KEY_CD is written back with the same value the row was selected by,
							' so the key does not change.
							.Fields(nKEY_CD).Value = mKEY_CD
							.Fields(nSBDNP_NO).Value = mSBDNP_NO
							.Fields(nNKDNP_NO).Value = mNKDNP_NO
							.Fields(nBPDNP_NO).Value = mBPDNP_NO
							.Fields(nSHDNP_NO).Value = mSHDNP_NO
							.Fields(nSKDNP_NO).Value = mSKDNP_NO
							.Fields(nGSDNP_NO).Value = mGSDNP_NO
							.Fields(nRSDNP_NO).Value = mRSDNP_NO
							.Fields(nHOTEKI_NO).Value = mHOTEKI_NO
							.Fields(nSHARYO_CD).Value = mSHARYO_CD
							.Fields(nLAST_SKOSIN_YMD).Value = mLAST_SKOSIN_YMD
							.Fields(nLAST_GKOSIN_YMD).Value = mLAST_GKOSIN_YMD

							.Update()
						Else
							r = False
						End If
					End If

				End With
				Rs.Close()
				Rs = Nothing

			Catch ex As Exception
				Call dialogCommon.errorCatchDialog(ex, "")
				Call Db_Access.Rs_Close(Rs)
				' Any exception from Open, a field assignment or Update shows the dialog and
				' returns False.
				r = False
			Finally
				If flgDbConnect = True Then
					Call Db_Access.Dbo_Close()
				End If
			End Try
			Return r
		End Function

		''' <summary>
		''' Same flow as the system master Sansho but for FILSYSTEM, with no Null fallbacks and no
		''' deletion flag. A result of errorNothing means all eleven fields were loaded.
		''' </summary>
		Public Function Sansho() As sanshoError

			'一件参照
			Dim flgDbConnect As Boolean = False
			Dim r As sanshoError
			Dim Rs As ADODB.Recordset
			Try
				Dim strSQL As String

				r = sanshoError.errorNothing

				'ｷｰIN CAHR(2) Not null
				If mKEY_CD = 0 Then
					r = sanshoError.errorKey
					Exit Try
				End If

				'コネクションチェック
				If Db_Access.Cn Is Nothing Then
					If Db_Access.Dbo_Connect() = False Then
						r = sanshoError.errorOther
						Exit Try
					End If
					flgDbConnect = True
				End If

				strSQL = "Select * From FILSYSTEM Where KEY_CD=" & mKEY_CD.ToString
				Rs = New ADODB.Recordset
				Rs.Open(strSQL, Db_Access.Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				With Rs
					If .EOF Then
						r = sanshoError.errorNoData
					Else

						' Every column goes through CInt with no Null check. A Null in any of them
						' ends in errorOther, and fields assigned before it keep their new values.
						mSBDNP_NO = CInt(.Fields(nSBDNP_NO).Value)
						mNKDNP_NO = CInt(.Fields(nNKDNP_NO).Value)
						mBPDNP_NO = CInt(.Fields(nBPDNP_NO).Value)
						mSHDNP_NO = CInt(.Fields(nSHDNP_NO).Value)
						mSKDNP_NO = CInt(.Fields(nSKDNP_NO).Value)
						mGSDNP_NO = CInt(.Fields(nGSDNP_NO).Value)
						mRSDNP_NO = CInt(.Fields(nRSDNP_NO).Value)
						mHOTEKI_NO = CInt(.Fields(nHOTEKI_NO).Value)
						mSHARYO_CD = CInt(.Fields(nSHARYO_CD).Value)
						mLAST_SKOSIN_YMD = CInt(.Fields(nLAST_SKOSIN_YMD).Value)
						mLAST_GKOSIN_YMD = CInt(.Fields(nLAST_GKOSIN_YMD).Value)
					End If

				End With
				Rs.Close()
				Rs = Nothing

			Catch ex As Exception
				Call dialogCommon.errorCatchDialog(ex, "")
				Call Db_Access.Rs_Close(Rs)
				r = sanshoError.errorOther
			Finally
				If flgDbConnect = True Then
					Call Db_Access.Dbo_Close()
				End If
			End Try
			Return r
		End Function

	End Class
#End Region
End Class
