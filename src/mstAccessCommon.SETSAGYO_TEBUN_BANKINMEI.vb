' Provides row-level reads and writes for the MSTSETSAGYOH/MSTSETSAGYOI, MSTTEBUN and MSTBANKINMEI
' tables through ADODB recordsets on the shared connection Db_Access.Cn. Each method opens a
' connection only when Db_Access.Cn is Nothing, records that in dboFlg, and closes only a
' connection it opened itself, so a caller that already holds a connection keeps it. The key is
' taken from the instance's public fields, and lookups copy the columns back into those same
' fields, so callers set the key field, call the method, then read the fields. Deletion of a
' header row sets KS_SB to KS_SB_DEL and stamps KS_YMD instead of removing the row; only
' Sakujo_Item removes rows, from MSTSETSAGYOI. mstTEBUN_All reads every MSTTEBUN row not marked
' deleted once, in its constructor, into an array for lookup by index or code. Exceptions go to
' errorCatchDialog and are reported as False or sanshoError.errorOther.
Partial Public Class mstAccessCommon

    ''' <summary>
    ''' 設定作業マスター操作クラス
    ''' </summary>
    Partial Public Class mstSETSAGYO_Access

        ''' <summary>
        ''' One MSTSETSAGYOI item row as the TUBAN, SAGYO_CD and SAGYO_EDA columns. Sansho fills
        ''' these fields from the recordset and Sakujo_Item reads mTUBAN to find the row to delete.
        ''' The Byte and Short types narrow the column values when they are assigned.
        ''' </summary>
        Public Structure T_mstSETSAGYOi
            Dim mTUBAN As Byte
            Dim mSAGYO_CD As Short
            Dim mSAGYO_EDA As Byte
        End Structure

        ''' <summary>
        ''' Marks the MSTSETSAGYOH row whose SETSAGYO_CD equals mSETSAGYO_CD as deleted. Returns
        ''' False when no row matches or an exception occurs, and True otherwise. Item rows are left
        ''' alone; Sakujo_Item removes them.
        ''' </summary>
        Public Function Sakujo() As Boolean
            Dim dboFlg As Boolean = False
            Try
                ' The result is set to True up front, so every path that does not set False
                ' reports success.
                Sakujo = True
                ' Connects only when no shared connection exists. dboFlg records that this call
                ' owns the connection, so that only this call closes it.
                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        Return False
                    Else
                        dboFlg = True
                    End If
                End If
                Dim SqlMsg As String = "Select * From MSTSETSAGYOH" & " Where SETSAGYO_CD=" & mSETSAGYO_CD
                Dim Rs As New ADODB.Recordset
                ' Cursor type 1 (adOpenKeyset) and lock type 2 (adLockPessimistic) open a
                ' recordset whose current row can be changed in place and written back with
                ' Update.
                Rs.Open(SqlMsg, Db_Access.Cn, 1, 2)
                If Rs.EOF Then
                    Sakujo = False
                Else
                    ' The row is kept and only its KS_SB and KS_YMD change, so Sansho can still
                    ' find it and will return errorDelData for it.
                    Rs.Fields(nKS_SB).Value = KS_SB_DEL
                    Rs.Fields(nKS_YMD).Value = mKS_YMD
                    Rs.Update()
                End If
                Rs.Close()
                Rs = Nothing

                ' This method closes its own connection on both the normal path and the Catch path
                ' instead of using Finally.
                If dboFlg Then
                    Db_Access.Dbo_Close()
                End If
            Catch ex As Exception
                errorCatchDialog(ex, "")
                If dboFlg Then
                    Db_Access.Dbo_Close()
                End If
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Deletes the MSTSETSAGYOI rows for mSETSAGYO_CD whose TUBAN values are in the first
        ''' mSETSAGYO_ITEM_CNT entries of mSETSAGYO_ITEM, so that array must be filled first, for
        ''' example by Sansho. A missing row makes the result False, but the loop goes on. Example:
        ''' count 3 with TUBAN 1, 2 and 3 where row 2 is absent deletes rows 1 and 3 and returns
        ''' False. With a count of 0 the loop does not run and the result is True.
        ''' </summary>
        Public Function Sakujo_Item() As Boolean
            Dim dboFlg As Boolean = False
            Dim SqlMsg As String
            Dim Rs As ADODB.Recordset
            Try
                Sakujo_Item = True
                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        Return False
                    Else
                        dboFlg = True
                    End If
                End If

                Dim cnt As Short
                For cnt = 0 To mSETSAGYO_ITEM_CNT - 1
                    ' The key pair SETSAGYO_CD and TUBAN picks out a single item row.
                    SqlMsg = "Select * From MSTSETSAGYOI" & " Where SETSAGYO_CD=" & mSETSAGYO_CD.ToString _
                                & " And TUBAN=" & mSETSAGYO_ITEM(cnt).mTUBAN.ToString
                    Rs = New ADODB.Recordset
                    Rs.Open(SqlMsg, Db_Access.Cn, 1, 2)
                    If Rs.EOF Then
                        Sakujo_Item = False
                    Else
                        Rs.Delete()
                        Rs.Update()
                    End If
                    Rs.Close()
                    Rs = Nothing
                Next

            Catch ex As Exception
                errorCatchDialog(ex, "")
                ' An exception stops the loop, and rows already deleted on earlier passes stay
                ' deleted.
                Sakujo_Item = False
            Finally
                If dboFlg Then
                    Db_Access.Dbo_Close()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Loads the MSTSETSAGYOH header for mSETSAGYO_CD, then its MSTSETSAGYOI items, into the
        ''' instance fields. It returns errorKey for a negative key, errorOther when no connection
        ''' can be made or on an exception, errorNoData when no header exists, errorDelData when the
        ''' header is marked deleted, and errorNothing otherwise.
        ''' </summary>
        Public Function Sansho() As sanshoError
            Dim dboFlg As Boolean = False
            Try
                Sansho = sanshoError.errorNothing
                ' A negative key is rejected before any connection is opened.
                If mSETSAGYO_CD < 0 Then
                    Sansho = sanshoError.errorKey
                    Exit Function
                End If
                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        Sansho = sanshoError.errorOther
                        Exit Function
                    Else
                        dboFlg = True
                    End If
                End If

                Dim SqlMsg As String = "Select * From MSTSETSAGYOH" & " Where SETSAGYO_CD=" & mSETSAGYO_CD
                Dim Rs As New ADODB.Recordset
                Rs.Open(SqlMsg, Db_Access.Cn, 1, 2)
                If Rs.EOF Then
                    Sansho = sanshoError.errorNoData
                Else
                    mSETSAGYO_NM = Rs.Fields(nSETSAGYO_NM).Value
                    mKINGAKU = Rs.Fields(nKINGAKU).Value
                    mKS_SB = Rs.Fields(nKS_SB).Value
                    ' A deleted header still has its fields and items loaded. Only the result code
                    ' tells the caller it is marked deleted.
                    If mKS_SB = KS_SB_DEL Then
                        Sansho = sanshoError.errorDelData
                    End If
                    ' A Count(*) query sizes the item array before a second query reads the rows
                    ' into it.
                    SqlMsg = "Select Count(*) As CNTI From MSTSETSAGYOI" & " Where SETSAGYO_CD=" & mSETSAGYO_CD
                    Dim RsItem As ADODB.Recordset
                    RsItem = New ADODB.Recordset
                    RsItem.Open(SqlMsg, Db_Access.Cn, 1, 2)
                    mSETSAGYO_ITEM_CNT = RsItem.Fields("CNTI").Value
                    RsItem.Close()
                    RsItem = Nothing
                    ' With a count of 0 this gives an empty array with upper bound -1, and the
                    ' read loop below does not run.
                    ReDim mSETSAGYO_ITEM(mSETSAGYO_ITEM_CNT - 1)
                    SqlMsg = "Select * From MSTSETSAGYOI" & " Where SETSAGYO_CD=" & mSETSAGYO_CD
                    RsItem = New ADODB.Recordset
                    RsItem.Open(SqlMsg, Db_Access.Cn, 1, 2)
                    Dim cnt As Integer
                    For cnt = 0 To mSETSAGYO_ITEM_CNT - 1
                        ' If fewer rows come back than were counted, that slot keeps its default
                        ' values and the result becomes errorOther, which replaces any
                        ' errorDelData set earlier.
                        If RsItem.EOF Then
                            Sansho = sanshoError.errorOther
                        Else
                            mSETSAGYO_ITEM(cnt).mTUBAN = RsItem.Fields(nTUBAN).Value
                            mSETSAGYO_ITEM(cnt).mSAGYO_CD = RsItem.Fields(nSAGYO_CD).Value
                            mSETSAGYO_ITEM(cnt).mSAGYO_EDA = RsItem.Fields(nSAGYO_EDA).Value
                        End If
                        RsItem.MoveNext()
                    Next
                    RsItem.Close()
                    RsItem = Nothing
                End If
                Rs.Close()
                Rs = Nothing


            Catch ex As Exception
                errorCatchDialog(ex, "")
                ' The Return inside Catch still runs Finally, so a connection this call opened is
                ' closed.
                Return sanshoError.errorOther
            Finally
                If dboFlg Then
                    Call Db_Access.Dbo_Close()
                End If
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Holds one MSTTEBUN row in public fields keyed by mTEBUN_CD. Toroku writes the fields to the
    ''' table, Sakujo marks the row deleted, and Sansho reads the row back into the fields.
    ''' </summary>
    Public Class mstTEBUN_Access

        Public mTEBUN_CD As Byte = 0
        Public mTEBUN_NM As String = ""
        Public mJJ_CD As Byte = 0
        Public mDAIKO_COMMS As Integer = 0
        Public mINSHI_GAKU As Integer = 0
        Public mOTHERS_HIYO As Integer = 0
        Public mKS_SB As Byte = 0
        ''' <summary>
        ''' An eight-digit yyyyMMdd integer taken when the object is created, not when a method is
        ''' called. An instance kept across midnight stamps KS_YMD with the earlier day.
        ''' </summary>
        Private mKS_YMD As Integer = CType(Format(Now, "yyyyMMdd"), Integer)
        ''' <summary>
        ''' These constants hold the MSTTEBUN column names used with Rs.Fields.
        ''' </summary>
        Private Const nTEBUN_CD As String = "TEBUN_CD"
        Private Const nTEBUN_NM As String = "TEBUN_NM"
        Private Const nJJ_CD As String = "JJ_CD"
        Private Const nDAIKO_COMMS As String = "DAIKO_COMMS"
        Private Const nINSHI_GAKU As String = "INSHI_GAKU"
        Private Const nOTHERS_HIYO As String = "OTHERS_HIYO"
        Private Const nKS_SB As String = "KS_SB"
        Private Const nKS_YMD As String = "KS_YMD"

        ''' <summary>
        ''' Outcomes by case. No row and torokuInsert or torokuAuto adds a row. No row and
        ''' torokuUpdate returns False. An existing row with torokuUpdate or torokuAuto is
        ''' overwritten unless it is marked KS_SB_DEL, which returns False. An existing row with
        ''' torokuInsert returns False. Example: torokuAuto on code 5 inserts the row the first time
        ''' and updates it the second time.
        ''' </summary>
        Public Function Toroku(ByVal torokuFlg As trkFlg) As Boolean
            Dim dboFlg As Boolean = False
            Try
                Toroku = True
                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        Return False
                    Else
                        dboFlg = True
                    End If
                End If
                Dim SqlMsg As String = "Select * From MSTTEBUN" & " Where TEBUN_CD=" & mTEBUN_CD
                Dim Rs As New ADODB.Recordset
                Rs.Open(SqlMsg, Db_Access.Cn, 1, 2)
                If Rs.EOF Then
                    If torokuFlg = trkFlg.torokuInsert Or torokuFlg = trkFlg.torokuAuto Then
                        Rs.AddNew()
                        Rs.Fields(nTEBUN_CD).Value = mTEBUN_CD
                        Rs.Fields(nTEBUN_NM).Value = mTEBUN_NM
                        Rs.Fields(nJJ_CD).Value = mJJ_CD
                        Rs.Fields(nDAIKO_COMMS).Value = mDAIKO_COMMS
                        Rs.Fields(nINSHI_GAKU).Value = mINSHI_GAKU
                        Rs.Fields(nOTHERS_HIYO).Value = mOTHERS_HIYO
                        Rs.Fields(nKS_SB).Value = mKS_SB
                        Rs.Fields(nKS_YMD).Value = mKS_YMD
                        Rs.Update()
                    Else
                        Toroku = False
                    End If
                Else
                    If torokuFlg = trkFlg.torokuUpdate Or torokuFlg = trkFlg.torokuAuto Then
                        ' A row already marked deleted cannot be overwritten or restored through
                        ' this method.
                        If Rs.Fields(nKS_SB).Value = KS_SB_DEL Then
                            Toroku = False
                        Else
                            ' TEBUN_CD is the search key and is not rewritten on update.
                            Rs.Fields(nTEBUN_NM).Value = mTEBUN_NM
                            Rs.Fields(nJJ_CD).Value = mJJ_CD
                            Rs.Fields(nDAIKO_COMMS).Value = mDAIKO_COMMS
                            Rs.Fields(nINSHI_GAKU).Value = mINSHI_GAKU
                            Rs.Fields(nOTHERS_HIYO).Value = mOTHERS_HIYO
                            Rs.Fields(nKS_SB).Value = mKS_SB
                            Rs.Fields(nKS_YMD).Value = mKS_YMD
                            Rs.Update()
                        End If
                    Else
                        Toroku = False
                    End If
                End If
                Rs.Close()
                Rs = Nothing

            Catch ex As Exception
                errorCatchDialog(ex, "")
                Toroku = False
            Finally
                If dboFlg Then
                    Db_Access.Dbo_Close()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Marks the MSTTEBUN row for mTEBUN_CD as deleted by setting KS_SB and stamping KS_YMD.
        ''' Returns False when no row exists or an exception occurs.
        ''' </summary>
        Public Function Sakujo() As Boolean
            Dim dboFlg As Boolean = False
            Try
                Sakujo = True
                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        Return False
                    Else
                        dboFlg = True
                    End If
                End If
                Dim SqlMsg As String = "Select * From MSTTEBUN" & " Where TEBUN_CD=" & mTEBUN_CD
                Dim Rs As New ADODB.Recordset
                Rs.Open(SqlMsg, Db_Access.Cn, 1, 2)
                If Rs.EOF Then
                    Sakujo = False
                Else
                    Rs.Fields(nKS_SB).Value = KS_SB_DEL
                    Rs.Fields(nKS_YMD).Value = mKS_YMD
                    Rs.Update()
                End If
                Rs.Close()
                Rs = Nothing

            Catch ex As Exception
                errorCatchDialog(ex, "")
                Sakujo = False
            Finally
                If dboFlg Then
                    Db_Access.Dbo_Close()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Copies the MSTTEBUN row for mTEBUN_CD into the public fields. It returns errorNoData
        ''' when the row is missing, errorDelData when the row is marked deleted (its fields are
        ''' still copied), errorOther on a failed connection or an exception, and errorNothing
        ''' otherwise.
        ''' </summary>
        Public Function Sansho() As sanshoError
            Dim dboFlg As Boolean = False
            Try
                Sansho = sanshoError.errorNothing
                If mTEBUN_CD < 0 Then
                    Sansho = sanshoError.errorKey
                    Exit Function
                End If
                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        Sansho = sanshoError.errorOther
                        Exit Function
                    Else
                        dboFlg = True
                    End If
                End If

                Dim SqlMsg As String = "Select * From MSTTEBUN" & " Where TEBUN_CD=" & mTEBUN_CD
                Dim Rs As New ADODB.Recordset
                Rs.Open(SqlMsg, Db_Access.Cn, 1, 2)
                If Rs.EOF Then
                    Sansho = sanshoError.errorNoData
                Else
                    mTEBUN_NM = Rs.Fields(nTEBUN_NM).Value
                    mJJ_CD = Rs.Fields(nJJ_CD).Value
                    mDAIKO_COMMS = Rs.Fields(nDAIKO_COMMS).Value
                    mINSHI_GAKU = Rs.Fields(nINSHI_GAKU).Value
                    mOTHERS_HIYO = Rs.Fields(nOTHERS_HIYO).Value
                    mKS_SB = Rs.Fields(nKS_SB).Value
                    If mKS_SB = KS_SB_DEL Then
                        Sansho = sanshoError.errorDelData
                    End If
                End If
                Rs.Close()
                Rs = Nothing

            Catch ex As Exception
                errorCatchDialog(ex, "")
                Sansho = sanshoError.errorOther
            Finally
                If dboFlg Then
                    Db_Access.Dbo_Close()
                End If
            End Try
        End Function

    End Class

    ''' <summary>
    ''' A snapshot of all MSTTEBUN rows not marked deleted, read once in the constructor. Later
    ''' writes through mstTEBUN_Access do not show up here until a new instance is created.
    ''' </summary>
    Public Class mstTEBUN_All
        ''' <summary>
        ''' The same row columns as mstTEBUN_Access, without KS_YMD.
        ''' </summary>
        Public Class mmTEBUN
            Public mTEBUN_CD As Byte = 0
            Public mTEBUN_NM As String = ""
            Public mJJ_CD As Byte = 0
            Public mDAIKO_COMMS As Integer = 0
            Public mINSHI_GAKU As Integer = 0
            Public mOTHERS_HIYO As Integer = 0
            Public mKS_SB As Byte = 0
        End Class

        ''' <summary>
        ''' After a successful load this array holds exactly recCnt entries in TEBUN_CD order. Every
        ''' accessor checks recCnt before it reads the array.
        ''' </summary>
        Private AllmTEBUN() As mmTEBUN
        Private recCnt As Integer

        Private Const nTEBUN_CD As String = "TEBUN_CD"
        Private Const nTEBUN_NM As String = "TEBUN_NM"
        Private Const nJJ_CD As String = "JJ_CD"
        Private Const nDAIKO_COMMS As String = "DAIKO_COMMS"
        Private Const nINSHI_GAKU As String = "INSHI_GAKU"
        Private Const nOTHERS_HIYO As String = "OTHERS_HIYO"
        Private Const nKS_SB As String = "KS_SB"
        Private Const nKS_YMD As String = "KS_YMD"

        ''' <summary>
        ''' Loads the snapshot. If the connection cannot be opened or an exception occurs, recCnt
        ''' stays or is reset to 0, so the instance acts as empty rather than throwing.
        ''' </summary>
        Sub New()
            Dim dboFlg As Boolean = False
            Dim dbwCnt As Integer = 0
            ' The array starts with one empty slot and recCnt at 0, so an early Exit Sub leaves a
            ' usable empty object.
            ReDim AllmTEBUN(0)
            recCnt = 0
            Try
                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        Exit Sub
                    Else
                        dboFlg = True
                    End If
                End If
                ' The filter skips rows marked deleted, and the ordering makes array indexes
                ' follow ascending TEBUN_CD.
                Dim SqlMsg As String = "Select * From MSTTEBUN" & " Where KS_SB<>" & KS_SB_DEL & " Order By TEBUN_CD"

                Dim Rs As New ADODB.Recordset
                Rs.Open(SqlMsg, Db_Access.Cn, 1, 2)
                If Not Rs.EOF Then
                    ' The cursor moves to the last row before RecordCount is read so the count is
                    ' complete. MoveFirst then returns to the start for the copy loop.
                    Rs.MoveLast()
                    recCnt = Rs.RecordCount
                    ReDim AllmTEBUN(recCnt - 1)
                    Rs.MoveFirst()
                    While Not Rs.EOF
                        AllmTEBUN(dbwCnt) = New mmTEBUN
                        AllmTEBUN(dbwCnt).mTEBUN_CD = Rs.Fields(nTEBUN_CD).Value
                        AllmTEBUN(dbwCnt).mTEBUN_NM = Rs.Fields(nTEBUN_NM).Value
                        AllmTEBUN(dbwCnt).mJJ_CD = Rs.Fields(nJJ_CD).Value
                        AllmTEBUN(dbwCnt).mDAIKO_COMMS = Rs.Fields(nDAIKO_COMMS).Value
                        AllmTEBUN(dbwCnt).mINSHI_GAKU = Rs.Fields(nINSHI_GAKU).Value
                        AllmTEBUN(dbwCnt).mOTHERS_HIYO = Rs.Fields(nOTHERS_HIYO).Value
                        AllmTEBUN(dbwCnt).mKS_SB = Rs.Fields(nKS_SB).Value
                        dbwCnt = dbwCnt + 1
                        Rs.MoveNext()
                    End While
                End If
                Rs.Close()
                Rs = Nothing
                If dboFlg Then
                    Call Db_Access.Dbo_Close()
                End If
            Catch ex As Exception
                errorCatchDialog(ex, "")
                ' Resetting recCnt hides a partly filled array from mRecordCount, GetRecordI and
                ' GetRecordPK.
                recCnt = 0
                If dboFlg Then
                    Call Db_Access.Dbo_Close()
                End If
            End Try
        End Sub

        Public ReadOnly Property mRecordCount() As Integer
            Get
                Return recCnt
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing for a negative index or one at or past mRecordCount, and whenever no
        ''' records were loaded.
        ''' </summary>
        Default Public ReadOnly Property GetRecordI(ByVal recIndex As Integer) As mmTEBUN
            Get
                If recCnt > 0 And recIndex >= 0 And recIndex < recCnt Then Return AllmTEBUN(recIndex)
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Linear search that returns the index of the first entry whose mTEBUN_CD equals scd, or
        ''' -1 when none matches or nothing was loaded. Example: loaded codes 1, 3 and 7 give
        ''' GetRecordPK(3) = 1 and GetRecordPK(4) = -1. The result can be passed to GetRecordI.
        ''' </summary>
        Public Function GetRecordPK(ByVal scd As Short) As Integer
            GetRecordPK = -1
            If recCnt <= 0 Then Exit Function
            Dim cnt As Integer
            For cnt = 0 To recCnt - 1
                If AllmTEBUN(cnt).mTEBUN_CD = scd Then
                    GetRecordPK = cnt
                    Exit For
                End If
            Next
        End Function

    End Class

    Partial Public Class mstBANKINMEI_Access

        ''' <summary>
        ''' Holds one MSTBANKINMEI row in public fields keyed by mBANKINMEI_CD. Toroku writes the
        ''' row and Sakujo marks it deleted.
        ''' </summary>
        Public mBANKINMEI_CD As Short = 0
        Public mBANKINMEI_KBN As Byte = 0
        Public mBANKINMEI_NM As String = ""
        Public mUNIT As String = ""
        ''' <summary>
        ''' Because the type is Object, whatever value is assigned is written to the SAGYO_PT column
        ''' as it is, with no conversion here.
        ''' </summary>
        Public mSAGYO_PT As Object = 0
        Public mSAGYO_TNK As Integer = 0
        Public mKS_SB As Byte = 0
        ''' <summary>
        ''' An eight-digit yyyyMMdd integer taken when the instance is created, written as KS_YMD by
        ''' Toroku and Sakujo.
        ''' </summary>
        Private mKS_YMD As Integer = CType(Format(Now, "yyyyMMdd"), Integer)

        Private Const nBANKINMEI_CD As String = "BANKINMEI_CD"
        Private Const nBANKINMEI_KBN As String = "BANKINMEI_KBN"
        Private Const nBANKINMEI_NM As String = "BANKINMEI_NM"
        Private Const nUNIT As String = "UNIT"
        Private Const nSAGYO_PT As String = "SAGYO_PT"
        Private Const nSAGYO_TNK As String = "SAGYO_TNK"
        Private Const nKS_SB As String = "KS_SB"
        Private Const nKS_YMD As String = "KS_YMD"
        Private Const zBK_KBN As Byte = 0

        ''' <summary>
        ''' Follows the same case table as mstTEBUN_Access.Toroku, keyed on BANKINMEI_CD. It inserts
        ''' on torokuInsert or torokuAuto when no row exists, and overwrites a row not marked
        ''' deleted on torokuUpdate or torokuAuto. Every other case returns False.
        ''' </summary>
        Public Function Toroku(ByVal torokuFlg As trkFlg) As Boolean
            Dim dboFlg As Boolean = False
            Try
                Toroku = True
                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        Return False
                    Else
                        dboFlg = True
                    End If
                End If
                Dim SqlMsg As String = "Select * From MSTBANKINMEI" & " Where BANKINMEI_CD=" & mBANKINMEI_CD
                Dim Rs As New ADODB.Recordset
                Rs.Open(SqlMsg, Db_Access.Cn, 1, 2)
                If Rs.EOF Then
                    If torokuFlg = trkFlg.torokuInsert Or torokuFlg = trkFlg.torokuAuto Then
                        Rs.AddNew()
                        Rs.Fields(nBANKINMEI_CD).Value = mBANKINMEI_CD
                        Rs.Fields(nBANKINMEI_KBN).Value = mBANKINMEI_KBN
                        Rs.Fields(nBANKINMEI_NM).Value = mBANKINMEI_NM
                        Rs.Fields(nUNIT).Value = mUNIT
                        Rs.Fields(nSAGYO_PT).Value = mSAGYO_PT
                        Rs.Fields(nSAGYO_TNK).Value = mSAGYO_TNK
                        Rs.Fields(nKS_SB).Value = mKS_SB
                        Rs.Fields(nKS_YMD).Value = mKS_YMD
                        Rs.Update()
                    Else
                        Toroku = False
                    End If
                Else
                    If torokuFlg = trkFlg.torokuUpdate Or torokuFlg = trkFlg.torokuAuto Then
                        ' A row marked KS_SB_DEL is left unchanged, and the call reports False.
                        If Rs.Fields(nKS_SB).Value = KS_SB_DEL Then
                            Toroku = False
                        Else
                            Rs.Fields(nBANKINMEI_KBN).Value = mBANKINMEI_KBN
                            Rs.Fields(nBANKINMEI_NM).Value = mBANKINMEI_NM
                            Rs.Fields(nUNIT).Value = mUNIT
                            Rs.Fields(nSAGYO_PT).Value = mSAGYO_PT
                            Rs.Fields(nSAGYO_TNK).Value = mSAGYO_TNK
                            Rs.Fields(nKS_SB).Value = mKS_SB
                            Rs.Fields(nKS_YMD).Value = mKS_YMD
                            Rs.Update()
                        End If
                    Else
                        Toroku = False
                    End If
                End If
                Rs.Close()
                Rs = Nothing

            Catch ex As Exception
                errorCatchDialog(ex, "")
                Toroku = False
            Finally
                If dboFlg Then
                    Db_Access.Dbo_Close()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Marks the MSTBANKINMEI row for mBANKINMEI_CD as deleted by setting KS_SB to KS_SB_DEL
        ''' and stamping KS_YMD. Returns False when no row matches or an exception occurs.
        ''' </summary>
        Public Function Sakujo() As Boolean
            Dim dboFlg As Boolean = False
            Try
                Sakujo = True
                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        Return False
                    Else
                        dboFlg = True
                    End If
                End If
                Dim SqlMsg As String = "Select * From MSTBANKINMEI" & " Where BANKINMEI_CD=" & mBANKINMEI_CD
                Dim Rs As New ADODB.Recordset
                Rs.Open(SqlMsg, Db_Access.Cn, 1, 2)
                If Rs.EOF Then
                    Sakujo = False
                Else
                    Rs.Fields(nKS_SB).Value = KS_SB_DEL
                    Rs.Fields(nKS_YMD).Value = mKS_YMD
                    Rs.Update()
                End If
                Rs.Close()
                Rs = Nothing

            Catch ex As Exception
                errorCatchDialog(ex, "")
                Sakujo = False
            Finally
                If dboFlg Then
                    Db_Access.Dbo_Close()
                End If
            End Try
        End Function

    End Class

End Class
