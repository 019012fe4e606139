' Loads and updates three master tables through ADODB recordsets on the shared connection
' Db_Access.Cn. One class reads every MSTHKNCOMP row whose KS_SB is not 9 into an array kept in
' code order, for lookup by index or by code. The other two each carry one record in public
' fields. They offer Toroku to insert or update it and Sakujo to mark it deleted by writing
' KS_SB_DEL instead of removing the row. The MSTSHOHIYO class also offers Sansho to read it back.
' Each method opens the connection only when none is open and then closes it itself, so a caller
' that already holds a connection keeps it across calls, and exceptions are shown through
' dialogCommon.errorCatchDialog and turned into a failure result instead of being thrown.
Imports ADODB

Partial Public Class mstAccessCommon

#Region "保険会社テーブル"
    Partial Public Class mstHKNCOMP_All
        ''' <summary>
        ''' Starts with one empty slot. When rows exist the constructor resizes it to exactly
        ''' recCnt, so readers must check recCnt rather than the array length, because slot 0 stays
        ''' Nothing when nothing was loaded.
        ''' </summary>
        Private AllmHKNCOMP() As mmHKNCOMP = New mmHKNCOMP(0) {}
        ''' <summary>
        ''' Count of valid entries in AllmHKNCOMP; it stays 0 when the query is empty, the
        ''' connection cannot be opened, or an exception is caught.
        ''' </summary>
        Private recCnt As Integer = 0

        ''' <summary>
        ''' All loading happens here and no other member reloads, so a new instance is needed to see
        ''' later changes to the table.
        ''' </summary>
        Public Sub New()
            Dim sCN As Boolean = False
            Dim cntr As Integer = 0
            Try
                ' sCN remembers whether this constructor opened the connection, so that it closes
                ' only what it opened and leaves a caller's open connection alone.
                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        ' A failed connect leaves without a dialog and with recCnt still 0, so the
                        ' list just reads as empty.
                        Exit Sub
                    End If
                    sCN = True
                End If

                ' The Order By makes array index order follow HKNCOMP_CD order, and GetRecordPK's
                ' first match relies on nothing else.
                Dim sql As String = "Select * From MSTHKNCOMP Where KS_SB<>9 Order By HKNCOMP_CD"
                Dim rs As Recordset = New Recordset()
                rs.Open(sql, Db_Access.Cn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

                If rs.EOF = False Then
                    ' MoveLast before RecordCount makes the count available on this cursor; for
                    ' example 3 rows give ReDim (2), that is slots 0 to 2, and MoveFirst then
                    ' rewinds for the fill loop.
                    rs.MoveLast()
                    recCnt = rs.RecordCount
                    '000207 ---------->>>>
                    ReDim AllmHKNCOMP(recCnt - 1)
                    '000207 <<<<----------
                    rs.MoveFirst()
                    ' cntr advances once per row, so after the loop it equals recCnt when every
                    ' row converted.
                    Do While rs.EOF = False
                        AllmHKNCOMP(cntr) = New mmHKNCOMP
                        ' A null column, or a code outside the Byte range, throws here. The error
                        ' is shown through the dialog, and recCnt goes back to 0, so the list is
                        ' empty rather than holding slots that stay Nothing.
                        AllmHKNCOMP(cntr).mHKNCOMP_CD = CType(rs.Fields(nHKNCOMP_CD).Value, Byte)
                        AllmHKNCOMP(cntr).mHKNCOMP_NM = CType(rs.Fields(nHKNCOMP_NM).Value, String)
                        AllmHKNCOMP(cntr).mHKNCOMP_RYAKU = CType(rs.Fields(nHKNCOMP_RYAKU).Value, String)
                        AllmHKNCOMP(cntr).mAGENCY_CD = CType(rs.Fields(nAGENCY_CD).Value, String)
                        AllmHKNCOMP(cntr).mAGENCY_NM1 = CType(rs.Fields(nAGENCY_NM1).Value, String)
                        AllmHKNCOMP(cntr).mAGENCY_NM2 = CType(rs.Fields(nAGENCY_NM2).Value, String)
                        AllmHKNCOMP(cntr).mFURIKOMI_COMMS1 = CType(rs.Fields(nFURIKOMI_COMMS1).Value, Integer)
                        AllmHKNCOMP(cntr).mFURIKOMI_COMMS2 = CType(rs.Fields(nFURIKOMI_COMMS2).Value, Integer)
                        AllmHKNCOMP(cntr).mCOMMS_SHIKII = CType(rs.Fields(nCOMMS_SHIKII).Value, Integer)
                        AllmHKNCOMP(cntr).mAGENCY_COMMS = CType(rs.Fields(nAGENCY_COMMS).Value, Integer)
                        AllmHKNCOMP(cntr).mKS_SB = CType(rs.Fields(nKS_SB).Value, Byte)
                        cntr = cntr + 1
                        rs.MoveNext()
                    Loop
                End If
                ' Reached only when no exception occurred; the connection is closed only if sCN
                ' shows this constructor opened it.
                rs.Close()
                rs = Nothing
                If sCN = True Then
                    Db_Access.Dbo_Close()
                End If
            Catch ex As Exception
                dialogCommon.errorCatchDialog(ex, "")
                recCnt = 0
                If sCN = True Then
                    Db_Access.Dbo_Close()
                End If
            End Try
        End Sub
        ''' <summary>
        ''' Number of loaded entries; valid indexes for the default property run from 0 to this
        ''' value minus 1.
        ''' </summary>
        Public ReadOnly Property mRecordCount() As Integer
            Get
                Return recCnt
            End Get
        End Property
        ''' <summary>
        ''' Returns Nothing when nothing was loaded or the index is negative or at or past recCnt.
        ''' </summary>
        Default Public ReadOnly Property GetRecordI(ByVal recIndex As Integer) As mmHKNCOMP
            Get
                If (recCnt > 0) And (recIndex >= 0) And (recIndex < recCnt) Then
                    Return AllmHKNCOMP(recIndex)
                Else
                    Return Nothing
                End If
            End Get
        End Property
        ''' <summary>
        ''' Scans the loaded entries in order and returns the index of the first whose code equals
        ''' scd, or -1 when none matches or nothing was loaded; with codes 1, 3 and 5 loaded, scd 3
        ''' gives 1 and scd 4 gives -1.
        ''' </summary>
        Public Function GetRecordPK(ByVal scd As Byte) As Integer
            Dim result As Integer = -1
            If recCnt <= 0 Then
                Return result
            End If

            For i As Integer = 0 To recCnt - 1
                If AllmHKNCOMP(i).mHKNCOMP_CD = scd Then
                    result = i
                    Exit For
                End If
            Next

            Return result
        End Function

        ''' <summary>
        ''' Holds one MSTHKNCOMP row as public fields; mCOMMS_SHIKII and mAGENCY_COMMS have no
        ''' initializer but still start at 0 as Integer fields.
        ''' </summary>
        Public Class mmHKNCOMP
            Public mHKNCOMP_CD As Byte = 0
            Public mHKNCOMP_NM As String = ""
            Public mHKNCOMP_RYAKU As String = ""
            Public mAGENCY_CD As String = ""
            Public mAGENCY_NM1 As String = ""
            Public mAGENCY_NM2 As String = ""
            Public mFURIKOMI_COMMS1 As Integer = 0
            Public mFURIKOMI_COMMS2 As Integer = 0
            Public mCOMMS_SHIKII As Integer
            Public mAGENCY_COMMS As Integer
            Public mKS_SB As Byte = 0
        End Class
    End Class
#End Region

#Region "消費税マスタClass"
    ''' <summary>
    ''' Holds one MSTSHOHIYO row keyed by mSHOHIYO_CD; the caller sets the key and, for Toroku, the
    ''' other public fields before calling a method.
    ''' </summary>
    Public Class mstSHOHIYO_Access
        Public mSHOHIYO_CD As Short = 0
        Public mSHOHIYO_NM As String = ""
        Public mKINGAKU As Integer = 0
        Public mSHZEI_FLG As Byte = 0
        Public mURIAGE_FLG As Byte = 0
        Public mKS_SB As Byte = 0
        ''' <summary>
        ''' Taken once when the instance is created, as an eight-digit yyyyMMdd integer, so a
        ''' long-lived instance stamps its creation day, not the day of the save.
        ''' </summary>
        Private mKS_YMD As Integer = CType(Format(Now, "yyyyMMdd"), Integer)

        ''' <summary>
        ''' Column names used with rs.Fields, shared by Toroku, Sakujo and Sansho.
        ''' </summary>
        Private Const nSHOHIYO_CD As String = "SHOHIYO_CD"
        Private Const nSHOHIYO_NM As String = "SHOHIYO_NM"
        Private Const nKINGAKU As String = "KINGAKU"
        Private Const nSHZEI_FLG As String = "SHZEI_FLG"
        Private Const nURIAGE_FLG As String = "URIAGE_FLG"
        Private Const nKS_SB As String = "KS_SB"
        Private Const nKS_YMD As String = "KS_YMD"

        ''' <summary>
        ''' データベースへ登録する
        ''' </summary>
        ''' <returns>True:登録成功、False:登録失敗</returns>
        ''' <remarks></remarks>
        Public Function Toroku(ByVal torokuFlg As trkFlg) As Boolean
            Dim sCN As Boolean = False
            Try
                ' The result starts True and each refusing branch sets it False; the Do loop
                ' always ends at an Exit Do and serves as a block that can be left early.
                Toroku = True
                Do
                    If Db_Access.Cn Is Nothing Then
                        If Not Db_Access.Dbo_Connect() Then
                            Toroku = False
                            Exit Do
                        Else
                            sCN = True
                        End If
                    End If

                    ' The key is a Short, so its text is digits and an optional sign and needs no
                    ' quoting.
                    Dim sql As String = "Select * From MSTSHOHIYO Where SHOHIYO_CD=" & mSHOHIYO_CD.ToString
                    Dim rs As New Recordset()
                    rs.Open(sql, Db_Access.Cn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

                    ' No row: torokuInsert or torokuAuto inserts, torokuUpdate returns False. Row
                    ' found: torokuUpdate or torokuAuto overwrites, torokuInsert returns False.
                    If rs.EOF Then
                        If torokuFlg = trkFlg.torokuInsert Or torokuFlg = trkFlg.torokuAuto Then
                            rs.AddNew()
                            rs.Fields(nSHOHIYO_CD).Value = mSHOHIYO_CD
                            rs.Fields(nSHOHIYO_NM).Value = mSHOHIYO_NM
                            rs.Fields(nKINGAKU).Value = mKINGAKU
                            rs.Fields(nSHZEI_FLG).Value = mSHZEI_FLG
                            rs.Fields(nURIAGE_FLG).Value = mURIAGE_FLG
                            rs.Fields(nKS_SB).Value = mKS_SB
                            rs.Fields(nKS_YMD).Value = mKS_YMD
                            rs.Update()
                        Else
                            Toroku = False
                        End If
                    Else
                        If torokuFlg = trkFlg.torokuUpdate Or torokuFlg = trkFlg.torokuAuto Then
                            ' Only torokuAuto refuses a row already marked deleted; an explicit
                            ' torokuUpdate still writes it, and mKS_SB then replaces the deleted
                            ' mark.
                            If torokuFlg = trkFlg.torokuAuto And rs.Fields(nKS_SB).Value = KS_SB_DEL Then
                                Toroku = False
                            Else
                                ' Every column is written, including the key, which is rewritten
                                ' with the same value it was selected by.
                                rs.Fields(nSHOHIYO_CD).Value = mSHOHIYO_CD
                                rs.Fields(nSHOHIYO_NM).Value = mSHOHIYO_NM
                                rs.Fields(nKINGAKU).Value = mKINGAKU
                                rs.Fields(nSHZEI_FLG).Value = mSHZEI_FLG
                                rs.Fields(nURIAGE_FLG).Value = mURIAGE_FLG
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
                    ' Closing only when sCN is set keeps a connection opened by the caller alive
                    ' for further calls.
                    If sCN = True Then
                        Db_Access.Dbo_Close()
                    End If
                    Exit Do
                Loop
            Catch ex As Exception
                dialogCommon.errorCatchDialog(ex, "")
                If sCN = True Then
                    Db_Access.Dbo_Close()
                End If
                Toroku = False
            End Try
        End Function
        ''' <summary>
        ''' データベースへ削除する
        ''' </summary>
        ''' <returns>True:削除成功、False:削除失敗</returns>
        ''' <remarks></remarks>
        Public Function Sakujo() As Boolean
            ' Marks the row deleted without removing it; a missing row returns False, while a row
            ' already marked deleted is marked again and returns True.
            Dim sCN As Boolean = False
            Try
                Sakujo = True
                Do
                    If Db_Access.Cn Is Nothing Then
                        If Not Db_Access.Dbo_Connect() Then
                            Sakujo = False
                            Exit Do
                        Else
                            sCN = True
                        End If
                    End If
                    Dim sql As String = "Select * From MSTSHOHIYO Where SHOHIYO_CD=" & mSHOHIYO_CD.ToString
                    Dim rs As New Recordset()
                    rs.Open(sql, Db_Access.Cn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

                    If rs.EOF Then
                        Sakujo = False
                    Else
                        ' Only KS_SB and KS_YMD change; name, amount and flags stay as stored, so
                        ' Sansho can still read them afterwards.
                        rs.Fields(nKS_SB).Value = KS_SB_DEL
                        rs.Fields(nKS_YMD).Value = mKS_YMD
                        rs.Update()
                    End If
                    rs.Close()
                    rs = Nothing
                    If sCN = True Then
                        Db_Access.Dbo_Close()
                    End If
                    Exit Do
                Loop
            Catch ex As Exception
                dialogCommon.errorCatchDialog(ex, "")
                If sCN = True Then
                    Db_Access.Dbo_Close()
                End If
                Sakujo = False
            End Try
        End Function
        ''' <summary>
        ''' データベースより参照する
        ''' </summary>
        ''' <returns>0:正常、1:キー未設定、2:データ無し、3:削除データ、99:例外発生</returns>
        ''' <remarks></remarks>
        Public Function Sansho() As sanshoError
            Dim sCN As Boolean = False
            Try
                ' Starts as errorNothing and is replaced by the first error found.
                Sansho = sanshoError.errorNothing
                Do
                    ' A code of 0 counts as no key and returns errorKey without touching the
                    ' database or the connection.
                    If mSHOHIYO_CD = 0 Then
                        Sansho = sanshoError.errorKey
                        Exit Do
                    End If

                    If Db_Access.Cn Is Nothing Then
                        If Not Db_Access.Dbo_Connect() Then
                            Sansho = sanshoError.errorOther
                            Exit Do
                        Else
                            sCN = True
                        End If
                    End If

                    Dim sql As String = "Select * From MSTSHOHIYO Where SHOHIYO_CD=" & mSHOHIYO_CD.ToString
                    Dim rs As New Recordset()
                    rs.Open(sql, Db_Access.Cn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

                    If rs.EOF Then
                        Sansho = sanshoError.errorNoData
                    Else
                        ' The fields are filled even for a deleted row, so a caller that gets
                        ' errorDelData still sees the stored values.
                        mSHOHIYO_NM = CType(rs.Fields(nSHOHIYO_NM).Value, String)
                        mKINGAKU = CType(rs.Fields(nKINGAKU).Value, Integer)
                        mSHZEI_FLG = CType(rs.Fields(nSHZEI_FLG).Value, Byte)
                        mURIAGE_FLG = CType(rs.Fields(nURIAGE_FLG).Value, Byte)
                        mKS_SB = CType(rs.Fields(nKS_SB).Value, Byte)
                        If mKS_SB = KS_SB_DEL Then
                            Sansho = sanshoError.errorDelData
                        End If
                    End If
                    rs.Close()
                    rs = Nothing
                    If sCN = True Then
                        Db_Access.Dbo_Close()
                    End If
                    Exit Do
                Loop
            Catch ex As Exception
                dialogCommon.errorCatchDialog(ex, "")
                If sCN = True Then
                    Db_Access.Dbo_Close()
                End If
                ' Any exception, including a failed conversion of a null column above, ends as
                ' errorOther after the dialog.
                Sansho = sanshoError.errorOther
            End Try
        End Function
    End Class
#End Region

#Region "帳票制御マスター"
    Partial Public Class mstLISTCTRL_Access
        ''' <summary>
        ''' Carries one layout header for MSTLISTCTRLH plus its item rows for MSTLISTCTRLI, both
        ''' keyed by mLIST_NO.
        ''' </summary>
        Public mLIST_NO As String = ""
        Public mPAPER_SIZE As Byte = 0
        Public mYOKO_PRSTART_PT As Decimal = 0
        Public mTATE_PRSTART_PT As Decimal = 0
        Public mPRINT_NM As String = ""
        Public mKS_SB As Byte = 0
        Private mKS_YMD As Integer = CType(Format(Now, "yyyyMMdd"), Integer)
        ''' <summary>
        ''' Number of entries of mLISTCTRL_ITEM that Toroku writes; the array must hold at least
        ''' this many, or the index past its end throws and Toroku returns False after the dialog.
        ''' </summary>
        Public mLISTCTRL_ITEM_CNT As Short = 0
        ''' <summary>
        ''' One slot by default; callers resize it to fit mLISTCTRL_ITEM_CNT.
        ''' </summary>
        Public mLISTCTRL_ITEM() As T_mstLISTCTRLi = New T_mstLISTCTRLi(0) {}

        Private Const nLIST_NO As String = "LIST_NO"
        Private Const nPAPER_SIZE As String = "PAPER_SIZE"
        Private Const nYOKO_PRSTART_PT As String = "YOKO_PRSTART_PT"
        Private Const nTATE_PRSTART_PT As String = "TATE_PRSTART_PT"
        Private Const nPRINT_NM As String = "PRINT_NM"
        Private Const nKS_SB As String = "KS_SB"
        Private Const nKS_YMD As String = "KS_YMD"
        Private Const nTUBAN As String = "TUBAN"
        Private Const nPRINT_FLG As String = "PRINT_FLG"
        Private Const nPRINT_FRM As String = "PRINT_FRM"
        Private Const nYOKO_PREND_PT As String = "YOKO_PREND_PT"
        Private Const nTATE_PREND_PT As String = "TATE_PREND_PT"
        Private Const nFONT_SZ As String = "FONT_SZ"
        Private Const nFONT_NM As String = "FONT_NM"
        Private Const nKM_RADIUS As String = "KM_RADIUS"
        Private Const nBIKO As String = "BIKO"

        ''' <summary>
        ''' データベースへ登録する
        ''' </summary>
        ''' <returns>True:登録成功、False:登録失敗</returns>
        ''' <remarks></remarks>
        Public Function Toroku(ByVal torokuFlg As trkFlg) As Boolean
            Dim sCN As Boolean = False
            Try
                Toroku = True
                Do
                    If Db_Access.Cn Is Nothing Then
                        If Not Db_Access.Dbo_Connect() Then
                            Toroku = False
                            Exit Do
                        Else
                            sCN = True
                        End If
                    End If

                    Dim sql As String
                    ' Doubling single quotes keeps the key inside the SQL literal; for example A'B
                    ' becomes 'A''B'.
                    sql = "Select * From MSTLISTCTRLH Where LIST_NO ='" & Replace(mLIST_NO, "'", "''") & "'"
                    Dim rs As Recordset = New Recordset()
                    rs.Open(sql, Db_Access.Cn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

                    If rs.EOF Then
                        If torokuFlg = trkFlg.torokuInsert Or torokuFlg = trkFlg.torokuAuto Then
                            rs.AddNew()
                            rs.Fields(nLIST_NO).Value = mLIST_NO
                            rs.Fields(nPAPER_SIZE).Value = mPAPER_SIZE
                            rs.Fields(nYOKO_PRSTART_PT).Value = mYOKO_PRSTART_PT
                            rs.Fields(nTATE_PRSTART_PT).Value = mTATE_PRSTART_PT
                            rs.Fields(nPRINT_NM).Value = mPRINT_NM
                            rs.Fields(nKS_SB).Value = mKS_SB
                            rs.Fields(nKS_YMD).Value = mKS_YMD
                            rs.Update()
                        Else
                            Toroku = False
                        End If
                    Else
                        If torokuFlg = trkFlg.torokuUpdate Or torokuFlg = trkFlg.torokuAuto Then
                            ' Here a deleted header is refused for both torokuUpdate and
                            ' torokuAuto, so such a layout cannot be changed through this method.
                            If rs.Fields(nKS_SB).Value = KS_SB_DEL Then
                                Toroku = False
                            Else
                                ' LIST_NO is the lookup key and is left as selected.
                                rs.Fields(nPAPER_SIZE).Value = mPAPER_SIZE
                                rs.Fields(nYOKO_PRSTART_PT).Value = mYOKO_PRSTART_PT
                                rs.Fields(nTATE_PRSTART_PT).Value = mTATE_PRSTART_PT
                                rs.Fields(nPRINT_NM).Value = mPRINT_NM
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
                    ' When the header step was refused, the item rows in MSTLISTCTRLI are left as
                    ' they were.
                    If Toroku = False Then Exit Do

                    Dim i As Short
                    ' The item rows are replaced as a whole: all old rows are deleted, then the
                    ' current array is inserted. This step runs only when the header step was
                    ' accepted. A count of 0 leaves the layout with no items.
                    sql = "Delete From MSTLISTCTRLI Where LIST_NO = '" & Replace(mLIST_NO, "'", "''") & "'"
                    ' Runs directly on the connection, so the old rows are gone before the
                    ' recordset below is opened.
                    Db_Access.Cn.Execute(sql)

                    sql = "Select * From MSTLISTCTRLI Where LIST_NO ='" & Replace(mLIST_NO, "'", "''") & "'"
                    rs = New Recordset
                    rs.Open(sql, Db_Access.Cn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    ' After the delete the select should be empty; the guard keeps new rows from
                    ' being added next to any that remain.
                    If rs.EOF Then
                        ' With a count of 0 the range is 0 To -1 and the loop does not run.
                        For i = 0 To mLISTCTRL_ITEM_CNT - 1
                            rs.AddNew()
                            rs.Fields(nLIST_NO).Value = mLIST_NO
                            ' TUBAN numbers items from 1 in array order, so item 0 is stored as 1
                            ' and item 2 as 3.
                            rs.Fields(nTUBAN).Value = i + 1
                            rs.Fields(nPRINT_FLG).Value = mLISTCTRL_ITEM(i).mPRINT_FLG
                            rs.Fields(nPRINT_FRM).Value = mLISTCTRL_ITEM(i).mPRINT_FRM
                            rs.Fields(nYOKO_PRSTART_PT).Value = mLISTCTRL_ITEM(i).mYOKO_PRSTART_PT
                            rs.Fields(nTATE_PRSTART_PT).Value = mLISTCTRL_ITEM(i).mTATE_PRSTART_PT
                            rs.Fields(nYOKO_PREND_PT).Value = mLISTCTRL_ITEM(i).mYOKO_PREND_PT
                            rs.Fields(nTATE_PREND_PT).Value = mLISTCTRL_ITEM(i).mTATE_PREND_PT
                            rs.Fields(nFONT_SZ).Value = mLISTCTRL_ITEM(i).mFONT_SZ
                            rs.Fields(nFONT_NM).Value = mLISTCTRL_ITEM(i).mFONT_NM
                            rs.Fields(nKM_RADIUS).Value = mLISTCTRL_ITEM(i).mKM_RADIUS
                            rs.Fields(nBIKO).Value = mLISTCTRL_ITEM(i).mBIKO
                            rs.Update()
                        Next
                    End If
                    rs.Close()
                    rs = Nothing

                    Exit Do
                Loop
            Catch ex As Exception
                dialogCommon.errorCatchDialog(ex, "")
                Toroku = False
            Finally
                If sCN Then
                    Db_Access.Dbo_Close()
                End If
            End Try
        End Function
        ''' <summary>
        ''' データベースへ削除する
        ''' </summary>
        ''' <returns>True:削除成功、False:削除失敗</returns>
        ''' <remarks></remarks>
        Public Function Sakujo() As Boolean
            ' Marks only the MSTLISTCTRLH header with KS_SB_DEL and the stamp date; the item rows
            ' in MSTLISTCTRLI are not touched.
            Dim sCN As Boolean = False
            Try
                Sakujo = True
                Do
                    If Db_Access.Cn Is Nothing Then
                        If Not Db_Access.Dbo_Connect() Then
                            Sakujo = False
                            Exit Do
                        Else
                            sCN = True
                        End If
                    End If

                    Dim sql As String = "Select * From MSTLISTCTRLH Where LIST_NO = '" & Replace(mLIST_NO, "'", "''") & "'"
                    Dim rs As New Recordset()
                    rs.Open(sql, Db_Access.Cn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

                    If rs.EOF Then
                        Sakujo = False
                    Else
                        rs.Fields(nKS_SB).Value = KS_SB_DEL
                        rs.Fields(nKS_YMD).Value = mKS_YMD
                        rs.Update()
                    End If
                    rs.Close()
                    rs = Nothing
                    Exit Do
                Loop
            Catch ex As Exception
                dialogCommon.errorCatchDialog(ex, "")
                Sakujo = False
            Finally
                ' As in Toroku, only a connection opened by this call is closed, on every path out
                ' of the Try.
                If sCN Then
                    Db_Access.Dbo_Close()
                End If
            End Try
        End Function
    End Class
#End Region

End Class
