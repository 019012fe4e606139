' Reads and writes two master tables through ADODB recordsets: list-control layout data (a header
' row in MSTLISTCTRLH plus its item rows in MSTLISTCTRLI, keyed by LIST_NO) and the system
' settings row in MSTSYSTEM keyed by KEY_CD. Each method opens a recordset on the shared
' Db_Access.Cn, connecting first only when no connection exists and closing in Finally only a
' connection it opened itself, so calls made while a caller holds the connection open leave it
' open. Values move between public m-prefixed members and columns named by n-prefixed constants.
' Deletion is logical: KS_SB is set to KS_SB_DEL, and reads and automatic saves treat that flag as
' a deleted record. Errors are shown through dialogCommon.errorCatchDialog and returned as a
' failure result rather than rethrown.
Option Strict Off
Option Explicit On

Imports ADODB

Partial Public Class mstAccessCommon

    Partial Public Class mstLISTCTRL_Access

        ''' <summary>
        ''' One item row of a list layout, filled from MSTLISTCTRLI by Sansho; its mLIST_NO is
        ''' copied from the header key rather than read from the item row, and the other fields are
        ''' read as stored.
        ''' </summary>
        Structure T_mstLISTCTRLi
            Public mLIST_NO As String
            Public mTUBAN As Short
            Public mPRINT_FLG As Byte
            Public mPRINT_FRM As Byte
            Public mYOKO_PRSTART_PT As Decimal
            Public mTATE_PRSTART_PT As Decimal
            Public mYOKO_PREND_PT As Decimal
            Public mTATE_PREND_PT As Decimal
            Public mFONT_SZ As Decimal
            Public mFONT_NM As Byte
            Public mKM_RADIUS As Decimal
            Public mBIKO As String
        End Structure
        '---------------------------------------------------------------------------------------
        '　機能：指定された ListNo のリスト制御（レイアウト）データを取得し、クラス変数にセット
        '　引数：なし
        '　戻値：[sanshoError]
        '---------------------------------------------------------------------------------------
        Public Function Sansho() As sanshoError

            ' Index into mLISTCTRL_ITEM while item rows are copied; as a Short it cannot go past
            ' 32767, and an overflow would end in the Catch as errorOther.
            Dim i As Short = 0
            ' True only when this call opened the connection; Finally uses it so a connection
            ' opened by the caller is left open.
            Dim OwnCn As Boolean = False
            'ADODB
            Dim Rs As ADODB.Recordset
            Dim Sql As String

            Try
                'リターン値初期化
                Sansho = sanshoError.errorNothing

                '該当データの存在チェック（ KeyItem=ListNo が入っている ）
                If Me.mLIST_NO.Length = 0 Then
                    ' An empty key returns errorKey before any connection is made; Exit Try still
                    ' passes through Finally, where OwnCn is False so nothing is closed.
                    Sansho = sanshoError.errorKey
                    Exit Try
                End If

                '未オープンならオープン
                If (Db_Access.Cn Is Nothing) Then
                    If Not (Db_Access.Dbo_Connect()) Then
                        ' A failed connect returns errorOther with no member changed.
                        Sansho = sanshoError.errorOther
                        Exit Try
                    Else
                        OwnCn = True
                    End If
                End If

                '該当データの確認

                'リスト制御マスタテーブル（ヘッダー）のアクセス
                'SQL文の設定
                Sql = "Select * From MSTLISTCTRLH Where LIST_NO = '" & Replace(Me.mLIST_NO, "'", "''") & "'"
                ' Single quotes in the key are doubled, so a key A'B becomes 'A''B' in the query
                ' and stays one string literal; the same is done for the item query below.
                Rs = New ADODB.Recordset
                ' Opened on the shared connection with a dynamic cursor and optimistic locking.
                Rs.Open(Sql, Db_Access.Cn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

                '該当データの確認
                If Rs.EOF Then
                    ' With no header row the result is errorNoData and the header members keep
                    ' their earlier values, but the item query below still runs with the same key,
                    ' so item rows stored under it are loaded anyway.
                    Sansho = sanshoError.errorNoData
                Else
                    '取得値をセット
                    Me.mLIST_NO = Rs.Fields(Me.nLIST_NO).Value
                    Me.mPAPER_SIZE = Rs.Fields(Me.nPAPER_SIZE).Value
                    Me.mYOKO_PRSTART_PT = Rs.Fields(Me.nYOKO_PRSTART_PT).Value
                    Me.mTATE_PRSTART_PT = Rs.Fields(Me.nTATE_PRSTART_PT).Value
                    Me.mPRINT_NM = Rs.Fields(Me.nPRINT_NM).Value
                    Me.mKS_SB = Rs.Fields(Me.nKS_SB).Value

                    'データ削除で戻る
                    If Me.mKS_SB = KS_SB_DEL Then
                        ' A logically deleted header still has its values loaded and its items
                        ' read below; only the result changes to errorDelData.
                        Sansho = sanshoError.errorDelData
                    End If
                End If
                ' The header recordset is closed before Rs is reused for the item query.
                Rs.Close() : Rs = Nothing


                'リスト制御マスタテーブル（明細）のアクセス
                'SQL文の設定
                Sql = "Select * From MSTLISTCTRLI Where LIST_NO = '" & Replace(Me.mLIST_NO, "'", "''") & "'"
                Rs = New ADODB.Recordset
                Rs.Open(Sql, Db_Access.Cn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                ' When there are no item rows, mLISTCTRL_ITEM_CNT goes back to 0 and mLISTCTRL_ITEM
                ' to one empty entry, as on a new object, so no items of an earlier call remain.
                If (Not Rs.EOF) Then
                    '取得値をセット
                    Rs.MoveLast()
                    ' MoveLast first so the cursor has passed every row before RecordCount is
                    ' read; MoveFirst below returns to the start for the copy loop.
                    Me.mLISTCTRL_ITEM_CNT = Rs.RecordCount
                    ' The upper bound is count minus one, so three rows give ReDim(2), slots 0 to
                    ' 2, matching the values i takes in the loop; without Preserve, items from an
                    ' earlier call are discarded.
                    ReDim Me.mLISTCTRL_ITEM(Me.mLISTCTRL_ITEM_CNT - 1)

                    Rs.MoveFirst()
                    Do Until Rs.EOF
                        ' Each item takes the header's key rather than the item row's own LIST_NO
                        ' column.
                        Me.mLISTCTRL_ITEM(i).mLIST_NO = Me.mLIST_NO
                        ' Values are converted implicitly under Option Strict Off; a Null in a
                        ' numeric column cannot be converted and ends in the Catch, leaving the
                        ' items copied so far in place.
                        Me.mLISTCTRL_ITEM(i).mTUBAN = Rs.Fields(Me.nTUBAN).Value
                        Me.mLISTCTRL_ITEM(i).mPRINT_FLG = Rs.Fields(Me.nPRINT_FLG).Value
                        Me.mLISTCTRL_ITEM(i).mPRINT_FRM = Rs.Fields(Me.nPRINT_FRM).Value
                        Me.mLISTCTRL_ITEM(i).mYOKO_PRSTART_PT = Rs.Fields(Me.nYOKO_PRSTART_PT).Value
                        Me.mLISTCTRL_ITEM(i).mTATE_PRSTART_PT = Rs.Fields(Me.nTATE_PRSTART_PT).Value
                        Me.mLISTCTRL_ITEM(i).mYOKO_PREND_PT = Rs.Fields(Me.nYOKO_PREND_PT).Value
                        Me.mLISTCTRL_ITEM(i).mTATE_PREND_PT = Rs.Fields(Me.nTATE_PREND_PT).Value
                        Me.mLISTCTRL_ITEM(i).mFONT_SZ = Rs.Fields(Me.nFONT_SZ).Value
                        Me.mLISTCTRL_ITEM(i).mFONT_NM = Rs.Fields(Me.nFONT_NM).Value
                        Me.mLISTCTRL_ITEM(i).mKM_RADIUS = Rs.Fields(Me.nKM_RADIUS).Value
                        Me.mLISTCTRL_ITEM(i).mBIKO = Rs.Fields(Me.nBIKO).Value

                        ' i advances only after a row is fully copied, so when the loop ends it
                        ' equals mLISTCTRL_ITEM_CNT.
                        i = i + 1
                        Rs.MoveNext()
                    Loop
                    Rs.Close() : Rs = Nothing
                Else
                    Me.mLISTCTRL_ITEM_CNT = 0
                    ReDim Me.mLISTCTRL_ITEM(0)
                    Rs.Close() : Rs = Nothing
                End If

            Catch ex As Exception
                ' Any exception shows the error dialog and turns the result into errorOther;
                ' members already assigned before the failure keep their new values.
                dialogCommon.errorCatchDialog(ex, "")
                Sansho = sanshoError.errorOther
            Finally
                ' Runs on every exit path, Exit Try included, and closes the connection only when
                ' this call opened it.
                If OwnCn Then Call Db_Access.Dbo_Close()
            End Try

        End Function

    End Class

    Partial Public Class mstSYSTEM_Access
        ''' <summary>
        ''' Key of the MSTSYSTEM row addressed by Toroku and Sakujo, 1 unless changed; as a Byte its
        ''' text is only digits, so it is placed in the query unquoted as a number.
        ''' </summary>
        Public mKEY_CD As Byte = 1
        Public mGYOSHA_NM1 As String = ""
        Public mGYOSHA_NM2 As String = ""
        Public mJUSHO1 As String = ""
        Public mJUSHO2 As String = ""
        Public mYUBIN_NO As String = ""
        Public mTEL_NO As String = ""
        Public mFAX_NO As String = ""
        Public mNINSHO_NO As String = ""
        Public mSHITEI_NO As String = ""
        Public mSB_LABORRATE As Integer = 0
        Public mBK_LABORRATE As Integer = 0
        Public mSHZEI_KBN As Byte = 0
        ''' <summary>
        ''' Declared with no type, so under Option Strict Off it holds an Object, and whatever is
        ''' assigned is written to SHZEI_RITSU as it is.
        ''' </summary>
        Public mSHZEI_RITSU = 0
        Public mHASU_PROC As Byte = 0
        Public mHASU_PROC_KETA As Byte = 0
        Public mRIKUUN_NM As String = ""
        Public mREQ_TDHKEN_CD1 As Short = 0
        Public mREQ_TDHKEN_CD2 As Short = 0
        Public mREQ_TDHKEN_CD3 As Short = 0
        Public mREQ_TDHKEN_CD4 As Short = 0
        Public mREQ_TDHKEN_CD5 As Short = 0
        Public mSETVAL_NM As String = ""
        Public mKSN_START_MONTH As Byte = 1
        Public mGYSNM_PRN_FLG As Byte = 0
        Public mBANK1_NM As String = ""
        Public mBRANCH1_NM As String = ""
        Public mKOZA1_KD As Byte = 0
        Public mKOZA1_NO As String = ""
        Public mKOZA1_NM As String = ""
        Public mBANK2_NM As String = ""
        Public mBRANCH2_NM As String = ""
        Public mKOZA2_KD As Byte = 0
        Public mKOZA2_NO As String = ""
        Public mKOZA2_NM As String = ""
        Public mBANK3_NM As String = ""
        Public mBRANCH3_NM As String = ""
        Public mKOZA3_KD As Byte = 0
        Public mKOZA3_NO As String = ""
        Public mKOZA3_NM As String = ""
        Public mDEF_RIKUUN As Byte = 0
        Public mSHIMEBI As Byte = 0
        Public mVER_STR As String = ""
        Public mKOUJOU_CD As String = ""
        ''' <summary>
        ''' Written to KS_SB by Toroku on insert and update; Sakujo writes KS_SB_DEL straight to the
        ''' row and leaves this member unchanged.
        ''' </summary>
        Public mKS_SB As Byte = 0
        ''' <summary>
        ''' Set once when the instance is created: the current date formatted as eight digits, year
        ''' then month then day, converted to Integer, so later dates compare larger. Every Toroku
        ''' and Sakujo on the same instance stamps KS_YMD with this same value, however much later
        ''' it runs.
        ''' </summary>
        Private mKS_YMD As Integer = Format(Now, "yyyyMMdd")

        ''' <summary>
        ''' Column names passed to Fields; each pairs with the member that has the same name after
        ''' the m prefix.
        ''' </summary>
        Private Const nKEY_CD As String = "KEY_CD"
        Private Const nGYOSHA_NM1 As String = "GYOSHA_NM1"
        Private Const nGYOSHA_NM2 As String = "GYOSHA_NM2"
        Private Const nJUSHO1 As String = "JUSHO1"
        Private Const nJUSHO2 As String = "JUSHO2"
        Private Const nYUBIN_NO As String = "YUBIN_NO"
        Private Const nTEL_NO As String = "TEL_NO"
        Private Const nFAX_NO As String = "FAX_NO"
        Private Const nNINSHO_NO As String = "NINSHO_NO"
        Private Const nSHITEI_NO As String = "SHITEI_NO"
        Private Const nSB_LABORRATE As String = "SB_LABORRATE"
        Private Const nBK_LABORRATE As String = "BK_LABORRATE"
        Private Const nSHZEI_KBN As String = "SHZEI_KBN"
        Private Const nSHZEI_RITSU As String = "SHZEI_RITSU"
        Private Const nHASU_PROC As String = "HASU_PROC"
        Private Const nHASU_PROC_KETA As String = "HASU_PROC_KETA"
        Private Const nRIKUUN_NM As String = "RIKUUN_NM"
        Private Const nREQ_TDHKEN_CD1 As String = "REQ_TDHKEN_CD1"
        Private Const nREQ_TDHKEN_CD2 As String = "REQ_TDHKEN_CD2"
        Private Const nREQ_TDHKEN_CD3 As String = "REQ_TDHKEN_CD3"
        Private Const nREQ_TDHKEN_CD4 As String = "REQ_TDHKEN_CD4"
        Private Const nREQ_TDHKEN_CD5 As String = "REQ_TDHKEN_CD5"
        Private Const nSETVAL_NM As String = "SETVAL_NM"
        Private Const nKSN_START_MONTH As String = "KSN_START_MONTH"
        Private Const nGYSNM_PRN_FLG As String = "GYSNM_PRN_FLG"
        Private Const nBANK1_NM As String = "BANK1_NM"
        Private Const nBRANCH1_NM As String = "BRANCH1_NM"
        Private Const nKOZA1_KD As String = "KOZA1_KD"
        Private Const nKOZA1_NO As String = "KOZA1_NO"
        Private Const nKOZA1_NM As String = "KOZA1_NM"
        Private Const nBANK2_NM As String = "BANK2_NM"
        Private Const nBRANCH2_NM As String = "BRANCH2_NM"
        Private Const nKOZA2_KD As String = "KOZA2_KD"
        Private Const nKOZA2_NO As String = "KOZA2_NO"
        Private Const nKOZA2_NM As String = "KOZA2_NM"
        Private Const nBANK3_NM As String = "BANK3_NM"
        Private Const nBRANCH3_NM As String = "BRANCH3_NM"
        Private Const nKOZA3_KD As String = "KOZA3_KD"
        Private Const nKOZA3_NO As String = "KOZA3_NO"
        Private Const nKOZA3_NM As String = "KOZA3_NM"
        Private Const nDEF_RIKUUN As String = "DEF_RIKUUN"
        Private Const nSHIMEBI As String = "SHIMEBI"
        Private Const nVER_STR As String = "VER_STR"
        Private Const nKOUJOU_CD As String = "KOUJOU_CD"
        Private Const nKS_SB As String = "KS_SB"
        Private Const nKS_YMD As String = "KS_YMD"

        '---------------------------------------------------------------------------------------
        '　機能：システムマスタテーブルにレコードの追加または更新を行う（同じキーが存在すれば更新）
        '　引数：in     mstAccessCommon.trkFlg  - 更新区分
        '　戻値：Boolean (True: 正常終了, False: 異常終了)
        '---------------------------------------------------------------------------------------
        Public Function Toroku(ByVal torokuFlg As trkFlg) As Boolean

            ' True only when this call opened the connection, so Finally closes nothing that
            ' belongs to the caller.
            Dim OwnCn As Boolean = False
            'ADODB
            Dim Ds As ADODB.Recordset
            Dim Sql As String
            Try
                ' Starts True; every branch that writes nothing sets it False, so True means a row
                ' was inserted or updated.
                Toroku = True

                '未オープンならオープン
                If (Db_Access.Cn Is Nothing) Then
                    If Not (Db_Access.Dbo_Connect()) Then
                        Toroku = False
                        Exit Try
                    Else
                        OwnCn = True
                    End If
                End If

                '該当データの確認
                Sql = "Select * From MSTSYSTEM Where KEY_CD=" & Me.mKEY_CD.ToString
                Ds = New ADODB.Recordset
                ' Opened updatable (dynamic cursor, optimistic lock) because this same recordset
                ' is used for AddNew or for editing the row it finds.
                Ds.Open(Sql, Db_Access.Cn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

                ' The branch depends on both row existence and mode: absent with Insert or Auto
                ' inserts, present with Update or Auto updates, and any other pairing returns
                ' False without writing.
                If Ds.EOF Then
                    '該当データなし
                    '============================================================================================================
                    If torokuFlg = trkFlg.torokuInsert Or torokuFlg = trkFlg.torokuAuto Then
                        '追加
                        Ds.AddNew()

                        ' Every column is written from the members, KS_SB and KS_YMD included, so
                        ' a new row carries whatever flag mKS_SB holds.
                        Ds.Fields(Me.nKEY_CD).Value = Me.mKEY_CD
                        Ds.Fields(Me.nGYOSHA_NM1).Value = Me.mGYOSHA_NM1
                        Ds.Fields(Me.nGYOSHA_NM2).Value = Me.mGYOSHA_NM2
                        Ds.Fields(Me.nJUSHO1).Value = Me.mJUSHO1
                        Ds.Fields(Me.nJUSHO2).Value = Me.mJUSHO2
                        Ds.Fields(Me.nYUBIN_NO).Value = Me.mYUBIN_NO
                        Ds.Fields(Me.nTEL_NO).Value = Me.mTEL_NO
                        Ds.Fields(Me.nFAX_NO).Value = Me.mFAX_NO
                        Ds.Fields(Me.nNINSHO_NO).Value = Me.mNINSHO_NO
                        Ds.Fields(Me.nSHITEI_NO).Value = Me.mSHITEI_NO
                        Ds.Fields(Me.nSB_LABORRATE).Value = Me.mSB_LABORRATE
                        Ds.Fields(Me.nBK_LABORRATE).Value = Me.mBK_LABORRATE
                        Ds.Fields(Me.nSHZEI_KBN).Value = Me.mSHZEI_KBN
                        Ds.Fields(Me.nSHZEI_RITSU).Value = Me.mSHZEI_RITSU
                        Ds.Fields(Me.nHASU_PROC).Value = Me.mHASU_PROC
                        Ds.Fields(Me.nHASU_PROC_KETA).Value = Me.mHASU_PROC_KETA
                        Ds.Fields(Me.nRIKUUN_NM).Value = Me.mRIKUUN_NM
                        Ds.Fields(Me.nREQ_TDHKEN_CD1).Value = Me.mREQ_TDHKEN_CD1
                        Ds.Fields(Me.nREQ_TDHKEN_CD2).Value = Me.mREQ_TDHKEN_CD2
                        Ds.Fields(Me.nREQ_TDHKEN_CD3).Value = Me.mREQ_TDHKEN_CD3
                        Ds.Fields(Me.nREQ_TDHKEN_CD4).Value = Me.mREQ_TDHKEN_CD4
                        Ds.Fields(Me.nREQ_TDHKEN_CD5).Value = Me.mREQ_TDHKEN_CD5
                        Ds.Fields(Me.nSETVAL_NM).Value = Me.mSETVAL_NM
                        Ds.Fields(Me.nKSN_START_MONTH).Value = Me.mKSN_START_MONTH
                        Ds.Fields(Me.nGYSNM_PRN_FLG).Value = Me.mGYSNM_PRN_FLG
                        Ds.Fields(Me.nBANK1_NM).Value = Me.mBANK1_NM
                        Ds.Fields(Me.nBRANCH1_NM).Value = Me.mBRANCH1_NM
                        Ds.Fields(Me.nKOZA1_KD).Value = Me.mKOZA1_KD
                        Ds.Fields(Me.nKOZA1_NO).Value = Me.mKOZA1_NO
                        Ds.Fields(Me.nKOZA1_NM).Value = Me.mKOZA1_NM
                        Ds.Fields(Me.nBANK2_NM).Value = Me.mBANK2_NM
                        Ds.Fields(Me.nBRANCH2_NM).Value = Me.mBRANCH2_NM
                        Ds.Fields(Me.nKOZA2_KD).Value = Me.mKOZA2_KD
                        Ds.Fields(Me.nKOZA2_NO).Value = Me.mKOZA2_NO
                        Ds.Fields(Me.nKOZA2_NM).Value = Me.mKOZA2_NM
                        Ds.Fields(Me.nBANK3_NM).Value = Me.mBANK3_NM
                        Ds.Fields(Me.nBRANCH3_NM).Value = Me.mBRANCH3_NM
                        Ds.Fields(Me.nKOZA3_KD).Value = Me.mKOZA3_KD
                        Ds.Fields(Me.nKOZA3_NO).Value = Me.mKOZA3_NO
                        Ds.Fields(Me.nKOZA3_NM).Value = Me.mKOZA3_NM
                        Ds.Fields(Me.nDEF_RIKUUN).Value = Me.mDEF_RIKUUN
                        Ds.Fields(Me.nSHIMEBI).Value = Me.mSHIMEBI
                        Ds.Fields(Me.nVER_STR).Value = Me.mVER_STR
                        Ds.Fields(Me.nKOUJOU_CD).Value = Me.mKOUJOU_CD
                        Ds.Fields(Me.nKS_SB).Value = Me.mKS_SB
                        Ds.Fields(Me.nKS_YMD).Value = Me.mKS_YMD

                        ' Update commits the new row; a failure raised here is caught below and
                        ' returns False.
                        Ds.Update()
                    Else
                        ' Update mode with no stored row: nothing is written and False is
                        ' returned.
                        Toroku = False
                    End If
                Else
                    '該当データあり
                    '============================================================================================================
                    '更新
                    If torokuFlg = trkFlg.torokuUpdate Or torokuFlg = trkFlg.torokuAuto Then
                        ' In Auto mode a stored row flagged KS_SB_DEL is left untouched and False
                        ' is returned, so an automatic save never revives a deleted record; Update
                        ' mode skips this check and overwrites KS_SB with mKS_SB.
                        If (torokuFlg = trkFlg.torokuAuto) And (Ds.Fields(Me.nKS_SB).Value = KS_SB_DEL) Then
                            Toroku = False
                        Else
                            ' All columns, KEY_CD included, are overwritten from the members, so
                            ' members never assigned replace stored values with their defaults,
                            ' empty strings or zero.
                            Ds.Fields(Me.nKEY_CD).Value = Me.mKEY_CD
                            Ds.Fields(Me.nGYOSHA_NM1).Value = Me.mGYOSHA_NM1
                            Ds.Fields(Me.nGYOSHA_NM2).Value = Me.mGYOSHA_NM2
                            Ds.Fields(Me.nJUSHO1).Value = Me.mJUSHO1
                            Ds.Fields(Me.nJUSHO2).Value = Me.mJUSHO2
                            Ds.Fields(Me.nYUBIN_NO).Value = Me.mYUBIN_NO
                            Ds.Fields(Me.nTEL_NO).Value = Me.mTEL_NO
                            Ds.Fields(Me.nFAX_NO).Value = Me.mFAX_NO
                            Ds.Fields(Me.nNINSHO_NO).Value = Me.mNINSHO_NO
                            Ds.Fields(Me.nSHITEI_NO).Value = Me.mSHITEI_NO
                            Ds.Fields(Me.nSB_LABORRATE).Value = Me.mSB_LABORRATE
                            Ds.Fields(Me.nBK_LABORRATE).Value = Me.mBK_LABORRATE
                            Ds.Fields(Me.nSHZEI_KBN).Value = Me.mSHZEI_KBN
                            Ds.Fields(Me.nSHZEI_RITSU).Value = Me.mSHZEI_RITSU
                            Ds.Fields(Me.nHASU_PROC).Value = Me.mHASU_PROC
                            Ds.Fields(Me.nHASU_PROC_KETA).Value = Me.mHASU_PROC_KETA
                            Ds.Fields(Me.nRIKUUN_NM).Value = Me.mRIKUUN_NM
                            Ds.Fields(Me.nREQ_TDHKEN_CD1).Value = Me.mREQ_TDHKEN_CD1
                            Ds.Fields(Me.nREQ_TDHKEN_CD2).Value = Me.mREQ_TDHKEN_CD2
                            Ds.Fields(Me.nREQ_TDHKEN_CD3).Value = Me.mREQ_TDHKEN_CD3
                            Ds.Fields(Me.nREQ_TDHKEN_CD4).Value = Me.mREQ_TDHKEN_CD4
                            Ds.Fields(Me.nREQ_TDHKEN_CD5).Value = Me.mREQ_TDHKEN_CD5
                            Ds.Fields(Me.nSETVAL_NM).Value = Me.mSETVAL_NM
                            Ds.Fields(Me.nKSN_START_MONTH).Value = Me.mKSN_START_MONTH
                            Ds.Fields(Me.nGYSNM_PRN_FLG).Value = Me.mGYSNM_PRN_FLG
                            Ds.Fields(Me.nBANK1_NM).Value = Me.mBANK1_NM
                            Ds.Fields(Me.nBRANCH1_NM).Value = Me.mBRANCH1_NM
                            Ds.Fields(Me.nKOZA1_KD).Value = Me.mKOZA1_KD
                            Ds.Fields(Me.nKOZA1_NO).Value = Me.mKOZA1_NO
                            Ds.Fields(Me.nKOZA1_NM).Value = Me.mKOZA1_NM
                            Ds.Fields(Me.nBANK2_NM).Value = Me.mBANK2_NM
                            Ds.Fields(Me.nBRANCH2_NM).Value = Me.mBRANCH2_NM
                            Ds.Fields(Me.nKOZA2_KD).Value = Me.mKOZA2_KD
                            Ds.Fields(Me.nKOZA2_NO).Value = Me.mKOZA2_NO
                            Ds.Fields(Me.nKOZA2_NM).Value = Me.mKOZA2_NM
                            Ds.Fields(Me.nBANK3_NM).Value = Me.mBANK3_NM
                            Ds.Fields(Me.nBRANCH3_NM).Value = Me.mBRANCH3_NM
                            Ds.Fields(Me.nKOZA3_KD).Value = Me.mKOZA3_KD
                            Ds.Fields(Me.nKOZA3_NO).Value = Me.mKOZA3_NO
                            Ds.Fields(Me.nKOZA3_NM).Value = Me.mKOZA3_NM
                            Ds.Fields(Me.nDEF_RIKUUN).Value = Me.mDEF_RIKUUN
                            Ds.Fields(Me.nSHIMEBI).Value = Me.mSHIMEBI
                            Ds.Fields(Me.nVER_STR).Value = Me.mVER_STR
                            Ds.Fields(Me.nKOUJOU_CD).Value = Me.mKOUJOU_CD
                            Ds.Fields(Me.nKS_SB).Value = Me.mKS_SB
                            Ds.Fields(Me.nKS_YMD).Value = Me.mKS_YMD

                            ' Commits the edited row under optimistic locking; a failure here is
                            ' caught below and returns False.
                            Ds.Update()
                        End If
                    Else
                        ' Insert mode with a stored row: nothing is written, so an existing key is
                        ' refused rather than overwritten.
                        Toroku = False
                    End If
                End If
                Ds.Close() : Ds = Nothing

            Catch ex As Exception
                dialogCommon.errorCatchDialog(ex, "")
                ' Any exception, from opening, a field assignment or Update, shows the error
                ' dialog and returns False.
                Toroku = False
            Finally
                If OwnCn Then Call Db_Access.Dbo_Close()
            End Try

        End Function

        '---------------------------------------------------------------------------------------
        '　機能：システムマスタテーブルのレコードを削除する
        '　引数：なし
        '　戻値：Boolean (True: 正常終了, False: 異常終了)
        '---------------------------------------------------------------------------------------
        Public Function Sakujo() As Boolean

            Dim OwnCn As Boolean = False
            'ADODB
            Dim Ds As ADODB.Recordset
            Dim Sql As String
            Try
                ' Deletion is logical: the row stays in MSTSYSTEM and only KS_SB and KS_YMD
                ' change.
                Sakujo = True

                '未オープンならオープン
                If (Db_Access.Cn Is Nothing) Then
                    If Not (Db_Access.Dbo_Connect()) Then
                        Sakujo = False
                        Exit Try
                    Else
                        OwnCn = True
                    End If
                End If

                ' Same key query as Toroku, so both act on the row chosen by mKEY_CD.
                Sql = "Select * From MSTSYSTEM Where KEY_CD=" & Me.mKEY_CD.ToString
                Ds = New ADODB.Recordset
                Ds.Open(Sql, Db_Access.Cn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

                '該当データなし
                If Ds.EOF Then
                    ' No row for mKEY_CD: False, with nothing written.
                    Sakujo = False
                Else
                    ' Marks the row as deleted; after this, Toroku in Auto mode refuses to update
                    ' it until an Update-mode save writes another KS_SB.
                    Ds.Fields(Me.nKS_SB).Value = KS_SB_DEL
                    ' The stamp is the instance's creation date held in mKS_YMD, not the time of
                    ' this call.
                    Ds.Fields(Me.nKS_YMD).Value = Me.mKS_YMD
                    Ds.Update()
                End If
                Ds.Close() : Ds = Nothing

            Catch ex As Exception
                dialogCommon.errorCatchDialog(ex, "")
                ' Any exception shows the error dialog and returns False.
                Sakujo = False
            Finally
                ' Closes the connection only when this call opened it, on every exit path.
                If OwnCn Then Call Db_Access.Dbo_Close()
            End Try

        End Function

    End Class

End Class
