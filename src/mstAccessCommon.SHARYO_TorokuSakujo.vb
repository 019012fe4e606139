' Persists one vehicle record of the MSTSHARYO table from the m-prefixed fields of
' mstSHARYO_Access, keyed by mSHARYO_CD. Toroku opens an editable recordset on that key and either
' appends a new row or overwrites the existing one, depending on whether the row exists and which
' trkFlg mode the caller passes. Sakujo opens the same recordset but only stamps the update-kind
' and update-date columns, setting the kind to KS_SB_DEL, so the row stays in the table. Both
' methods share Db_Access.Cn: they open a connection only when none exists and close only a
' connection they opened themselves, returning False on a missing row, a disallowed mode or any
' exception.
Partial Public Class mstAccessCommon

    Partial Public Class mstSHARYO_Access

        ''' <summary>
        ''' Column names of MSTSHARYO, used as the Fields indexes in both methods; each constant's
        ''' text is identical to its column name, so renaming a column means changing the string
        ''' here, not the constant's name.
        ''' </summary>
        Private Const nSHARYO_CD As String = "SHARYO_CD"  '         車輌CD
        Private Const nSHANO_RIKUUN As String = "SHANO_RIKUUN"  '   車台番号 陸運支局
        Private Const nSHANO_KIGO As String = "SHANO_KIGO"  '       車台番号 記号
        Private Const nSHANO_BANGO As String = "SHANO_BANGO"  '     車台番号 車台番号
        Private Const nYUKO_YMD As String = "YUKO_YMD"  '           有効_年月日
        Private Const nKATA_NO As String = "KATA_NO"  '             型式 型式番号
        Private Const nRUI_NO As String = "RUI_NO"  '               型式 類別番号
        Private Const nSHIRUI_EDA_NO As String = "SHIRUI_EDA_NO"  ' 型式 枝番
        Private Const nTEBUN_CD As String = "TEBUN_CD"  '           手文
        Private Const nTOROKU_YMD As String = "TOROKU_YMD"  '       登録_年
        Private Const nSHODO_YM As String = "SHODO_YM"  '           初度_年月 初度登録
        Private Const nSHUBETSU_CD As String = "SHUBETSU_CD"  '     種別_CD
        Private Const nYOTO_CD As String = "YOTO_CD"  '             用途_CD
        Private Const nJJ_CD As String = "JJ_CD"  '                 自家用・事業用_CD
        Private Const nKEIJO_CD As String = "KEIJO_CD"  '           形状_CD 車体の形状CD
        Private Const nMAKER_CD As String = "MAKER_CD"  '           メーカーCD 自動車社名CD
        Private Const nSHAMEI_CD As String = "SHAMEI_CD"  '         車名_CD
        Private Const nKATASHIKI As String = "KATASHIKI"  '         型式
        Private Const nKAIZO_FLG As String = "KAIZO_FLG"  '         改造_有無フラグ
        Private Const nSHADAI As String = "SHADAI"  '               車台 車台番号（数字）
        Private Const nGENDOKI As String = "GENDOKI"  '             原動機
        Private Const nTEIIN1 As String = "TEIIN1"  '               定員1
        Private Const nTEIIN2 As String = "TEIIN2"  '               定員2
        Private Const nMAX_SEKISAI1 As String = "MAX_SEKISAI1"  '   最大積載量1
        Private Const nMAX_SEKISAI2 As String = "MAX_SEKISAI2"  '   最大積載量2
        Private Const nZEN_MAEJIKU_JU As String = "ZEN_MAEJIKU_JU"  ' 前軸重 前前軸重
        Private Const nZEN_ATOJIKU_JU As String = "ZEN_ATOJIKU_JU"  ' 前軸重 前後軸重
        Private Const nNAGASA As String = "NAGASA"  '               長さ
        Private Const nHABA As String = "HABA"  '                   幅
        Private Const nTAKASA As String = "TAKASA"  '               高さ
        Private Const nHAIKIRYO As String = "HAIKIRYO"  '           排気量
        Private Const nNENRYO_KBN As String = "NENRYO_KBN"  '       燃料 区分
        Private Const nSHARYO_JURYO As String = "SHARYO_JURYO"  '   車両重量
        Private Const nSUM_JURYO1 As String = "SUM_JURYO1"  '       総重量1
        Private Const nSUM_JURYO2 As String = "SUM_JURYO2"  '       総重量2
        Private Const nATO_MAEJIKU_JU As String = "ATO_MAEJIKU_JU"  '後軸重 後前軸重
        Private Const nATO_ATOJIKU_JU As String = "ATO_ATOJIKU_JU"  '後軸重 後後軸重
        Private Const nCOLOR_NO As String = "COLOR_NO"  '           車台 カラーNO.
        Private Const nSHUTOKU_KBN As String = "SHUTOKU_KBN"  '     所有者 取得区分
        Private Const nSHOYUSHA_CD As String = "SHOYUSHA_CD"  '     所有者 所有者CD
        Private Const nSHIYOSHA_CD As String = "SHIYOSHA_CD"  '     使用者 使用者CD
        Private Const nSEIKYU_CD As String = "SEIKYU_CD"  '         請求書送付先CD
        Private Const nSHAKEN_KBN As String = "SHAKEN_KBN"  '       車検_区分
        Private Const nWEGTAX_KBN As String = "WEGTAX_KBN"  '       重量税_区分
        Private Const nJBHOKEN_KBN As String = "JBHOKEN_KBN"  '     事業用保険_区分
        Private Const nTRIM_NO As String = "TRIM_NO"  '             トリムNO.
        Private Const nBIKO As String = "BIKO"  '                   備考
        Private Const nKEY_WORD As String = "KEY_WORD"  '           KEY_WORD.
        Private Const nKEY_WORD1 As String = "KEY_WORD1"  '         KEY_WORD1
        Private Const nKEY_WORD2 As String = "KEY_WORD2"  '         KEY_WORD2
        Private Const nKEY_WORD3 As String = "KEY_WORD3"  '         KEY_WORD3
        Private Const nKEY_WORD4 As String = "KEY_WORD4"  '         KEY_WORD4
        Private Const nKEY_WORD5 As String = "KEY_WORD5"  '         KEY_WORD5
        Private Const nJIBAI_YMD As String = "JIBAI_YMD"  '         自賠責_保険期間満了年月日
        Private Const nJIBAI_HOKEN_CD As String = "JIBAI_HOKEN_CD"  '   自賠責保険代理店CD
        Private Const nJIBAI_SHOKEN_NO As String = "JIBAI_SHOKEN_NO"  ' 自賠責_証券NO
        Private Const nNINI_YMD As String = "NINI_YMD"  '           任意___満了年月日
        Private Const nNINI_HOKEN_CD As String = "NINI_HOKEN_CD"  '   任意保険代理店CD
        Private Const nNINI_SHOKEN_NO As String = "NINI_SHOKEN_NO"  ' 任意__証券NO
        Private Const nRECYC_SHREDDER As String = "RECYC_SHREDDER"  '  シュレツダーダスト 預託金額
        Private Const nRECYC_AIRBAG As String = "RECYC_AIRBAG"  '   エアバツグ類 預託金額
        Private Const nRECYC_CFC As String = "RECYC_CFC"  '         CFC/HFC類 預託金額
        Private Const nRECYC_INFORMATION As String = "RECYC_INFORMATION"  '引渡料金
        Private Const nRECYC_FUND As String = "RECYC_FUND"  '       資金管理料 預託額
        Private Const nRECYCLE_FLG As String = "RECYCLE_FLG"  '     リサイクルフラグ
        Private Const nMNT_FLG As String = "MNT_FLG"  '             メンテフラグ
        Private Const nKS_SB As String = "KS_SB"  '                 更新種別
        Private Const nKS_YMD As String = "KS_YMD"  '               更新年月日

        ''' <summary>
        ''' Writes every column from its matching m-prefixed field and returns True only if the mode
        ''' allowed the branch taken and Update succeeded. The trkFlg value decides the branch:
        ''' torokuInsert writes only when no row has the key, torokuUpdate only when one does,
        ''' torokuAuto in either case. For example, torokuUpdate for a code with no row returns
        ''' False without writing anything, while torokuAuto for the same code inserts it.
        ''' </summary>
        Public Function Toroku(ByVal torokuFlg As trkFlg) As Boolean
            ' True only when this call opened the connection itself, so a connection already held
            ' in Db_Access.Cn is reused and left open afterwards.
            Dim blnDBOpen As Boolean = False                    'DBオープンフラグ

            Dim rs As ADODB.Recordset                           'レコードセット
            Dim sql As String                                   'SQL

            Try


                ' Starts as True; each failing path below overwrites it with False, and a path
                ' that finishes without doing so reports success.
                Toroku = True                                   'リターン値に初期値を設定

                'DB接続
                If Db_Access.Cn Is Nothing Then
                    ' A failed connect returns False at once; no recordset or connection has been
                    ' opened yet, so nothing needs closing.
                    If Not Db_Access.Dbo_Connect() Then
                        Toroku = False
                        Exit Function
                    Else
                        blnDBOpen = True
                    End If
                End If

                ' The key value is joined into the WHERE text without quotes, so the recordset
                ' holds only rows whose SHARYO_CD equals mSHARYO_CD; EOF right after opening means
                ' no such row exists.
                sql = "Select * From MSTSHARYO Where SHARYO_CD=" & CStr(Me.mSHARYO_CD)

                'レコードセット作成
                rs = New ADODB.Recordset
                ' An optimistic lock with a dynamic cursor makes the recordset editable, so
                ' AddNew, the field assignments and Update below write to the table without a
                ' separate INSERT or UPDATE statement.
                rs.Open(sql, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

                'データ追加
                If rs.EOF Then
                    ' Insert path, allowed for torokuInsert and torokuAuto; with torokuUpdate it
                    ' falls to the Else and returns False.
                    If torokuFlg = trkFlg.torokuInsert Or torokuFlg = trkFlg.torokuAuto Then
                        ' AddNew starts a blank row in the recordset; it reaches the table only at
                        ' rs.Update.
                        rs.AddNew()

                        ' All 68 columns are assigned here, the key included, because the new row
                        ' has no values yet; a column added to the constants must also be assigned
                        ' here and in the update branch.
                        rs.Fields(nSHARYO_CD).Value = mSHARYO_CD
                        rs.Fields(nSHANO_RIKUUN).Value = mSHANO_RIKUUN
                        rs.Fields(nSHANO_KIGO).Value = mSHANO_KIGO
                        rs.Fields(nSHANO_BANGO).Value = mSHANO_BANGO
                        rs.Fields(nYUKO_YMD).Value = mYUKO_YMD
                        rs.Fields(nKATA_NO).Value = mKATA_NO
                        rs.Fields(nRUI_NO).Value = mRUI_NO
                        rs.Fields(nSHIRUI_EDA_NO).Value = mSHIRUI_EDA_NO
                        rs.Fields(nTEBUN_CD).Value = mTEBUN_CD
                        rs.Fields(nTOROKU_YMD).Value = mTOROKU_YMD
                        rs.Fields(nSHODO_YM).Value = mSHODO_YM
                        rs.Fields(nSHUBETSU_CD).Value = mSHUBETSU_CD
                        rs.Fields(nYOTO_CD).Value = mYOTO_CD
                        rs.Fields(nJJ_CD).Value = mJJ_CD
                        rs.Fields(nKEIJO_CD).Value = mKEIJO_CD
                        rs.Fields(nMAKER_CD).Value = mMAKER_CD
                        rs.Fields(nSHAMEI_CD).Value = mSHAMEI_CD
                        rs.Fields(nKATASHIKI).Value = mKATASHIKI
                        rs.Fields(nKAIZO_FLG).Value = mKAIZO_FLG
                        rs.Fields(nSHADAI).Value = mSHADAI
                        rs.Fields(nGENDOKI).Value = mGENDOKI
                        rs.Fields(nTEIIN1).Value = mTEIIN1
                        rs.Fields(nTEIIN2).Value = mTEIIN2
                        rs.Fields(nMAX_SEKISAI1).Value = mMAX_SEKISAI1
                        rs.Fields(nMAX_SEKISAI2).Value = mMAX_SEKISAI2
                        rs.Fields(nZEN_MAEJIKU_JU).Value = mZEN_MAEJIKU_JU
                        rs.Fields(nZEN_ATOJIKU_JU).Value = mZEN_ATOJIKU_JU
                        rs.Fields(nNAGASA).Value = mNAGASA
                        rs.Fields(nHABA).Value = mHABA
                        rs.Fields(nTAKASA).Value = mTAKASA
                        rs.Fields(nHAIKIRYO).Value = mHAIKIRYO
                        rs.Fields(nNENRYO_KBN).Value = mNENRYO_KBN
                        rs.Fields(nSHARYO_JURYO).Value = mSHARYO_JURYO
                        rs.Fields(nSUM_JURYO1).Value = mSUM_JURYO1
                        rs.Fields(nSUM_JURYO2).Value = mSUM_JURYO2
                        rs.Fields(nATO_MAEJIKU_JU).Value = mATO_MAEJIKU_JU
                        rs.Fields(nATO_ATOJIKU_JU).Value = mATO_ATOJIKU_JU
                        rs.Fields(nCOLOR_NO).Value = mCOLOR_NO
                        rs.Fields(nSHUTOKU_KBN).Value = mSHUTOKU_KBN
                        rs.Fields(nSHOYUSHA_CD).Value = mSHOYUSHA_CD
                        rs.Fields(nSHIYOSHA_CD).Value = mSHIYOSHA_CD
                        rs.Fields(nSEIKYU_CD).Value = mSEIKYU_CD
                        rs.Fields(nSHAKEN_KBN).Value = mSHAKEN_KBN
                        rs.Fields(nWEGTAX_KBN).Value = mWEGTAX_KBN
                        rs.Fields(nJBHOKEN_KBN).Value = mJBHOKEN_KBN
                        rs.Fields(nTRIM_NO).Value = mTRIM_NO
                        rs.Fields(nBIKO).Value = mBIKO
                        rs.Fields(nKEY_WORD).Value = mKEY_WORD
                        rs.Fields(nKEY_WORD1).Value = mKEY_WORD1
                        rs.Fields(nKEY_WORD2).Value = mKEY_WORD2
                        rs.Fields(nKEY_WORD3).Value = mKEY_WORD3
                        rs.Fields(nKEY_WORD4).Value = mKEY_WORD4
                        rs.Fields(nKEY_WORD5).Value = mKEY_WORD5
                        rs.Fields(nJIBAI_YMD).Value = mJIBAI_YMD
                        rs.Fields(nJIBAI_HOKEN_CD).Value = mJIBAI_HOKEN_CD
                        rs.Fields(nJIBAI_SHOKEN_NO).Value = mJIBAI_SHOKEN_NO
                        rs.Fields(nNINI_YMD).Value = mNINI_YMD
                        rs.Fields(nNINI_HOKEN_CD).Value = mNINI_HOKEN_CD
                        rs.Fields(nNINI_SHOKEN_NO).Value = mNINI_SHOKEN_NO
                        rs.Fields(nRECYC_SHREDDER).Value = mRECYC_SHREDDER
                        rs.Fields(nRECYC_AIRBAG).Value = mRECYC_AIRBAG
                        rs.Fields(nRECYC_CFC).Value = mRECYC_CFC
                        rs.Fields(nRECYC_INFORMATION).Value = mRECYC_INFORMATION
                        rs.Fields(nRECYC_FUND).Value = mRECYC_FUND
                        rs.Fields(nRECYCLE_FLG).Value = mRECYCLE_FLG
                        rs.Fields(nMNT_FLG).Value = mMNT_FLG
                        rs.Fields(nKS_SB).Value = mKS_SB
                        rs.Fields(nKS_YMD).Value = mKS_YMD

                        ' Commits the new row; an error raised here goes to the Catch, which
                        ' reports it and returns False.
                        rs.Update()
                    Else
                        ' Row missing but only an update was requested: nothing is written and the
                        ' result is False.
                        Toroku = False
                    End If
                Else
                    ' Update path: the row exists, so it is overwritten for torokuUpdate and
                    ' torokuAuto; with torokuInsert the existing row is left untouched and the
                    ' result is False, which lets a caller detect an already used code.
                    If torokuFlg = trkFlg.torokuUpdate Or torokuFlg = trkFlg.torokuAuto Then

                        ' These 67 assignments match the insert branch except SHARYO_CD, which
                        ' already equals mSHARYO_CD because it was the lookup key.
                        rs.Fields(nSHANO_RIKUUN).Value = mSHANO_RIKUUN
                        rs.Fields(nSHANO_KIGO).Value = mSHANO_KIGO
                        rs.Fields(nSHANO_BANGO).Value = mSHANO_BANGO
                        rs.Fields(nYUKO_YMD).Value = mYUKO_YMD
                        rs.Fields(nKATA_NO).Value = mKATA_NO
                        rs.Fields(nRUI_NO).Value = mRUI_NO
                        rs.Fields(nSHIRUI_EDA_NO).Value = mSHIRUI_EDA_NO
                        rs.Fields(nTEBUN_CD).Value = mTEBUN_CD
                        rs.Fields(nTOROKU_YMD).Value = mTOROKU_YMD
                        rs.Fields(nSHODO_YM).Value = mSHODO_YM
                        rs.Fields(nSHUBETSU_CD).Value = mSHUBETSU_CD
                        rs.Fields(nYOTO_CD).Value = mYOTO_CD
                        rs.Fields(nJJ_CD).Value = mJJ_CD
                        rs.Fields(nKEIJO_CD).Value = mKEIJO_CD
                        rs.Fields(nMAKER_CD).Value = mMAKER_CD
                        rs.Fields(nSHAMEI_CD).Value = mSHAMEI_CD
                        rs.Fields(nKATASHIKI).Value = mKATASHIKI
                        rs.Fields(nKAIZO_FLG).Value = mKAIZO_FLG
                        rs.Fields(nSHADAI).Value = mSHADAI
                        rs.Fields(nGENDOKI).Value = mGENDOKI
                        rs.Fields(nTEIIN1).Value = mTEIIN1
                        rs.Fields(nTEIIN2).Value = mTEIIN2
                        rs.Fields(nMAX_SEKISAI1).Value = mMAX_SEKISAI1
                        rs.Fields(nMAX_SEKISAI2).Value = mMAX_SEKISAI2
                        rs.Fields(nZEN_MAEJIKU_JU).Value = mZEN_MAEJIKU_JU
                        rs.Fields(nZEN_ATOJIKU_JU).Value = mZEN_ATOJIKU_JU
                        rs.Fields(nNAGASA).Value = mNAGASA
                        rs.Fields(nHABA).Value = mHABA
                        rs.Fields(nTAKASA).Value = mTAKASA
                        rs.Fields(nHAIKIRYO).Value = mHAIKIRYO
                        rs.Fields(nNENRYO_KBN).Value = mNENRYO_KBN
                        rs.Fields(nSHARYO_JURYO).Value = mSHARYO_JURYO
                        rs.Fields(nSUM_JURYO1).Value = mSUM_JURYO1
                        rs.Fields(nSUM_JURYO2).Value = mSUM_JURYO2
                        rs.Fields(nATO_MAEJIKU_JU).Value = mATO_MAEJIKU_JU
                        rs.Fields(nATO_ATOJIKU_JU).Value = mATO_ATOJIKU_JU
                        rs.Fields(nCOLOR_NO).Value = mCOLOR_NO
                        rs.Fields(nSHUTOKU_KBN).Value = mSHUTOKU_KBN
                        rs.Fields(nSHOYUSHA_CD).Value = mSHOYUSHA_CD
                        rs.Fields(nSHIYOSHA_CD).Value = mSHIYOSHA_CD
                        rs.Fields(nSEIKYU_CD).Value = mSEIKYU_CD
                        rs.Fields(nSHAKEN_KBN).Value = mSHAKEN_KBN
                        rs.Fields(nWEGTAX_KBN).Value = mWEGTAX_KBN
                        rs.Fields(nJBHOKEN_KBN).Value = mJBHOKEN_KBN
                        rs.Fields(nTRIM_NO).Value = mTRIM_NO
                        rs.Fields(nBIKO).Value = mBIKO
                        rs.Fields(nKEY_WORD).Value = mKEY_WORD
                        rs.Fields(nKEY_WORD1).Value = mKEY_WORD1
                        rs.Fields(nKEY_WORD2).Value = mKEY_WORD2
                        rs.Fields(nKEY_WORD3).Value = mKEY_WORD3
                        rs.Fields(nKEY_WORD4).Value = mKEY_WORD4
                        rs.Fields(nKEY_WORD5).Value = mKEY_WORD5
                        rs.Fields(nJIBAI_YMD).Value = mJIBAI_YMD
                        rs.Fields(nJIBAI_HOKEN_CD).Value = mJIBAI_HOKEN_CD
                        rs.Fields(nJIBAI_SHOKEN_NO).Value = mJIBAI_SHOKEN_NO
                        rs.Fields(nNINI_YMD).Value = mNINI_YMD
                        rs.Fields(nNINI_HOKEN_CD).Value = mNINI_HOKEN_CD
                        rs.Fields(nNINI_SHOKEN_NO).Value = mNINI_SHOKEN_NO
                        rs.Fields(nRECYC_SHREDDER).Value = mRECYC_SHREDDER
                        rs.Fields(nRECYC_AIRBAG).Value = mRECYC_AIRBAG
                        rs.Fields(nRECYC_CFC).Value = mRECYC_CFC
                        rs.Fields(nRECYC_INFORMATION).Value = mRECYC_INFORMATION
                        rs.Fields(nRECYC_FUND).Value = mRECYC_FUND
                        rs.Fields(nRECYCLE_FLG).Value = mRECYCLE_FLG
                        rs.Fields(nMNT_FLG).Value = mMNT_FLG
                        rs.Fields(nKS_SB).Value = mKS_SB
                        rs.Fields(nKS_YMD).Value = mKS_YMD

                        ' Writes the changed row back; under the optimistic lock, a conflicting
                        ' change to the same row can surface here as an exception handled by the
                        ' Catch.
                        rs.Update()
                    Else
                        Toroku = False
                    End If

                End If

                'レコードセットクローズ
                rs.Close()
                rs = Nothing

                ' Runs after rs.Close so the recordset is released before the connection it was
                ' opened on may be closed.
                If blnDBOpen Then
                    Db_Access.Dbo_Close()
                End If

            Catch ex As Exception
                ' Any exception from connecting, opening, assigning or updating ends here;
                ' errorCatchDialog receives it with an empty second argument.
                errorCatchDialog(ex, "")
                ' Db_Access.Rs_Close takes care of the recordset here because the rs.Close in the
                ' Try block is skipped once an exception is raised.
                Db_Access.Rs_Close(rs)

                If blnDBOpen Then
                    Db_Access.Dbo_Close()
                End If
                ' Set last so a failure anywhere reports False, even when the Try block had
                ' already left True.
                Toroku = False
            End Try

        End Function

        ''' <summary>
        ''' Marks the vehicle as deleted instead of removing the row: only KS_SB and KS_YMD change,
        ''' and every other column keeps its value. Returns False when no row has mSHARYO_CD or on
        ''' any exception. mKS_YMD is written unchanged, so it must already hold the value to store
        ''' before the call.
        ''' </summary>
        Public Function Sakujo() As Boolean

            ' Same rule as in Toroku: only a connection opened by this call is closed at the end.
            Dim blnDBOpen As Boolean = False                    'DBオープンフラグ

            Dim rs As ADODB.Recordset

            Try


                ' Default result; the missing-row check, a failed connect and the Catch are the
                ' only places that change it.
                Sakujo = True

                'DB接続
                If Db_Access.Cn Is Nothing Then
                    ' A failed connect returns False before any recordset exists.
                    If Not Db_Access.Dbo_Connect() Then
                        Sakujo = False
                        Exit Function
                    Else
                        blnDBOpen = True
                    End If
                End If

                ' Same key lookup as Toroku, so both methods act on the same single row for a
                ' given mSHARYO_CD.
                Dim sql As String = "Select * From MSTSHARYO Where SHARYO_CD=" & CStr(Me.mSHARYO_CD)

                rs = New ADODB.Recordset
                rs.Open(sql, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

                ' No row with this code: nothing is marked and the result is False.
                If rs.EOF Then
                    Sakujo = False
                Else
                    ' KS_SB_DEL is written as the update kind, which is what distinguishes a
                    ' deleted record from a live one in this table.
                    rs.Fields(nKS_SB).Value = KS_SB_DEL
                    rs.Fields(nKS_YMD).Value = Me.mKS_YMD
                    ' Writes both columns back in one step; an error here goes to the Catch and
                    ' returns False.
                    rs.Update()
                End If

                rs.Close()
                rs = Nothing


                ' Closes the connection only after the recordset has been closed, and only if this
                ' call opened it.
                If blnDBOpen Then
                    Db_Access.Dbo_Close()
                End If

            Catch ex As Exception

                ' Reports the exception through errorCatchDialog, then releases the recordset
                ' through Db_Access.Rs_Close because the rs.Close above was skipped.
                errorCatchDialog(ex, "")
                Db_Access.Rs_Close(rs)

                If blnDBOpen Then
                    Db_Access.Dbo_Close()
                End If
                ' Overrides the earlier True so any exception is reported to the caller as a
                ' failed deletion.
                Sakujo = False
            End Try

        End Function

    End Class

End Class
