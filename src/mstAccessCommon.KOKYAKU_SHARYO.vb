' Implements a row-claiming scheme on the customer master table using a maintenance flag column.
' HAITASansho reads one customer by code through an updatable pessimistic keyset cursor and copies
' its columns into the object's fields. If the row is usable, it claims the row by setting the
' flag to 1; if no row exists, it calls Toroku to insert one. Haita_Reset is the counterpart that
' clears that flag or deletes the row. Both functions open a connection only when Db_Access.Cn is
' Nothing and close only a connection they opened. The vehicle class holds one vehicle record's
' values in public fields that start at zero or empty.
Option Strict Off
Option Explicit On

Imports ADODB

Partial Public Class mstAccessCommon

    Partial Public Class mstKOKYAKU_Access

        ''' <summary>
        ''' 排他チェック
        ''' </summary>
        ''' <returns>Byte
        ''' (ex)  RET      0: 顧客不在=登録可能
        '''           RET      1: 顧客存在=登録可能
        '''           RET      2: 顧客存在=登録不能
        '''           RET      3: 顧客廃止=登録不能
        '''           RET     99: エラー
        ''' </returns>
        Public Function HAITASansho() As Byte

            ' True only when this call opened the connection. Every exit path checks it, so a
            ' connection the caller already holds stays open.
            Dim Conn As Boolean = False
            Dim Rs As Recordset

            Try

                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        Return 99
                    End If
                    Conn = True
                End If

                Dim strSQL As String
                ' Str turns a non-negative number into text with a leading space, for example 105
                ' becomes " 105". The value is placed in the SQL unquoted.
                strSQL = "SELECT * FROM MSTKOKYAKU" & _
                            " WHERE KOKYAKU_CD = " & Str(mKOKYAKU_CD) & " "

                Rs = New Recordset
                ' A keyset cursor with pessimistic locking lets the code assign Fields values and
                ' write them back with Update on this same recordset.
                Rs.Open(strSQL, Db_Access.Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)

                '**** 顧客有り ****
                If Rs.EOF = False Then

                    ' All columns are copied before the status checks below. The caller therefore
                    ' has the record's values even when the function returns 2 or 3.
                    mKOKYAKU_NM1 = Rs.Fields(nKOKYAKU_NM1).Value
                    mKOKYAKU_NM2 = Rs.Fields(nKOKYAKU_NM2).Value
                    mKOKYAKU_RYAKU = Rs.Fields(nKOKYAKU_RYAKU).Value
                    mKOKYAKU_KANA = Rs.Fields(nKOKYAKU_KANA).Value
                    mKOKYAKU_TANTO_NM = Rs.Fields(nKOKYAKU_TANTO_NM).Value
                    mKOKYAKU_KBN = Rs.Fields(nKOKYAKU_KBN).Value
                    mKEIYAKU_KBN = Rs.Fields(nKEIYAKU_KBN).Value
                    mGYOKUMI_CD = Rs.Fields(nGYOKUMI_CD).Value
                    mSB_KKRATE = Rs.Fields(nSB_KKRATE).Value
                    mBH_KKRATE = Rs.Fields(nBH_KKRATE).Value
                    mJUSHO_CD1 = Rs.Fields(nJUSHO_CD1).Value
                    mYUBIN_NO1 = Rs.Fields(nYUBIN_NO1).Value
                    mADDR1_1 = Rs.Fields(nADDR1_1).Value
                    mADDR1_2 = Rs.Fields(nADDR1_2).Value
                    mADDR1_3 = Rs.Fields(nADDR1_3).Value
                    mEMAIL1 = Rs.Fields(nEMAIL1).Value
                    mTEL1 = Rs.Fields(nTEL1).Value
                    mFAX1 = Rs.Fields(nFAX1).Value
                    mKEITEL1 = Rs.Fields(nKEITEL1).Value
                    mKINMU_NM = Rs.Fields(nKINMU_NM).Value
                    mYUBIN_NO2 = Rs.Fields(nYUBIN_NO2).Value
                    mADDR2_1 = Rs.Fields(nADDR2_1).Value
                    mADDR2_2 = Rs.Fields(nADDR2_2).Value
                    mADDR2_3 = Rs.Fields(nADDR2_3).Value
                    mEMAIL2 = Rs.Fields(nEMAIL2).Value
                    mTEL2 = Rs.Fields(nTEL2).Value
                    mFAX2 = Rs.Fields(nFAX2).Value
                    mSHIME_DD = Rs.Fields(nSHIME_DD).Value
                    mKAISHU_DD = Rs.Fields(nKAISHU_DD).Value
                    mKAISHU_KBN = Rs.Fields(nKAISHU_KBN).Value
                    mTANTO_CD = Rs.Fields(nTANTO_CD).Value
                    mSEIKYU_KBN = Rs.Fields(nSEIKYU_KBN).Value
                    mDM_KBN = Rs.Fields(nDM_KBN).Value
                    mSHOKU_CD = Rs.Fields(nSHOKU_CD).Value
                    mTANJO_YMD = Rs.Fields(nTANJO_YMD).Value
                    mKEY_WORD = Rs.Fields(nKEY_WORD).Value
                    mFREE_WD1 = Rs.Fields(nFREE_WD1).Value
                    mFREE_WD2 = Rs.Fields(nFREE_WD2).Value
                    mFREE_WD3 = Rs.Fields(nFREE_WD3).Value
                    mFREE_WD4 = Rs.Fields(nFREE_WD4).Value
                    mFREE_WD5 = Rs.Fields(nFREE_WD5).Value
                    mMNT_FLG = Rs.Fields(nMNT_FLG).Value
                    mKS_SB = Rs.Fields(nKS_SB).Value

                    ' The deletion status is checked before the flag. A row that is both deleted
                    ' and flagged returns 3, not 2.
                    If mKS_SB = KS_SB_DEL Then
                        Rs.Close()
                        Rs = Nothing
                        If Conn Then
                            Db_Access.Dbo_Close()
                        End If
                        Return 3
                    End If

                    ' A flag of 1 means the row is already claimed. The function returns 2 and
                    ' leaves the row unchanged.
                    If mMNT_FLG = 1 Then
                        Rs.Close()
                        Rs = Nothing
                        If Conn Then
                            Db_Access.Dbo_Close()
                        End If
                        Return 2
                    End If

                    ' Claims the row so that other HAITASansho calls now get 2. The row stays
                    ' claimed until Haita_Reset clears or deletes it. The mMNT_FLG field still
                    ' holds the value that was read.
                    Rs.Fields(nMNT_FLG).Value = 1

                    Rs.Update()
                    Rs.Close()
                    Rs = Nothing
                    ' Assigning to the function name sets the result without leaving. Execution
                    ' still reaches the shared connection close below, unlike the early Return
                    ' paths.
                    HAITASansho = 1

                    '**** 顧客無し ****    
                Else
                    ' The cursor is closed before Toroku runs. Toroku therefore works without this
                    ' recordset still open on the table.
                    Rs.Close()
                    Rs = Nothing

                    ' The flag and deletion status are set before Toroku is called with the insert
                    ' flag. If another HAITASansho call reads a row with these two values, it
                    ' returns 3, because the deletion check comes first.
                    mMNT_FLG = 1
                    mKS_SB = KS_SB_DEL

                    Toroku(trkFlg.torokuInsert)

                    ' Set to 0 after Toroku returns.
                    HAITASansho = 0

                End If

                If Conn Then
                    Db_Access.Dbo_Close()
                End If

            Catch ex As Exception
                ' Any exception, including one from Toroku or a failed field read, shows the error
                ' dialog, closes the recordset through Rs_Close, and ends with 99.
                dialogCommon.errorCatchDialog(ex, "")
                Db_Access.Rs_Close(Rs)

                If Conn Then
                    Db_Access.Dbo_Close()
                End If

                Return 99
            End Try

        End Function

        ''' <summary>
        ''' 排他を解除する
        ''' </summary>
        ''' <param name="Mode">1：レコードをリセット(更新)
        '''                2：レコードを削除</param>
        ''' <returns>True ： リセット、削除成功
        '''          False： エラーあり</returns>
        Public Function Haita_Reset(ByVal Mode As Byte) As Boolean

            ' Same connection ownership rule as in HAITASansho. Only a connection opened here is
            ' closed here.
            Dim Conn As Boolean = False

            Try

                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        Return False
                    End If
                    Conn = True
                End If

                Dim strSQL As String
                strSQL = "SELECT * FROM MSTKOKYAKU" & _
                            " WHERE KOKYAKU_CD = " & Str(mKOKYAKU_CD) & " "

                Dim Rs As Recordset = New Recordset
                Rs.Open(strSQL, Db_Access.Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)

                ' If no row matches the code, nothing is changed. The function still returns True.
                If Rs.EOF = False Then
                    '**** 解除
                    If Mode = 1 Then
                        ' Setting the flag to 0 lets the next HAITASansho call claim the row again
                        ' and return 1.
                        Rs.Fields(nMNT_FLG).Value = 0
                        Rs.Update()

                        '**** 削除
                    Else
                        ' With this updatable cursor, Delete removes the current row. There is no
                        ' separate Update call for a delete.
                        Rs.Delete()
                    End If

                End If
                Rs.Close()
                Rs = Nothing

                If Conn Then
                    Db_Access.Dbo_Close()
                End If

                Return True

            Catch ex As Exception
                ' Errors are reported through the common dialog and the function returns False. No
                ' partial change is retried.
                dialogCommon.errorCatchDialog(ex, "")

                If Conn Then
                    Db_Access.Dbo_Close()
                End If

                Return False
            End Try

        End Function
    End Class

    Partial Public Class mstSHARYO_Access
        ''' <summary>
        ''' One public field per vehicle value, read and written directly by callers. The Byte
        ''' fields hold only 0 to 255 and the Short fields only -32768 to 32767. Assigning a value
        ''' outside those ranges raises an overflow.
        ''' </summary>
        Public mSHARYO_CD As Integer
        Public mSHANO_RIKUUN As String
        Public mSHANO_KIGO As String
        Public mSHANO_BANGO As String
        Public mYUKO_YMD As Integer
        Public mKATA_NO As Integer
        Public mRUI_NO As Short
        Public mSHIRUI_EDA_NO As Byte
        Public mTEBUN_CD As Byte
        Public mTOROKU_YMD As Integer
        Public mSHODO_YM As Integer
        Public mSHUBETSU_CD As Byte
        Public mYOTO_CD As Byte
        Public mJJ_CD As Byte
        Public mKEIJO_CD As Byte
        Public mMAKER_CD As Short
        Public mSHAMEI_CD As Short
        Public mKATASHIKI As String
        Public mKAIZO_FLG As Byte
        Public mSHADAI As String
        Public mGENDOKI As String
        Public mTEIIN1 As Byte
        Public mTEIIN2 As Byte
        Public mMAX_SEKISAI1 As Integer
        Public mMAX_SEKISAI2 As Integer
        Public mZEN_MAEJIKU_JU As Integer
        Public mZEN_ATOJIKU_JU As Integer
        Public mNAGASA As Short
        Public mHABA As Short
        Public mTAKASA As Short
        Public mHAIKIRYO As Short
        Public mNENRYO_KBN As Byte
        Public mSHARYO_JURYO As Integer
        Public mSUM_JURYO1 As Integer
        Public mSUM_JURYO2 As Integer
        Public mATO_MAEJIKU_JU As Integer
        Public mATO_ATOJIKU_JU As Integer
        Public mCOLOR_NO As String
        Public mSHUTOKU_KBN As Byte
        Public mSHOYUSHA_CD As Integer
        Public mSHIYOSHA_CD As Integer
        Public mSEIKYU_CD As Integer
        Public mSHAKEN_KBN As Byte
        Public mWEGTAX_KBN As Byte
        Public mJBHOKEN_KBN As Byte
        Public mTRIM_NO As String
        Public mBIKO As String
        Public mKEY_WORD As String
        Public mKEY_WORD1 As String
        Public mKEY_WORD2 As String
        Public mKEY_WORD3 As String
        Public mKEY_WORD4 As String
        Public mKEY_WORD5 As String
        Public mJIBAI_YMD As Integer
        Public mJIBAI_HOKEN_CD As Byte
        Public mJIBAI_SHOKEN_NO As String
        Public mNINI_YMD As Integer
        Public mNINI_HOKEN_CD As Integer
        Public mNINI_SHOKEN_NO As String
        Public mRECYC_SHREDDER As Integer
        Public mRECYC_AIRBAG As Integer
        Public mRECYC_CFC As Integer
        Public mRECYC_INFORMATION As Integer
        Public mRECYC_FUND As Integer
        Public mRECYCLE_FLG As Byte
        Public mMNT_FLG As Byte
        Public mKS_SB As Byte
        ''' <summary>
        ''' Private, so it can only be set inside the class. It is filled with the date on which the
        ''' object was constructed.
        ''' </summary>
        Private mKS_YMD As Integer

        ''' <summary>
        ''' Puts every public field at 0 or an empty string. A fresh object therefore has no
        ''' leftover values before callers fill it.
        ''' </summary>
        Public Sub New()

            mSHARYO_CD = 0
            mSHANO_RIKUUN = ""
            mSHANO_KIGO = ""
            mSHANO_BANGO = ""
            mYUKO_YMD = 0
            mKATA_NO = 0
            mRUI_NO = 0
            mSHIRUI_EDA_NO = 0
            mTEBUN_CD = 0
            mTOROKU_YMD = 0
            mSHODO_YM = 0
            mSHUBETSU_CD = 0
            mYOTO_CD = 0
            mJJ_CD = 0
            mKEIJO_CD = 0
            mMAKER_CD = 0
            mSHAMEI_CD = 0
            mKATASHIKI = ""
            mKAIZO_FLG = 0
            mSHADAI = ""
            mGENDOKI = ""
            mTEIIN1 = 0
            mTEIIN2 = 0
            mMAX_SEKISAI1 = 0
            mMAX_SEKISAI2 = 0
            mZEN_MAEJIKU_JU = 0
            mZEN_ATOJIKU_JU = 0
            mNAGASA = 0
            mHABA = 0
            mTAKASA = 0
            mHAIKIRYO = 0
            mNENRYO_KBN = 0
            mSHARYO_JURYO = 0
            mSUM_JURYO1 = 0
            mSUM_JURYO2 = 0
            mATO_MAEJIKU_JU = 0
            mATO_ATOJIKU_JU = 0
            mCOLOR_NO = ""
            mSHUTOKU_KBN = 0
            mSHOYUSHA_CD = 0
            mSHIYOSHA_CD = 0
            mSEIKYU_CD = 0
            mSHAKEN_KBN = 0
            mWEGTAX_KBN = 0
            mJBHOKEN_KBN = 0
            mTRIM_NO = ""
            mBIKO = ""
            mKEY_WORD = ""
            mKEY_WORD1 = ""
            mKEY_WORD2 = ""
            mKEY_WORD3 = ""
            mKEY_WORD4 = ""
            mKEY_WORD5 = ""
            mJIBAI_YMD = 0
            mJIBAI_HOKEN_CD = 0
            mJIBAI_SHOKEN_NO = ""
            mNINI_YMD = 0
            mNINI_HOKEN_CD = 0
            mNINI_SHOKEN_NO = ""
            mRECYC_SHREDDER = 0
            mRECYC_AIRBAG = 0
            mRECYC_CFC = 0
            mRECYC_INFORMATION = 0
            mRECYC_FUND = 0
            mRECYCLE_FLG = 0
            mMNT_FLG = 0
            mKS_SB = 0

            ' Format returns eight-digit year-month-day text. With Option Strict Off that text is
            ' converted implicitly to Integer, giving a number in yyyyMMdd order taken from the
            ' local clock.
            mKS_YMD = Format(Now, "yyyyMMdd")
        End Sub
    End Class

End Class
