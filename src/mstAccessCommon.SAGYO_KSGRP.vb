' Reads and writes two master tables through ADO recordsets on a shared connection held by
' Db_Access. The first is a work header in MSTSAGYOH with item rows in MSTSAGYOI, keyed by code
' and branch number. The second is a group record in MSTKSGRP, keyed by group code and branch.
' Callers fill the public fields, then call a save, delete or lookup method, and the lookups write
' the loaded values back into the same fields, so object state carries data both ways. Every
' method opens the connection only if none is open and closes it only in that case, so calls can
' run inside a caller's open connection. Header deletion is logical, through the KS_SB flag, and
' the header and group saves refuse rows already flagged that way.
Option Explicit On 

Imports ADODB

Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing


Partial Public Class mstAccessCommon

    '20101213 MSTSAGYO,MSTMEMO,MSTBUHIN読込時に。係をつかわんといてまわる。
    Partial Public Class mstSAGYO_Access
        '施工内容ヘッダークラス

        '表示用

        Public Structure T_mstSAGYOi
            ''' <summary>
            ''' Item line number; written into the TUBAN column and used with the header key to find
            ''' exactly one item row.
            ''' </summary>
            Public mTUBAN As Byte
            ''' <summary>
            ''' Part code stored in BUHIN_CD for that item line; it is the only item column an
            ''' update changes.
            ''' </summary>
            Public mBUHIN_CD As Short

        End Structure

        ''' <summary>
        ''' Column names of MSTSAGYOH, shared by the SQL text and the recordset field lookups so
        ''' both use the same spelling.
        ''' </summary>
        Private Const nSAGYO_CD As String = "SAGYO_CD"
        Private Const nSAGYO_EDA As String = "SAGYO_EDA"
        Private Const nSAGYO_NM1 As String = "SAGYO_NM1"
        Private Const nSAGYO_NM2 As String = "SAGYO_NM2"
        Private Const nSAGYO_NM3 As String = "SAGYO_NM3"
        Private Const nSAGYO_NM4 As String = "SAGYO_NM4"
        Private Const nSAGYO_NM5 As String = "SAGYO_NM5"
        Private Const nSAGYO_NM6 As String = "SAGYO_NM6"
        Private Const nSAGYO_NM7 As String = "SAGYO_NM7"
        Private Const nUNIT As String = "UNIT"
        Private Const nKS_SB As String = "KS_SB"
        Private Const nKS_YMD As String = "KS_YMD"

        '項目
        Private Const nTUBAN As String = "TUBAN"
        ''' <summary>
        ''' Item table columns; item rows also carry SAGYO_CD and SAGYO_EDA from the constants
        ''' above, which link them to their header.
        ''' </summary>
        Private Const nBUHIN_CD As String = "BUHIN_CD"


        '登録
        Public Function Toroku(ByVal torokuFlg As trkFlg) As Boolean
            ' True only when this call opened the connection itself; the Finally block checks it
            ' so a connection opened by a caller is left open.
            Dim DBconect As Boolean = False
            Dim rs As ADODB.Recordset
            Dim rs_I As ADODB.Recordset
            Dim strSQL As String
            Dim i As Integer


            Toroku = True

            Try
                ' A connection that is already open is reused; if connecting fails, the method
                ' returns False before touching any table.
                If Db_Access.Cn Is Nothing Then
                    If Db_Access.Dbo_Connect() = False Then

                        Toroku = False
                        Exit Function
                    End If
                    DBconect = True
                End If

                '施工内容ヘッダーテーブル
                strSQL = "Select * From MSTSAGYOH" _
                            & " Where " _
                            & nSAGYO_CD & "=" & mSAGYO_CD _
                            & " And " _
                            & nSAGYO_EDA & "=" & mSAGYO_EDA

                ' Opened dynamic with optimistic locking so the same recordset can take AddNew or
                ' in-place edits followed by Update. The key values are numbers concatenated into
                ' the SQL without quotes.
                rs = New ADODB.Recordset
                rs.Open(strSQL, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                ' No header row for this key: with Insert or Auto a new row is built from every
                ' field, and with Update the method reports False.
                If rs.EOF Then
                    If torokuFlg = trkFlg.torokuInsert Or torokuFlg = trkFlg.torokuAuto Then
                        'データ無し、登録処理をする

                        rs.AddNew()
                        rs.Fields(nSAGYO_CD).Value = mSAGYO_CD
                        rs.Fields(nSAGYO_EDA).Value = mSAGYO_EDA
                        rs.Fields(nSAGYO_NM1).Value = mSAGYO_NM1
                        rs.Fields(nSAGYO_NM2).Value = mSAGYO_NM2
                        rs.Fields(nSAGYO_NM3).Value = mSAGYO_NM3
                        rs.Fields(nSAGYO_NM4).Value = mSAGYO_NM4
                        rs.Fields(nSAGYO_NM5).Value = mSAGYO_NM5
                        rs.Fields(nSAGYO_NM6).Value = mSAGYO_NM6
                        rs.Fields(nSAGYO_NM7).Value = mSAGYO_NM7
                        rs.Fields(nUNIT).Value = mUNIT
                        rs.Fields(nKS_SB).Value = mKS_SB
                        rs.Fields(nKS_YMD).Value = mKS_YMD

                        rs.Update()


                    Else
                        'UPDATEでデータなし
                        Toroku = False
                    End If

                Else
                    '既にデータがあり　登録処理
                    If torokuFlg = trkFlg.torokuUpdate Or torokuFlg = trkFlg.torokuAuto Then
                        ' A header flagged as deleted is not revived by saving; the method returns
                        ' False and leaves the row as it is.
                        If rs.Fields(nKS_SB).Value = KS_SB_DEL Then
                            Toroku = False
                        Else


                            ' Key columns are left alone; only the names, unit, flag and date are
                            ' overwritten.
                            rs.Fields(nSAGYO_NM1).Value = mSAGYO_NM1
                            rs.Fields(nSAGYO_NM2).Value = mSAGYO_NM2
                            rs.Fields(nSAGYO_NM3).Value = mSAGYO_NM3
                            rs.Fields(nSAGYO_NM4).Value = mSAGYO_NM4
                            rs.Fields(nSAGYO_NM5).Value = mSAGYO_NM5
                            rs.Fields(nSAGYO_NM6).Value = mSAGYO_NM6
                            rs.Fields(nSAGYO_NM7).Value = mSAGYO_NM7
                            rs.Fields(nUNIT).Value = mUNIT
                            rs.Fields(nKS_SB).Value = mKS_SB
                            rs.Fields(nKS_YMD).Value = mKS_YMD

                            rs.Update()

                        End If
                    Else
                        'INSERTでデータあり
                        Toroku = False
                    End If
                End If

                ' Setting False above does not end the method; the item loop below still runs
                ' whatever happened to the header.
                rs.Close()
                rs = Nothing

                '施工内容項目テーブル
                For i = 0 To mSAGYO_ITEM_CNT - 1

                    ' One lookup per entry of mSAGYO_ITEM, from index 0 to mSAGYO_ITEM_CNT - 1;
                    ' with a count of 0 the loop body never runs.
                    strSQL = "Select * From MSTSAGYOI" _
                                & " Where " _
                                & nSAGYO_CD & "=" & mSAGYO_CD _
                                & " And " _
                                & nSAGYO_EDA & "=" & mSAGYO_EDA _
                                & " And " _
                                & nTUBAN & "=" & mSAGYO_ITEM(i).mTUBAN

                    rs_I = New ADODB.Recordset
                    rs_I.Open(strSQL, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

                    ' Each item follows the same Insert/Update/Auto rule as the header, but no
                    ' deleted flag is read here, so items are written even when the header is
                    ' flagged deleted.
                    If rs_I.EOF Then
                        If torokuFlg = trkFlg.torokuInsert Or torokuFlg = trkFlg.torokuAuto Then
                            'データ無し、登録処理をする

                            rs_I.AddNew()
                            rs_I.Fields(nSAGYO_CD).Value = mSAGYO_CD
                            rs_I.Fields(nSAGYO_EDA).Value = mSAGYO_EDA
                            rs_I.Fields(nTUBAN).Value = mSAGYO_ITEM(i).mTUBAN
                            rs_I.Fields(nBUHIN_CD).Value = mSAGYO_ITEM(i).mBUHIN_CD

                            rs_I.Update()

                        Else
                            'UPDATEでデータなし
                            Toroku = False
                        End If

                    Else
                        '既にデータがあり　登録処理
                        If torokuFlg = trkFlg.torokuUpdate Or torokuFlg = trkFlg.torokuAuto Then
                            'ヘッダーは削除されてないが、item側で削除されていることあり
                            '採用としてみた・・・。

                            rs_I.Fields(nBUHIN_CD).Value = mSAGYO_ITEM(i).mBUHIN_CD

                            ' An existing item row only gets its part code replaced. Rows in the
                            ' table whose TUBAN is not in mSAGYO_ITEM are left untouched, so
                            ' removing items is done through Sakujo_Item.
                            rs_I.Update()

                        Else
                            'INSERTでデータあり
                            Toroku = False
                        End If
                    End If

                    rs_I.Close()
                    rs_I = Nothing
                Next

            Catch ex As Exception
                ' Any ADO or conversion error is shown to the user and turned into False; rows
                ' already written by earlier Update calls are not undone here.
                errorCatchDialog(ex, "")
                Toroku = False
            Finally
                ' Finally runs on every exit from the Try block, so a connection this call opened
                ' is closed whichever branch ran.
                If DBconect = True Then
                    Db_Access.Dbo_Close()
                End If
            End Try

        End Function


        ''' <summary>
        ''' Marks the header for mSAGYO_CD and mSAGYO_EDA as deleted instead of removing it, and
        ''' item rows are not touched. Returns False when no such header exists or an error occurs.
        ''' </summary>
        Public Function Sakujo() As Boolean

            Dim DBconect As Boolean = False
            Dim rs As ADODB.Recordset

            Dim strSQL As String

            Try
                Sakujo = True

                If Db_Access.Cn Is Nothing Then
                    If Db_Access.Dbo_Connect() = False Then

                        Sakujo = False
                        Exit Function
                    End If
                    DBconect = True
                End If

                strSQL = "Select * From MSTSAGYOH" _
                            & " Where " _
                            & nSAGYO_CD & "=" & mSAGYO_CD _
                            & " And " _
                            & nSAGYO_EDA & "=" & mSAGYO_EDA

                rs = New ADODB.Recordset
                rs.Open(strSQL, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

                ' A missing row is only reported through the return value; no row is created.
                If rs.EOF = True Then
                    'データが無ければ
                    Sakujo = False
                Else
                    'あれば無視。削除フラグを立てる。
                    rs.Fields(nKS_SB).Value = KS_SB_DEL
                    ' The deletion date is whatever mKS_YMD holds when the call is made.
                    rs.Fields(nKS_YMD).Value = mKS_YMD
                    rs.Update()
                End If

                rs.Close()
                rs = Nothing

                ' Cleanup is repeated in the Catch block instead of a Finally, so both exit paths
                ' close a connection this call opened.
                If DBconect = True Then
                    Db_Access.Dbo_Close()
                End If

            Catch ex As Exception

                errorCatchDialog(ex, "")
                If DBconect = True Then
                    Db_Access.Dbo_Close()
                End If
                Sakujo = False
            End Try

        End Function

        '参照
        Public Function Sansho() As sanshoError
            Dim DBconect As Boolean = False
            Dim rs As ADODB.Recordset
            Dim rs_I As ADODB.Recordset
            Dim strSQL As String
            Dim i As Integer

            Sansho = sanshoError.errorNothing

            Try

                ' A negative code is rejected with errorKey before any connection is made.
                If mSAGYO_CD < 0 Then
                    Sansho = sanshoError.errorKey
                    Exit Function
                End If

                If Db_Access.Cn Is Nothing Then
                    If Db_Access.Dbo_Connect() = False Then

                        Sansho = sanshoError.errorOther
                        Exit Function
                    End If
                    DBconect = True
                End If

                strSQL = "Select * From MSTSAGYOH" _
                            & " Where " _
                            & nSAGYO_CD & "=" & mSAGYO_CD _
                            & " And " _
                            & nSAGYO_EDA & "=" & mSAGYO_EDA

                rs = New ADODB.Recordset
                rs.Open(strSQL, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

                ' No header: the fields keep their previous values and the items are not read.
                If rs.EOF = True Then
                    'データが無ければ
                    Sansho = sanshoError.errorNoData
                Else
                    ' Values are assigned straight from the fields; KS_YMD is not read back, so
                    ' mKS_YMD keeps its own value.
                    mSAGYO_NM1 = rs.Fields(nSAGYO_NM1).Value
                    mSAGYO_NM2 = rs.Fields(nSAGYO_NM2).Value
                    mSAGYO_NM3 = rs.Fields(nSAGYO_NM3).Value
                    mSAGYO_NM4 = rs.Fields(nSAGYO_NM4).Value
                    mSAGYO_NM5 = rs.Fields(nSAGYO_NM5).Value
                    mSAGYO_NM6 = rs.Fields(nSAGYO_NM6).Value
                    mSAGYO_NM7 = rs.Fields(nSAGYO_NM7).Value
                    mUNIT = rs.Fields(nUNIT).Value
                    mKS_SB = rs.Fields(nKS_SB).Value

                    ' A deleted header is still loaded along with its items, and only the return
                    ' code marks it. For example, a flagged header with three item rows returns
                    ' errorDelData with all three items filled in.
                    If mKS_SB = KS_SB_DEL Then

                        Sansho = sanshoError.errorDelData
                    End If


                    '項目数
                    strSQL = "Select Count(*) As CNTI From MSTSAGYOI" _
                                & " Where " _
                                & nSAGYO_CD & "=" & mSAGYO_CD _
                                & " And " _
                                & nSAGYO_EDA & "=" & mSAGYO_EDA


                    rs_I = New ADODB.Recordset
                    rs_I.Open(strSQL, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                    ' The count sizes the array before the rows are read; the count query and the
                    ' row query use the same filter.
                    mSAGYO_ITEM_CNT = rs_I.Fields("CNTI").Value

                    rs_I.Close()
                    rs_I = Nothing

                    ' ReDim to count - 1 gives indices 0 to count - 1; a count of 0 yields ReDim
                    ' (-1), an empty array, and the fill loop is skipped.
                    ReDim mSAGYO_ITEM(mSAGYO_ITEM_CNT - 1)

                    ' There is no ORDER BY, so items land in the array in whatever order the
                    ' recordset returns them.
                    strSQL = "Select * From MSTSAGYOI" _
                    & " Where " _
                    & nSAGYO_CD & "=" & mSAGYO_CD _
                    & " And " _
                    & nSAGYO_EDA & "=" & mSAGYO_EDA

                    rs_I = New ADODB.Recordset
                    rs_I.Open(strSQL, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

                    For i = 0 To mSAGYO_ITEM_CNT - 1
                        ' Fewer rows than counted sets errorOther, overwriting any earlier code
                        ' such as errorDelData.
                        If rs_I.EOF Then
                            Sansho = sanshoError.errorOther
                        Else

                            mSAGYO_ITEM(i).mTUBAN = rs_I.Fields(nTUBAN).Value
                            mSAGYO_ITEM(i).mBUHIN_CD = rs_I.Fields(nBUHIN_CD).Value
                        End If
                        rs_I.MoveNext()
                    Next

                    rs_I.Close()
                    rs_I = Nothing


                End If

                rs.Close()
                rs = Nothing

                If DBconect = True Then
                    Db_Access.Dbo_Close()
                End If

            Catch ex As Exception

                errorCatchDialog(ex, "")
                If DBconect = True Then
                    Db_Access.Dbo_Close()
                End If
                Sansho = sanshoError.errorOther
            End Try

        End Function

        ''' <summary>
        ''' Return codes of Sansho_NoEda; errorSomeData is used when a code matches more than one
        ''' branch number.
        ''' </summary>
        Public Enum sanshoFlexError As Byte
            errorNothing = 0
            errorKey = 1
            errorNoData = 2
            errorDelData = 3
            errorSomeData = 4
            errorOther = 99
        End Enum

        ''' <summary>
        ''' Looks up a header by mSAGYO_CD alone. When exactly one branch exists, it fills
        ''' mSAGYO_EDA and the other fields from that row, then loads the items the way Sansho does.
        ''' </summary>
        Public Function Sansho_NoEda() As sanshoFlexError
            Dim DBconect As Boolean = False
            Dim rs As ADODB.Recordset
            Dim rs_I As ADODB.Recordset
            Dim strSQL As String
            Dim i As Integer

            Sansho_NoEda = sanshoFlexError.errorNothing

            Try

                If mSAGYO_CD < 0 Then
                    Sansho_NoEda = sanshoFlexError.errorKey
                    Exit Function
                End If

                If Db_Access.Cn Is Nothing Then
                    If Db_Access.Dbo_Connect() = False Then

                        Sansho_NoEda = sanshoFlexError.errorOther
                        Exit Function
                    End If
                    DBconect = True
                End If

                '安全のために、何件データがあるか確認。
                strSQL = "Select Count(*) As CNTI From MSTSAGYOH" _
                          & " Where " _
                          & nSAGYO_CD & "=" & mSAGYO_CD
                ' The count comes first so that a code with several branch numbers is rejected
                ' instead of loading whichever row comes first. Example: rows with branches 1 and
                ' 2 give a count of 2 and errorSomeData.
                rs = New ADODB.Recordset
                rs.Open(strSQL, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                ' The zero and many cases close the recordset and connection themselves before
                ' leaving, since there is no Finally.
                If rs.Fields("CNTI").Value = 0 Then
                    'データが無ければ
                    Sansho_NoEda = sanshoFlexError.errorNoData
                    '後始末
                    rs.Close()
                    rs = Nothing
                    If DBconect = True Then
                        Db_Access.Dbo_Close()
                    End If
                    Exit Function
                ElseIf rs.Fields("CNTI").Value > 1 Then
                    'コードに枝番が複数ある=>エラー
                    Sansho_NoEda = sanshoFlexError.errorSomeData
                    '後始末
                    rs.Close()
                    rs = Nothing
                    If DBconect = True Then
                        Db_Access.Dbo_Close()
                    End If
                    Exit Function
                Else
                    '一件
                End If
                '後始末
                rs.Close()
                rs = Nothing

                ' With the count known to be 1, this query returns that single header row.
                strSQL = "Select * From MSTSAGYOH" _
                            & " Where " _
                            & nSAGYO_CD & "=" & mSAGYO_CD
                rs = New ADODB.Recordset
                rs.Open(strSQL, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

                If rs.EOF = True Then
                    'データが無ければ
                    Sansho_NoEda = sanshoFlexError.errorNoData
                Else
                    ' The branch number is read back from the row because the item row query below
                    ' filters on it.
                    mSAGYO_EDA = rs.Fields(nSAGYO_EDA).Value
                    mSAGYO_NM1 = rs.Fields(nSAGYO_NM1).Value
                    mSAGYO_NM2 = rs.Fields(nSAGYO_NM2).Value
                    mSAGYO_NM3 = rs.Fields(nSAGYO_NM3).Value
                    mSAGYO_NM4 = rs.Fields(nSAGYO_NM4).Value
                    mSAGYO_NM5 = rs.Fields(nSAGYO_NM5).Value
                    mSAGYO_NM6 = rs.Fields(nSAGYO_NM6).Value
                    mSAGYO_NM7 = rs.Fields(nSAGYO_NM7).Value
                    mUNIT = rs.Fields(nUNIT).Value
                    mKS_SB = rs.Fields(nKS_SB).Value

                    If mKS_SB = KS_SB_DEL Then

                        Sansho_NoEda = sanshoFlexError.errorDelData
                    End If


                    '項目数
                    strSQL = "Select Count(*) As CNTI From MSTSAGYOI" _
                                & " Where " _
                                & nSAGYO_CD & "=" & mSAGYO_CD


                    ' This count filters on SAGYO_CD only, while the row query below also filters
                    ' on the branch just read into mSAGYO_EDA.
                    rs_I = New ADODB.Recordset
                    rs_I.Open(strSQL, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                    mSAGYO_ITEM_CNT = rs_I.Fields("CNTI").Value

                    rs_I.Close()
                    rs_I = Nothing

                    ReDim mSAGYO_ITEM(mSAGYO_ITEM_CNT - 1)

                    strSQL = "Select * From MSTSAGYOI" _
                    & " Where " _
                    & nSAGYO_CD & "=" & mSAGYO_CD _
                    & " And " _
                    & nSAGYO_EDA & "=" & mSAGYO_EDA

                    rs_I = New ADODB.Recordset
                    rs_I.Open(strSQL, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

                    ' Same fill loop as Sansho: missing rows set errorOther, and any ADO error
                    ' goes to the Catch block, which also returns errorOther.
                    For i = 0 To mSAGYO_ITEM_CNT - 1
                        If rs_I.EOF Then
                            Sansho_NoEda = sanshoFlexError.errorOther
                        Else

                            mSAGYO_ITEM(i).mTUBAN = rs_I.Fields(nTUBAN).Value
                            mSAGYO_ITEM(i).mBUHIN_CD = rs_I.Fields(nBUHIN_CD).Value
                        End If
                        rs_I.MoveNext()
                    Next

                    rs_I.Close()
                    rs_I = Nothing


                End If

                rs.Close()
                rs = Nothing

                If DBconect = True Then
                    Db_Access.Dbo_Close()
                End If

            Catch ex As Exception

                errorCatchDialog(ex, "")
                If DBconect = True Then
                    Db_Access.Dbo_Close()
                End If
                Sansho_NoEda = sanshoFlexError.errorOther
                Exit Function
            End Try

        End Function


        ''' <summary>
        ''' Physically deletes, for the current code and branch, each item row whose TUBAN appears
        ''' in the first mSAGYO_ITEM_CNT entries of mSAGYO_ITEM; the header is not changed.
        ''' </summary>
        Public Function Sakujo_Item() As Boolean
            Dim DBconect As Boolean = False
            Dim rs As ADODB.Recordset
            Dim strSQL As String
            Dim i As Short


            Sakujo_Item = True

            Try
                If Db_Access.Cn Is Nothing Then
                    If Db_Access.Dbo_Connect() = False Then

                        Sakujo_Item = False
                        Exit Function
                    End If
                    DBconect = True
                End If

                '同じItem分計算する。
                For i = 0 To mSAGYO_ITEM_CNT - 1
                    ' Numbers are turned into text with ToString and concatenated without quotes,
                    ' giving the same filter as in Toroku.
                    strSQL = "Select * From MSTSAGYOI" _
                                    & " Where " _
                                    & nSAGYO_CD & "=" & mSAGYO_CD.ToString _
                                    & " And " _
                                    & nSAGYO_EDA & "=" & mSAGYO_EDA.ToString _
                                    & " And " _
                                    & nTUBAN & "=" & mSAGYO_ITEM(i).mTUBAN.ToString

                    rs = New ADODB.Recordset
                    rs.Open(strSQL, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

                    ' A missing row sets False but the loop carries on, so one absent TUBAN does
                    ' not stop the other items from being deleted.
                    If rs.EOF = True Then
                        'データが無ければ
                        Sakujo_Item = False
                    Else
                        ' Delete removes the current row, and Update then sends the change through
                        ' the optimistic-lock recordset.
                        rs.Delete()
                        rs.Update()
                    End If

                    rs.Close()
                    rs = Nothing
                Next

            Catch ex As Exception

                errorCatchDialog(ex, "")
                Sakujo_Item = False

            Finally
                If DBconect = True Then
                    Db_Access.Dbo_Close()
                End If

            End Try
        End Function

    End Class

    'KSMSTグループ
    Partial Public Class mstKSGRP_Access

        ''' <summary>
        ''' Group key; because it is text it is quoted in the SQL, unlike the numeric keys of the
        ''' work tables.
        ''' </summary>
        Public mKSGROUP_CD As String = ""
        Public mKSGROUP_EDA As Short = 0

        Public mMAKER_CD As Short = 0
        Public mSHAMEI_CD As Short = 0
        Public mKATASHIKI As String = ""
        Public mGENDOKI As String = ""
        Public mBIKO As String = ""
        Public mKS_SB As Byte = 0
        ''' <summary>
        ''' Date stamp as an 8-digit yyyyMMdd integer, taken once when the object is created. It is
        ''' private, so callers cannot set it, and a long-lived object keeps writing its creation
        ''' date.
        ''' </summary>
        Private mKS_YMD As Integer = CInt(Format(Now, "yyyyMMdd"))

        Private Const nKSGROUP_CD As String = "KSGROUP_CD"
        Private Const nKSGROUP_EDA As String = "KSGROUP_EDA"
        Private Const nMAKER_CD As String = "MAKER_CD"
        Private Const nSHAMEI_CD As String = "SHAMEI_CD"
        Private Const nKATASHIKI As String = "KATASHIKI"
        Private Const nGENDOKI As String = "GENDOKI"
        Private Const nBIKO As String = "BIKO"
        Private Const nKS_SB As String = "KS_SB"
        Private Const nKS_YMD As String = "KS_YMD"

        '登録
        Public Function Toroku(ByVal torokuFlg As trkFlg) As Boolean
            Dim DBconect As Boolean = False
            Dim rs As ADODB.Recordset
            Dim strSQL As String

            Toroku = True

            Try

                If Db_Access.Cn Is Nothing Then
                    If Db_Access.Dbo_Connect() = False Then

                        Toroku = False
                        Exit Function
                    End If
                    DBconect = True
                End If

                ' Single quotes in the group code are doubled before quoting, so a code such as
                ' A'B is sent as 'A''B' and matches the stored text.
                strSQL = "Select * From MSTKSGRP" _
                            & " Where " _
                            & nKSGROUP_CD & "='" & Replace(mKSGROUP_CD, "'", "''") & "'" _
                            & " And " _
                            & nKSGROUP_EDA & "=" & mKSGROUP_EDA
                rs = New ADODB.Recordset
                rs.Open(strSQL, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

                ' Same rule as the work header: Insert or Auto adds a missing row, and Update on a
                ' missing row returns False.
                If rs.EOF Then
                    If torokuFlg = trkFlg.torokuInsert Or torokuFlg = trkFlg.torokuAuto Then
                        'データ無し、登録処理をする

                        rs.AddNew()
                        rs.Fields(nKSGROUP_CD).Value = mKSGROUP_CD
                        rs.Fields(nKSGROUP_EDA).Value = mKSGROUP_EDA
                        rs.Fields(nMAKER_CD).Value = mMAKER_CD
                        rs.Fields(nSHAMEI_CD).Value = mSHAMEI_CD
                        rs.Fields(nKATASHIKI).Value = mKATASHIKI
                        rs.Fields(nGENDOKI).Value = mGENDOKI
                        rs.Fields(nBIKO).Value = mBIKO
                        rs.Fields(nKS_SB).Value = mKS_SB
                        rs.Fields(nKS_YMD).Value = mKS_YMD

                        rs.Update()

                    Else
                        'UPDATEでデータなし
                        Toroku = False
                    End If
                Else
                    '既にデータがあり　登録処理
                    If torokuFlg = trkFlg.torokuUpdate Or torokuFlg = trkFlg.torokuAuto Then

                        ' A group flagged with KS_SB_DEL cannot be saved over; False is returned
                        ' and the row is unchanged.
                        If rs.Fields(nKS_SB).Value = KS_SB_DEL Then
                            Toroku = False
                        Else
                            ' Only non-key columns are updated; KSGROUP_CD and KSGROUP_EDA stay as
                            ' found.
                            rs.Fields(nMAKER_CD).Value = mMAKER_CD
                            rs.Fields(nSHAMEI_CD).Value = mSHAMEI_CD
                            rs.Fields(nKATASHIKI).Value = mKATASHIKI
                            rs.Fields(nGENDOKI).Value = mGENDOKI
                            rs.Fields(nBIKO).Value = mBIKO
                            rs.Fields(nKS_SB).Value = mKS_SB
                            rs.Fields(nKS_YMD).Value = mKS_YMD

                            rs.Update()

                        End If

                    Else
                        'INSERTでデータあり
                        Toroku = False
                    End If
                End If

                ' The normal path and the error path each close the connection, but only when this
                ' call opened it.
                rs.Close()
                rs = Nothing

                If DBconect = True Then
                    Db_Access.Dbo_Close()
                End If

            Catch ex As Exception

                errorCatchDialog(ex, "")
                If DBconect = True Then
                    Db_Access.Dbo_Close()
                End If
                Toroku = False
            End Try
        End Function

    End Class


End Class
