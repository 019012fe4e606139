' Reads and writes three master tables over the shared ADO connection in Db_Access: group rows in
' MSTKSGRP, per-group work rows in MSTKSGRSGPT, and set-work headers in MSTSETSAGYOH with their
' numbered item rows in MSTSETSAGYOI. Each method builds a SQL string from the key held in the
' object's public fields and opens a keyset recordset with pessimistic locking. It then either
' fills the fields from the row found or writes the fields back into that row. When Db_Access.Cn
' is Nothing, a method opens the connection itself and closes it before returning; an already open
' connection is reused and left open. Errors are shown through dialogCommon.errorCatchDialog and
' become a False or errorOther result instead of being rethrown.
Partial Public Class mstAccessCommon

    Partial Public Class mstKSGRP_Access

        '
        '   機能：削除処理
        '   返値：True:正常終了　False:エラー
        '
        Public Function Sakujo() As Boolean
            ' Set only when this method opened the connection, so the Finally block closes just
            ' what it opened and leaves a caller's connection alive.
            Dim fConnect As Boolean = False
            Dim rs As ADODB.Recordset
            Dim wSql As String

            Try
                ' Starts as success; only the missing-row branch and the catch turn it to False.
                Sakujo = True

                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        Return False
                    End If
                    fConnect = True
                End If

                ' Group code and branch number together pick one row. Single quotes in the code
                ' are doubled so the string literal stays intact, while the numeric branch is
                ' joined in unquoted.
                wSql = "Select * From MSTKSGRP Where KSGROUP_CD='" & Replace(mKSGROUP_CD, "'", "''") & "' " & _
                            "And KSGROUP_EDA=" & mKSGROUP_EDA

                rs = New ADODB.Recordset
                ' Pessimistic locking holds the row from the start of editing until Update, so two
                ' users cannot change it at the same moment.
                rs.Open(wSql, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                ' Nothing to delete counts as a failure, so deleting the same key twice returns
                ' True and then False.
                If rs.EOF Then
                    Sakujo = False
                Else
                    ' Removes the row physically, whatever its KS_SB value. The work-row Sakujo
                    ' below only marks KS_SB as deleted.
                    rs.Delete(ADODB.AffectEnum.adAffectCurrent)
                    rs.Update()
                End If


                rs.Close()
                rs = Nothing

            Catch ex As Exception
                Call dialogCommon.errorCatchDialog(ex, "")
                Sakujo = False
            Finally
                ' Finally also runs after the catch, so an exception still releases a connection
                ' this method opened.
                If fConnect Then
                    Call Db_Access.Dbo_Close()
                End If
            End Try
        End Function

        '
        '   機能：参照処理
        '   返値：0:参照ＯＫ　1:キー不備 2:データ無し 3:削除データ
        '
        Public Function Sansho() As sanshoError
            Dim fConnect As Boolean = False
            Dim rs As ADODB.Recordset
            Dim wSql As String

            Try
                ' Result defaults to success and is narrowed below to errorKey, errorNoData,
                ' errorDelData or errorOther.
                Sansho = sanshoError.errorNothing

                ' With no group code set, the lookup is refused as errorKey before any connection
                ' is made.
                If mKSGROUP_CD = "" Then
                    Sansho = sanshoError.errorKey
                    Exit Function
                End If

                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        Sansho = sanshoError.errorOther
                        Exit Function
                    End If
                    fConnect = True
                End If

                wSql = "Select * From MSTKSGRP Where KSGROUP_CD='" & Replace(mKSGROUP_CD, "'", "''") & "' " & _
                            "And KSGROUP_EDA=" & mKSGROUP_EDA

                rs = New ADODB.Recordset
                rs.Open(wSql, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                ' When no row is found, the fields read below are left untouched, so they keep
                ' whatever the caller or an earlier lookup put there.
                If rs.EOF Then
                    Sansho = sanshoError.errorNoData
                Else
                    mMAKER_CD = rs.Fields(nMAKER_CD).Value
                    mSHAMEI_CD = rs.Fields(nSHAMEI_CD).Value
                    mKATASHIKI = rs.Fields(nKATASHIKI).Value
                    mGENDOKI = rs.Fields(nGENDOKI).Value
                    mBIKO = rs.Fields(nBIKO).Value
                    mKS_SB = rs.Fields(nKS_SB).Value

                    ' A logically deleted row still fills the fields, but the result tells the
                    ' caller it is marked deleted, so a screen can show it without treating it as
                    ' live.
                    If mKS_SB = KS_SB_DEL Then
                        Sansho = sanshoError.errorDelData
                    End If
                End If

                rs.Close()
                rs = Nothing

                If fConnect Then
                    Call Db_Access.Dbo_Close()
                End If

            Catch ex As Exception
                ' The catch has no Finally, so it repeats the close here to release a connection
                ' opened above.
                Call dialogCommon.errorCatchDialog(ex, "")
                If fConnect Then
                    Call Db_Access.Dbo_Close()
                End If
                Sansho = sanshoError.errorOther
            End Try
        End Function

        '
        '   機能：空白部分のKSGROUP_CDを取得する
        '   返値：0:参照ＯＫ　1:キー不備 2:データ無し 3:削除データ
        '

        Public Function Get_KSGroupCd() As sanshoError
            Dim fConnect As Boolean = False
            Dim rs As ADODB.Recordset
            Dim wSql As String

            Try
                Get_KSGroupCd = sanshoError.errorNothing

                ' MAKER_CD and SHAMEI_CD must be zero or above, otherwise errorKey is returned.
                ' The KATASHIKI and GENDOKI strings are not checked and are matched exactly as
                ' held.
                If mMAKER_CD < 0 Or mSHAMEI_CD < 0 Then
                    Get_KSGroupCd = sanshoError.errorKey
                    Exit Function
                End If

                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        Get_KSGroupCd = sanshoError.errorOther
                        Exit Function
                    End If
                    fConnect = True
                End If

                ' Matches on four descriptive columns instead of the key, so it finds the group
                ' code and branch stored for a given MAKER_CD, SHAMEI_CD, KATASHIKI and GENDOKI
                ' combination.
                wSql = "Select * From MSTKSGRP Where MAKER_CD=" & mMAKER_CD & " " & _
                            "And SHAMEI_CD=" & mSHAMEI_CD & " " & _
                            "And KATASHIKI='" & Replace(mKATASHIKI, "'", "''") & "' " & _
                            "And GENDOKI='" & Replace(mGENDOKI, "'", "''") & "'"

                rs = New ADODB.Recordset
                rs.Open(wSql, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                ' If several rows match, only the first one the cursor lands on is read and the
                ' rest are ignored.
                If rs.EOF Then
                    Get_KSGroupCd = sanshoError.errorNoData
                Else
                    ' Fills the key fields, so a later Sansho or Sakujo on this object works on
                    ' the row just found.
                    mKSGROUP_CD = rs.Fields(nKSGROUP_CD).Value
                    mKSGROUP_EDA = rs.Fields(nKSGROUP_EDA).Value
                    mBIKO = rs.Fields(nBIKO).Value
                    mKS_SB = rs.Fields(nKS_SB).Value

                    If mKS_SB = KS_SB_DEL Then
                        Get_KSGroupCd = sanshoError.errorDelData
                    End If
                End If

                rs.Close()
                rs = Nothing

                If fConnect Then
                    Call Db_Access.Dbo_Close()
                End If

            Catch ex As Exception
                Call dialogCommon.errorCatchDialog(ex, "")
                If fConnect Then
                    Call Db_Access.Dbo_Close()
                End If
                Get_KSGroupCd = sanshoError.errorOther
            End Try
        End Function


    End Class

    ''' <summary>
    ''' Access object for work rows of a group, keyed by group code, SAGYO_CD and SAGYO_EDA. Callers
    ''' set the public fields and then call Toroku, Sakujo, Sansho or Sansho_NoEda, which read or
    ''' write those same fields.
    ''' </summary>
    Public Class mstKSGRSGPT_Access

        Public mKSGROUP_CD As String
        Public mSAGYO_CD As Short
        Public mSAGYO_EDA As Byte
        ''' <summary>
        ''' Typed as Object, so they take whatever value the recordset returns for these columns,
        ''' and Toroku writes them back without conversion.
        ''' </summary>
        Public mSAGYO_PT_T As Object
        Public mSAGYO_PT_I As Object
        Public mKINGAKU As Integer
        Public mKS_SB As Byte
        ''' <summary>
        ''' Private stamp written to KS_YMD on every save or delete; callers cannot set it.
        ''' </summary>
        Private mKS_YMD As Integer

        ''' <summary>
        ''' Column names used with rs.Fields, so a renamed column needs changing only here.
        ''' </summary>
        Private Const nKSGROUP_CD As String = "KSGROUP_CD"
        Private Const nSAGYO_CD As String = "SAGYO_CD"
        Private Const nSAGYO_EDA As String = "SAGYO_EDA"
        Private Const nSAGYO_PT_T As String = "SAGYO_PT_T"
        Private Const nSAGYO_PT_I As String = "SAGYO_PT_I"
        Private Const nKINGAKU As String = "KINGAKU"
        Private Const nKS_SB As String = "KS_SB"
        Private Const nKS_YMD As String = "KS_YMD"

        Public Sub New()
            mKSGROUP_CD = ""
            mSAGYO_CD = 0
            mSAGYO_EDA = 0
            mSAGYO_PT_T = 0.0
            mSAGYO_PT_I = 0.0
            mKINGAKU = 0
            mKS_SB = 0
            ' Today's date as an eight-digit integer of year, month and day, taken once at
            ' construction. An object kept past midnight stamps its construction day, not the save
            ' day.
            mKS_YMD = CInt(Format(Now, "yyyyMMdd"))
        End Sub

        '
        '   機能：登録処理
        '   返値：True:登録・更新ＯＫ　False:失敗
        '
        Public Function Toroku(ByVal torokuFlg As trkFlg) As Boolean
            Dim fConnect As Boolean = False
            Dim rs As ADODB.Recordset
            Dim wSql As String

            Try
                ' Result stays True only if the row was inserted or updated; each refusal sets it
                ' to False without writing anything.
                Toroku = True

                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        Return False
                    End If
                    fConnect = True
                End If

                wSql = "Select * From MSTKSGRSGPT Where KSGROUP_CD='" & Replace(mKSGROUP_CD, "'", "''") & "' " & _
                            "And SAGYO_CD=" & mSAGYO_CD & " " & _
                            "And SAGYO_EDA=" & mSAGYO_EDA

                rs = New ADODB.Recordset
                rs.Open(wSql, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                ' No row yet: only torokuInsert or torokuAuto may add it, and torokuUpdate on a
                ' missing key returns False.
                If rs.EOF Then
                    If torokuFlg = trkFlg.torokuInsert Or torokuFlg = trkFlg.torokuAuto Then
                        ' AddNew fills every column, including the key fields from this object,
                        ' and stamps KS_YMD with mKS_YMD.
                        rs.AddNew()
                        rs.Fields(nKSGROUP_CD).Value = mKSGROUP_CD
                        rs.Fields(nSAGYO_CD).Value = mSAGYO_CD
                        rs.Fields(nSAGYO_EDA).Value = mSAGYO_EDA
                        rs.Fields(nSAGYO_PT_T).Value = mSAGYO_PT_T
                        rs.Fields(nSAGYO_PT_I).Value = mSAGYO_PT_I
                        rs.Fields(nKINGAKU).Value = mKINGAKU
                        rs.Fields(nKS_SB).Value = mKS_SB
                        rs.Fields(nKS_YMD).Value = mKS_YMD
                        
                        rs.Update()
                    Else
                        Toroku = False
                    End If
                Else
                    ' Existing row: only torokuUpdate or torokuAuto may overwrite it. torokuInsert
                    ' on an existing key returns False, so Insert never replaces data.
                    If torokuFlg = trkFlg.torokuUpdate Or torokuFlg = trkFlg.torokuAuto Then

                        ' A row marked deleted is refused for update, and Insert is refused
                        ' because the row exists, so Toroku alone cannot bring a logically deleted
                        ' key back.
                        If rs.Fields(nKS_SB).Value = KS_SB_DEL Then
                            Toroku = False
                        Else
                            ' Key columns are not rewritten; only the value columns, KS_SB and the
                            ' date stamp change.
                            rs.Fields(nSAGYO_PT_T).Value = mSAGYO_PT_T
                            rs.Fields(nSAGYO_PT_I).Value = mSAGYO_PT_I
                            rs.Fields(nKINGAKU).Value = mKINGAKU
                            rs.Fields(nKS_SB).Value = mKS_SB
                            rs.Fields(nKS_YMD).Value = mKS_YMD

                            rs.Update()
                        End If
                    Else
                        Toroku = False
                    End If
                End If

                rs.Close()
                rs = Nothing


                If fConnect Then
                    Call Db_Access.Dbo_Close()
                End If

            Catch ex As Exception
                Call dialogCommon.errorCatchDialog(ex, "")
                If fConnect Then
                    Call Db_Access.Dbo_Close()
                End If
                Toroku = False
            End Try
        End Function

        '
        '   機能：削除処理
        '   返値：True:正常終了　False:エラー
        '
        Public Function Sakujo() As Boolean
            Dim fConnect As Boolean = False
            Dim rs As ADODB.Recordset
            Dim wSql As String

            Try
                Sakujo = True

                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        Return False
                    End If
                    fConnect = True
                End If

                wSql = "Select * From MSTKSGRSGPT Where KSGROUP_CD='" & Replace(mKSGROUP_CD, "'", "''") & "' " & _
                            "And SAGYO_CD=" & mSAGYO_CD & " " & _
                            "And SAGYO_EDA=" & mSAGYO_EDA

                rs = New ADODB.Recordset
                rs.Open(wSql, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                ' A missing key returns False. An already deleted row is marked again and returns
                ' True, which refreshes its KS_YMD.
                If rs.EOF Then
                    Sakujo = False
                Else
                    ' Logical delete: the row stays in the table with KS_SB set to KS_SB_DEL,
                    ' which Sansho reports as errorDelData and Toroku refuses to update.
                    rs.Fields(nKS_SB).Value = KS_SB_DEL
                    rs.Fields(nKS_YMD).Value = mKS_YMD
                    rs.Update()
                End If

                rs.Close()
                rs = Nothing

                If fConnect Then
                    Call Db_Access.Dbo_Close()
                End If

            Catch ex As Exception
                Call dialogCommon.errorCatchDialog(ex, "")
                If fConnect Then
                    Call Db_Access.Dbo_Close()
                End If
                Sakujo = False
            End Try
        End Function

        '
        '   機能：参照処理
        '   返値：0:参照ＯＫ　1:キー不備 2:データ無し 3:削除データ
        '
        Public Function Sansho() As sanshoError
            Dim fConnect As Boolean = False
            Dim rs As ADODB.Recordset
            Dim wSql As String

            Try
                Sansho = sanshoError.errorNothing

                ' Only the group code is checked for input; SAGYO_CD and SAGYO_EDA values of 0 are
                ' queried as they are.
                If mKSGROUP_CD = "" Then
                    Sansho = sanshoError.errorKey
                    Exit Function
                End If

                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        Sansho = sanshoError.errorOther
                        Exit Function
                    End If
                    fConnect = True
                End If

                wSql = "Select * From MSTKSGRSGPT Where KSGROUP_CD='" & Replace(mKSGROUP_CD, "'", "''") & "' " & _
                            "And SAGYO_CD=" & mSAGYO_CD & " " & _
                            "And SAGYO_EDA=" & mSAGYO_EDA

                rs = New ADODB.Recordset
                rs.Open(wSql, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                If rs.EOF Then
                    Sansho = sanshoError.errorNoData
                Else
                    ' Key fields are not read back, since they are the values just searched on.
                    mSAGYO_PT_T = rs.Fields(nSAGYO_PT_T).Value
                    mSAGYO_PT_I = rs.Fields(nSAGYO_PT_I).Value
                    mKINGAKU = rs.Fields(nKINGAKU).Value
                    mKS_SB = rs.Fields(nKS_SB).Value

                    If mKS_SB = KS_SB_DEL Then
                        Sansho = sanshoError.errorDelData
                    End If
                End If

                rs.Close()
                rs = Nothing

                If fConnect Then
                    Call Db_Access.Dbo_Close()
                End If

            Catch ex As Exception
                Call dialogCommon.errorCatchDialog(ex, "")
                If fConnect Then
                    Call Db_Access.Dbo_Close()
                End If
                Sansho = sanshoError.errorOther
            End Try
        End Function

        ' Eda枝番を無視した参照
        Public Enum sanshoFlexError As Byte
            ''' <summary>
            ''' Codes 0 to 3 follow the 返値 list of Sansho. errorSomeData is added for a SAGYO_CD
            ''' that matches several branch rows, and errorOther stays at 99.
            ''' </summary>
            errorNothing = 0        '0:エラー無し
            errorKey                '1:キー項目に入力が無い
            errorNoData             '2:データ無し
            errorDelData            '3:削除データ
            errorSomeData           '4:複数件のデータがある
            errorOther = 99         '99:その他のエラー
        End Enum

        ''' <summary>
        ''' Looks up a work row by group code and SAGYO_CD alone and takes the branch from the
        ''' table. The answer is accepted only when exactly one branch exists.
        ''' </summary>
        Public Function Sansho_NoEda() As sanshoFlexError
            Dim fConnect As Boolean = False
            Dim rs As ADODB.Recordset
            Dim wSql As String

            Try
                Sansho_NoEda = sanshoFlexError.errorNothing

                If mKSGROUP_CD = "" Then
                    Sansho_NoEda = sanshoFlexError.errorKey
                    Exit Function
                End If

                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        Sansho_NoEda = sanshoFlexError.errorOther
                        Exit Function
                    End If
                    fConnect = True
                End If

                ' Counting first lets the method tell none, one and many apart. For example,
                ' branches 0 and 1 under the same SAGYO_CD give CNTI = 2 and errorSomeData.
                wSql = "Select Count(*) As CNTI From MSTKSGRSGPT Where KSGROUP_CD='" & Replace(mKSGROUP_CD, "'", "''") & "' " & _
                            "And SAGYO_CD=" & mSAGYO_CD

                rs = New ADODB.Recordset
                rs.Open(wSql, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                If rs.Fields("CNTI").Value = 0 Then
                    Sansho_NoEda = sanshoFlexError.errorNoData
                    ' No Finally is used, so each early exit closes the recordset, and any
                    ' connection it opened, by itself.
                    rs.Close()
                    rs = Nothing
                    If fConnect Then
                        Call Db_Access.Dbo_Close()
                    End If
                    Exit Function
                ElseIf rs.Fields("CNTI").Value > 1 Then
                    Sansho_NoEda = sanshoFlexError.errorSomeData
                    rs.Close()
                    rs = Nothing
                    If fConnect Then
                        Call Db_Access.Dbo_Close()
                    End If
                    Exit Function
                End If

                rs.Close()
                rs = Nothing

                ' Same filter without the count; with exactly one row counted above, this reads
                ' that row.
                wSql = "Select * From MSTKSGRSGPT Where KSGROUP_CD='" & Replace(mKSGROUP_CD, "'", "''") & "' " & _
                            "And SAGYO_CD=" & mSAGYO_CD

                rs = New ADODB.Recordset
                rs.Open(wSql, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                ' Still checked because the row may be gone between the count and this query, in
                ' which case errorNoData is returned.
                If rs.EOF Then
                    Sansho_NoEda = sanshoFlexError.errorNoData
                Else
                    ' mSAGYO_EDA is overwritten with the stored branch, so later Toroku, Sakujo or
                    ' Sansho calls on this object target that exact row.
                    mSAGYO_EDA = rs.Fields(nSAGYO_EDA).Value
                    mSAGYO_PT_T = rs.Fields(nSAGYO_PT_T).Value
                    mSAGYO_PT_I = rs.Fields(nSAGYO_PT_I).Value
                    mKINGAKU = rs.Fields(nKINGAKU).Value
                    mKS_SB = rs.Fields(nKS_SB).Value

                    If mKS_SB = KS_SB_DEL Then
                        Sansho_NoEda = sanshoFlexError.errorDelData
                    End If
                End If

                rs.Close()
                rs = Nothing

                If fConnect Then
                    Call Db_Access.Dbo_Close()
                End If

            Catch ex As Exception
                Call dialogCommon.errorCatchDialog(ex, "")
                If fConnect Then
                    Call Db_Access.Dbo_Close()
                End If
                Sansho_NoEda = sanshoFlexError.errorOther
            End Try
        End Function
    End Class

    Partial Public Class mstSETSAGYO_Access
        ''' <summary>
        ''' Header key; it also links each MSTSETSAGYOI item row to this header.
        ''' </summary>
        Public mSETSAGYO_CD As Short
        Public mSETSAGYO_NM As String
        Public mKINGAKU As Integer
        Public mKS_SB As Byte
        Private mKS_YMD As Integer
        ''' <summary>
        ''' Number of entries in mSETSAGYO_ITEM that Toroku writes; entries at this index and beyond
        ''' are ignored.
        ''' </summary>
        Public mSETSAGYO_ITEM_CNT As Byte
        Public mSETSAGYO_ITEM() As T_mstSETSAGYOi

        Private Const nSETSAGYO_CD As String = "SETSAGYO_CD"
        Private Const nSETSAGYO_NM As String = "SETSAGYO_NM"
        Private Const nKINGAKU As String = "KINGAKU"
        Private Const nKS_SB As String = "KS_SB"
        Private Const nKS_YMD As String = "KS_YMD"
        Private Const nTUBAN As String = "TUBAN"
        Private Const nSAGYO_CD As String = "SAGYO_CD"
        Private Const nSAGYO_EDA As String = "SAGYO_EDA"

        ''' <summary>
        ''' Upper limit for item entries, published for callers; Toroku does not read it.
        ''' </summary>
        Public Const MAX_SETSAGYO_ITEM As Byte = 30

        Public Sub New()
            mSETSAGYO_CD = 0
            mSETSAGYO_NM = ""
            mKINGAKU = 0
            mKS_SB = 0
            mKS_YMD = CInt(Format(Now, "yyyyMMdd"))
            mSETSAGYO_ITEM_CNT = 0
            ' One empty slot with a count of 0, so a fresh object saves a header and no items.
            ' Callers must ReDim the array before raising the count.
            ReDim mSETSAGYO_ITEM(0)
        End Sub

        '
        '   機能：登録処理
        '   返値：True:登録・更新ＯＫ　False:失敗
        '
        Public Function Toroku(ByVal torokuFlg As trkFlg) As Boolean
            Dim fConnect As Boolean = False
            Dim P1 As Integer
            Dim rs As ADODB.Recordset
            Dim rs_sub As ADODB.Recordset
            Dim wSql As String

            Try
                Toroku = True

                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        Return False
                    End If
                    fConnect = True
                End If

                ' The header is keyed by SETSAGYO_CD alone.
                wSql = "Select * From MSTSETSAGYOH " & _
                        "Where SETSAGYO_CD=" & mSETSAGYO_CD

                rs = New ADODB.Recordset
                rs.Open(wSql, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                If rs.EOF Then
                    ' Same insert, update and deleted-row rules as the work-row Toroku, applied
                    ' here to the header.
                    If torokuFlg = trkFlg.torokuInsert Or torokuFlg = trkFlg.torokuAuto Then
                        rs.AddNew()
                        rs.Fields(nSETSAGYO_CD).Value = mSETSAGYO_CD
                        rs.Fields(nSETSAGYO_NM).Value = mSETSAGYO_NM
                        rs.Fields(nKINGAKU).Value = mKINGAKU
                        rs.Fields(nKS_SB).Value = mKS_SB
                        rs.Fields(nKS_YMD).Value = mKS_YMD
                        rs.Update()
                    Else
                        Toroku = False
                    End If
                Else
                    If torokuFlg = trkFlg.torokuUpdate Or torokuFlg = trkFlg.torokuAuto Then
                        If rs.Fields(nKS_SB).Value = KS_SB_DEL Then
                            Toroku = False
                        Else
                            rs.Fields(nSETSAGYO_NM).Value = mSETSAGYO_NM
                            rs.Fields(nKINGAKU).Value = mKINGAKU
                            rs.Fields(nKS_SB).Value = mKS_SB
                            rs.Fields(nKS_YMD).Value = mKS_YMD
                            rs.Update()
                        End If
                    Else
                        Toroku = False
                    End If
                End If

                rs.Close()
                rs = Nothing

                ' A refused header writes no item rows.
                If Toroku = False Then
                    If fConnect Then
                        Call Db_Access.Dbo_Close()
                    End If
                    Exit Function
                End If

                'サブ部の行数分ループ
                For P1 = 0 To mSETSAGYO_ITEM_CNT - 1

                    ' Each item is keyed by SETSAGYO_CD and its TUBAN. With mSETSAGYO_ITEM_CNT = 0
                    ' the loop bound is -1, so no item is touched.
                    wSql = "Select * From MSTSETSAGYOI " & _
                            "Where SETSAGYO_CD=" & mSETSAGYO_CD & " " & _
                            "And TUBAN=" & mSETSAGYO_ITEM(P1).mTUBAN

                    rs_sub = New ADODB.Recordset
                    rs_sub.Open(wSql, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                    ' The same torokuFlg rule applies to each item, so with torokuAuto one call
                    ' can add new TUBAN rows and update existing ones.
                    If rs_sub.EOF Then
                        If torokuFlg = trkFlg.torokuInsert Or torokuFlg = trkFlg.torokuAuto Then
                            rs_sub.AddNew()
                            rs_sub.Fields(nSETSAGYO_CD).Value = mSETSAGYO_CD
                            rs_sub.Fields(nTUBAN).Value = mSETSAGYO_ITEM(P1).mTUBAN
                            rs_sub.Fields(nSAGYO_CD).Value = mSETSAGYO_ITEM(P1).mSAGYO_CD
                            rs_sub.Fields(nSAGYO_EDA).Value = mSETSAGYO_ITEM(P1).mSAGYO_EDA
                            rs_sub.Update()
                        Else
                            ' A refused item sets the result to False, but the loop goes on, and
                            ' the header and any items already written stay saved.
                            Toroku = False
                        End If
                    Else
                        If torokuFlg = trkFlg.torokuUpdate Or torokuFlg = trkFlg.torokuAuto Then
                            ' Item updates do not look at KS_SB, and item rows whose TUBAN is not
                            ' in the array are neither changed nor removed.
                            rs_sub.Fields(nSAGYO_CD).Value = mSETSAGYO_ITEM(P1).mSAGYO_CD
                            rs_sub.Fields(nSAGYO_EDA).Value = mSETSAGYO_ITEM(P1).mSAGYO_EDA
                            rs_sub.Update()
                        Else
                            Toroku = False
                        End If
                    End If

                    rs_sub.Close()
                    rs_sub = Nothing
                Next

                If fConnect Then
                    Call Db_Access.Dbo_Close()
                End If

            Catch ex As Exception
                ' An exception ends the loop at the failing item; rows saved before it remain.
                Call dialogCommon.errorCatchDialog(ex, "")
                If fConnect Then
                    Call Db_Access.Dbo_Close()
                End If
                Toroku = False
            End Try
        End Function

    End Class
End Class
