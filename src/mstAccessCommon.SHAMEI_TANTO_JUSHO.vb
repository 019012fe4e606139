' Reads and writes three soft-deletable master tables through ADODB recordsets: a name table keyed
' by maker code and name code, a person table keyed by an integer code, and an address table keyed
' by string code and postal number. The single-record classes keep one row's values in public
' fields, and their Toroku, Sakujo and Sansho methods move those fields to or from the table. The
' classes ending in _All load every non-deleted row into an array once, in their constructor, and
' then serve lookups from that array by position or by key. Every method uses Db_Access.Cn when a
' connection is already open; otherwise it opens one and closes only the connection it opened, so
' a caller can hold one connection across several calls. Deletion never removes a row: it sets
' KS_SB to KS_SB_DEL and stamps KS_YMD.
Partial Public Class mstAccessCommon

    '名称マスタ(List型)
    Partial Public Class mstSHAMEI_Access
        '構造体
        'フィールド定義

        '*****************************************************************************************************************
        '機能: 参照
        '引数: なし
        '返り: True:参照出来た False:参照できずorエラー
        '機能: 
        '備考: 
        '*****************************************************************************************************************
        Public Function Sansho() As sanshoError
            ' Looks up one name row by mMAKER_CD and mSHAMEI_CD and copies its name and status
            ' into this object's fields. It returns errorNothing on a hit, errorKey for a negative
            ' key, errorNoData when no live row matches, and errorOther when connecting fails or
            ' an exception is raised.
            Const instr As String = "名称マスタ 参照"
            Dim OwnCn As Boolean = False
            Dim rs As ADODB.Recordset
            Dim sql As String
            Sansho = sanshoError.errorNothing
            Try
                ' The key check runs before any connection is opened, so a bad key costs no
                ' database round trip; a code of zero passes and is queried like any other.
                If mMAKER_CD < 0 Or mSHAMEI_CD < 0 Then
                    Sansho = sanshoError.errorKey
                    Exit Function
                End If

                ' OwnCn records whether this call opened the connection, so the closing steps
                ' below leave a connection opened by the caller untouched.
                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        Sansho = sanshoError.errorOther
                        Exit Function
                    Else
                        OwnCn = True
                    End If
                End If
                sql = "Select * From MSTSHAMEI Where MAKER_CD=" & mMAKER_CD & " And  SHAMEI_CD=" & mSHAMEI_CD
                ' Rows already marked KS_SB_DEL are filtered out by the query, so a soft-deleted
                ' name reports errorNoData, the same as a code that never existed.
                sql = sql & " And KS_SB<>" & KS_SB_DEL
                rs = New ADODB.Recordset
                rs.Open(sql, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' On a miss mSHAMEI_NM and mKS_SB keep whatever values they held before the call,
                ' so callers must check the return code before they use them.
                If rs.EOF Then
                    Sansho = sanshoError.errorNoData
                Else
                    mSHAMEI_NM = rs.Fields(nSHAMEI_NM).Value
                    mKS_SB = rs.Fields(nKS_SB).Value
                End If
                rs.Close()
                rs = Nothing
                If OwnCn Then
                    Db_Access.Dbo_Close()
                End If
            Catch ex As Exception
                ' The error dialog is shown before the owned connection is closed, and the caller
                ' still gets errorOther as the result.
                Call errorCatchDialog(ex, instr)
                If OwnCn Then
                    Db_Access.Dbo_Close()
                End If
                Sansho = sanshoError.errorOther
            End Try
        End Function

    End Class

    '名称マスタ(全件)
    Public Class mstSHAMEI_All
        ''' <summary>
        ''' Sized in the constructor to exactly the number of rows read; recCnt, not the array
        ''' length, tells which slots hold loaded rows.
        ''' </summary>
        Private AllmSHAMEI() As mmSHAMEI        '全レコードを格納する構造体
        ''' <summary>
        ''' Stays zero when connecting fails, when no rows match, or after an exception, and
        ''' GetRecordI and GetRecordPK both test it before touching the array.
        ''' </summary>
        Private recCnt As Integer               '上記構造体に格納しているレコード数
        'フィールド定数
        Public Const nMAKER_CD = "MAKER_CD"
        ''' <summary>
        ''' Column names passed to rs.Fields when the constructor reads each row; they are public,
        ''' so other code can use the same names.
        ''' </summary>
        Public Const nSHAMEI_CD = "SHAMEI_CD"
        Public Const nSHAMEI_NM = "SHAMEI_NM"
        Public Const nKS_SB = "KS_SB"
        Public Const nKS_YMD = "KS_YMD"

        '*****************************************************************************************************************
        '機能: コンストラクタ
        '引数: mcd: メーカーコード
        '戻値: なし
        '機能: 全件レコードセット
        '備考: 
        '*****************************************************************************************************************
        Public Sub New(ByVal mcd As Short)
            ' Loads every non-deleted name row for maker code mcd into AllmSHAMEI in a single
            ' query, so later lookups need no database access. On failure the object still exists,
            ' but with a record count of zero.
            Dim OwnCn As Boolean = False
            Dim rs As ADODB.Recordset
            Dim sql As String
            Dim idx As Integer = 0                  '全件取得レコード配列数

            ' With recCnt at zero this one-slot array is never read, because both accessors check
            ' recCnt first.
            ReDim AllmSHAMEI(0)                     'オーバーヘッド考慮し先頭をNULLにしておく
            recCnt = 0
            Try
                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        Exit Sub
                    Else
                        OwnCn = True
                    End If
                End If
                ' Rows are ordered by SHAMEI_NM, so array positions follow name order rather than
                ' code order.
                sql = "Select * From MSTSHAMEI Where MAKER_CD=" & mcd & " And KS_SB<>" & KS_SB_DEL & " Order By SHAMEI_NM;"
                rs = New ADODB.Recordset
                rs.Open(sql, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Not rs.EOF Then
                    ' A keyset cursor may not know its row count until it has moved to the end, so
                    ' MoveLast comes before RecordCount is read, and MoveFirst then rewinds for
                    ' the copy loop.
                    rs.MoveLast()
                    recCnt = rs.RecordCount
                    ' For example, 3 matching rows give recCnt = 3 and ReDim AllmSHAMEI(2), which
                    ' provides indices 0 to 2 for the loop to fill in order.
                    ReDim AllmSHAMEI(recCnt - 1)
                    '全件取得し配列に格納しておく
                    rs.MoveFirst()
                    Do Until rs.EOF
                        ' Each slot gets its own mmSHAMEI instance, so the records are independent
                        ' of the recordset once it is closed.
                        AllmSHAMEI(idx) = New mmSHAMEI
                        AllmSHAMEI(idx).mMAKER_CD = rs.Fields(nMAKER_CD).Value
                        AllmSHAMEI(idx).mSHAMEI_CD = rs.Fields(nSHAMEI_CD).Value
                        AllmSHAMEI(idx).mSHAMEI_NM = rs.Fields(nSHAMEI_NM).Value
                        AllmSHAMEI(idx).mKS_SB = rs.Fields(nKS_SB).Value
                        idx = idx + 1
                        rs.MoveNext()
                    Loop
                End If
                rs.Close()
                rs = Nothing
            Catch ex As Exception
                Call errorCatchDialog(ex, "")
                ' After an exception the array may be partly filled, but setting recCnt to 0 makes
                ' every lookup behave as if nothing was loaded.
                recCnt = 0
            Finally
                ' The Finally block also runs after the Exit Sub on a failed connect, but OwnCn is
                ' still False at that point, so nothing is closed.
                If OwnCn Then
                    Db_Access.Dbo_Close()
                End If
            End Try
        End Sub

        '*****************************************************************************************************************
        '機能: プロパティ
        '引数: なし
        '返り: 読込テーブルレコード数
        '機能: 
        '備考: 
        '*****************************************************************************************************************
        Public ReadOnly Property mRecordCount() As Integer
            Get
                ' Number of usable records; valid indexes for the default property run from 0 to
                ' this value minus 1.
                Return recCnt
            End Get
        End Property

        '*****************************************************************************************************************
        '機能: プロパティ
        '引数: なし
        '返り: 配列レコードデータ
        '機能: 
        '備考: 
        '*****************************************************************************************************************
        Default Public ReadOnly Property GetRecordI(ByVal recIndex As Integer) As mmSHAMEI
            Get
                ' A negative index, any index at or past recCnt, and every index when nothing was
                ' loaded, yields Nothing instead of raising a bound error, so callers must check the
                ' result for Nothing.
                If recCnt > 0 And recIndex >= 0 And recIndex < recCnt Then
                    GetRecordI = AllmSHAMEI(recIndex)
                Else
                    GetRecordI = Nothing
                End If
            End Get
        End Property

        '*****************************************************************************************************************
        '機能: ファンクション
        '引数: 
        '返り: レコードのインデックス（ＮＧ時ー１）
        '機能: 
        '備考: 
        '*****************************************************************************************************************
        Public Function GetRecordPK(ByVal mkcd As Byte, ByVal scd As Short) As Integer
            ' Linear search for the first record whose maker code and name code both match,
            ' returning its array index or -1. For example, with codes (1,5), (1,2), (1,9) loaded
            ' in name order, GetRecordPK(1, 2) returns 1 and GetRecordPK(1, 4) returns -1.
            GetRecordPK = -1        '帰り値初期化
            If recCnt <= 0 Then Exit Function
            Dim recIdx As Integer
            '全てのレコードから該当レコードを検索する
            For recIdx = 0 To recCnt - 1        '配列はゼロスタート
                ' Exit For stops at the first match, so if two rows share a key the one earlier in
                ' name order wins.
                If AllmSHAMEI(recIdx).mMAKER_CD = mkcd And AllmSHAMEI(recIdx).mSHAMEI_CD = scd Then
                    GetRecordPK = recIdx
                    Exit For
                End If
            Next
        End Function

        '内部レコード構造体
        Public Class mmSHAMEI
            ''' <summary>
            ''' One cached name row. Only these four columns are copied from the table, and a fresh
            ''' instance holds zeros and an empty name.
            ''' </summary>
            Public mMAKER_CD As Int16
            Public mSHAMEI_CD As Int16
            Public mSHAMEI_NM As String
            Public mKS_SB As Byte

            '*****************************************************************************************************************
            '機能: コンストラクタ
            '引数: なし
            '戻値: なし
            '機能: 構造体を初期化する
            '備考: 
            '*****************************************************************************************************************
            Public Sub New()
                mMAKER_CD = 0
                mSHAMEI_CD = 0
                mSHAMEI_NM = ""
                mKS_SB = 0
            End Sub
        End Class
    End Class

    ''' <summary>
    ''' One person row held in public fields. Toroku inserts or updates it, Sakujo soft-deletes it
    ''' and Sansho fills it from the table, with mTANTO_CD serving as the key in all three.
    ''' </summary>
    Public Class mstTANTO_Access
        '構造体
        Public mTANTO_CD As Int16
        Public mTANTO_KBN As Byte
        Public mTANTO_NM As String
        Public mKS_SB As Byte
        ''' <summary>
        ''' Date stamp written to KS_YMD by Toroku and Sakujo; it is private and set only in the
        ''' constructor.
        ''' </summary>
        Private mKS_YMD As Int32
        'フィールド定義
        Public Const nTANTO_CD = "TANTO_CD"
        Public Const nTANTO_KBN = "TANTO_KBN"
        Public Const nTANTO_NM = "TANTO_NM"
        Public Const nKS_SB = "KS_SB"
        Public Const nKS_YMD = "KS_YMD"

        Public Sub New()
            mTANTO_CD = 0
            mTANTO_KBN = 0
            mTANTO_NM = ""
            mKS_SB = 0
            ' Format produces an eight-digit year-month-day string and CInt turns it into a number
            ' such as yyyyMMdd; because it is taken once here, a reused object writes its
            ' construction date, not the time of the write.
            mKS_YMD = CInt(Format(Now, "yyyyMMdd"))
        End Sub

        '*****************************************************************************************************************
        '機能: 登録
        '引数: なし
        '返り: True:参照出来た False:参照できずorエラー
        '機能: 
        '備考: 
        '*****************************************************************************************************************
        Public Function Toroku(ByVal torokuFlg As trkFlg) As Boolean
            ' Writes this object to the row with code mTANTO_CD. Whether it inserts, updates or
            ' refuses depends on torokuFlg and on whether the row exists; it returns False on a
            ' refusal, a failed connection or an exception.
            Const instr As String = "担当者マスタ 登録"
            Dim OwnCn As Boolean = False
            Dim rs As ADODB.Recordset
            Dim sql As String
            Try
                Toroku = True

                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        Toroku = False : Exit Function
                    Else
                        OwnCn = True
                    End If
                End If
                ' The query does not filter out deleted rows, so a soft-deleted code still counts
                ' as existing and blocks an Insert with that code.
                sql = "Select * From MSTTANTO Where TANTO_CD=" & mTANTO_CD
                rs = New ADODB.Recordset
                rs.Open(sql, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                ' Decision table: no row with Insert or Auto inserts; no row with Update fails; an
                ' existing live row with Update or Auto updates; an existing deleted row, or any
                ' row with Insert, fails. Any other flag value fails on both paths.
                If rs.EOF Then
                    '既存データなし＝Insert
                    If torokuFlg = trkFlg.torokuInsert Or torokuFlg = trkFlg.torokuAuto Then
                        '登録処理
                        rs.AddNew()
                        rs.Fields(nTANTO_CD).Value = mTANTO_CD
                        rs.Fields(nTANTO_KBN).Value = mTANTO_KBN
                        rs.Fields(nTANTO_NM).Value = mTANTO_NM
                        rs.Fields(nKS_SB).Value = mKS_SB
                        rs.Fields(nKS_YMD).Value = mKS_YMD
                        ' The new row is written under the pessimistic lock taken when the
                        ' recordset was opened.
                        rs.Update()
                    Else
                        Toroku = False
                    End If
                Else
                    If torokuFlg = trkFlg.torokuUpdate Or torokuFlg = trkFlg.torokuAuto Then
                        ' A soft-deleted person cannot be changed through Toroku with any flag, so
                        ' once deleted the code stays deleted.
                        If rs.Fields(nKS_SB).Value = KS_SB_DEL Then
                            Toroku = False
                        Else
                            '更新処理
                            rs.Fields(nTANTO_KBN).Value = mTANTO_KBN
                            ' TANTO_CD is not rewritten, because the row was found by that value.
                            rs.Fields(nTANTO_NM).Value = mTANTO_NM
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
                If OwnCn Then
                    Db_Access.Dbo_Close()
                End If
            Catch ex As Exception
                Call errorCatchDialog(ex, instr)
                If OwnCn Then
                    Db_Access.Dbo_Close()
                End If
                Toroku = False
            End Try
        End Function

        '*****************************************************************************************************************
        '機能: 削除
        '引数: なし
        '返り: True:参照出来た False:参照できずorエラー
        '機能: 
        '備考: 
        '*****************************************************************************************************************
        Public Function Sakujo() As Boolean
            ' Soft-deletes the row with code mTANTO_CD by setting its status to KS_SB_DEL and
            ' stamping mKS_YMD. It returns False only when no row exists or an error occurs.
            Const instr As String = "担当者マスタ 削除"
            Dim OwnCn As Boolean = False
            Dim rs As ADODB.Recordset
            Dim sql As String
            Try
                Sakujo = True

                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        Sakujo = False : Exit Function
                    Else
                        OwnCn = True
                    End If
                End If
                sql = "Select * From MSTTANTO Where TANTO_CD=" & mTANTO_CD
                rs = New ADODB.Recordset
                rs.Open(sql, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                ' Deleted rows are not excluded here, so deleting an already-deleted code succeeds
                ' again and only refreshes its date stamp.
                If rs.EOF Then
                    Sakujo = False
                Else
                    rs.Fields(nKS_SB).Value = KS_SB_DEL         '削除
                    rs.Fields(nKS_YMD).Value = mKS_YMD
                    rs.Update()
                End If

                rs.Close()
                rs = Nothing
                If OwnCn Then
                    Db_Access.Dbo_Close()
                End If
            Catch ex As Exception
                Call errorCatchDialog(ex, instr)
                If OwnCn Then
                    Db_Access.Dbo_Close()
                End If
                Sakujo = False
            End Try
        End Function

        '*****************************************************************************************************************
        '機能: 参照
        '引数: なし
        '返り: True:参照出来た False:参照できずorエラー
        '機能: 
        '備考: 
        '*****************************************************************************************************************
        Public Function Sansho() As sanshoError
            ' Fills mTANTO_KBN, mTANTO_NM and mKS_SB from the live row with code mTANTO_CD, using
            ' the same result codes and connection handling as the name lookup above.
            Const instr As String = "担当者 参照"
            Dim OwnCn As Boolean = False
            Dim rs As ADODB.Recordset
            Dim sql As String
            Sansho = sanshoError.errorNothing
            Try
                If mTANTO_CD < 0 Then
                    Sansho = sanshoError.errorKey
                    Exit Function
                End If

                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        Sansho = sanshoError.errorOther
                        Exit Function
                    Else
                        OwnCn = True
                    End If
                End If
                ' Because deleted rows are excluded, a successful lookup always leaves a status
                ' other than KS_SB_DEL in mKS_SB.
                sql = "Select * From MSTTANTO Where TANTO_CD=" & mTANTO_CD & " And KS_SB<>" & KS_SB_DEL
                rs = New ADODB.Recordset
                rs.Open(sql, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rs.EOF Then
                    Sansho = sanshoError.errorNoData
                Else
                    mTANTO_KBN = rs.Fields(nTANTO_KBN).Value
                    mTANTO_NM = rs.Fields(nTANTO_NM).Value
                    mKS_SB = rs.Fields(nKS_SB).Value
                End If
                rs.Close()
                rs = Nothing
                If OwnCn Then
                    Db_Access.Dbo_Close()
                End If
            Catch ex As Exception
                Call errorCatchDialog(ex, instr)
                If OwnCn Then
                    Db_Access.Dbo_Close()
                End If
                Sansho = sanshoError.errorOther
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Cache of every non-deleted person row, loaded once by the constructor and read through the
    ''' default property or GetRecordPK; unlike the name cache it takes no filter argument and keeps
    ''' its column constants private.
    ''' </summary>
    Public Class mstTANTO_All
        Private AllmTANTO() As mmTANTO          '全レコードを格納する構造体
        Private recCnt As Integer               '上記構造体に格納しているレコード数
        'フィールド定数
        Private Const nTANTO_CD = "TANTO_CD"
        Private Const nTANTO_KBN = "TANTO_KBN"
        Private Const nTANTO_NM = "TANTO_NM"
        Private Const nKS_SB = "KS_SB"
        Private Const nKS_YMD = "KS_YMD"

        '*****************************************************************************************************************
        '機能: コンストラクタ
        '引数: なし
        '戻値: なし
        '機能: 全件レコードセット
        '備考: 
        '*****************************************************************************************************************
        Public Sub New()
            ' The label is passed to the error dialog to show which load failed.
            Const instr As String = "担当者全取得"
            Dim OwnCn As Boolean = False
            Dim rs As ADODB.Recordset
            Dim sql As String
            Dim idx As Integer = 0                  '全件取得レコード配列数

            ReDim AllmTANTO(0)                      'オーバーヘッド考慮し先頭をNULLにしておく
            recCnt = 0
            Try
                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        Exit Sub
                    Else
                        OwnCn = True
                    End If
                End If
                ' Rows are ordered by TANTO_CD, so array index i holds the i-th smallest live
                ' code.
                sql = "Select * From MSTTANTO Where KS_SB<>"
                sql = sql & KS_SB_DEL & " Order By TANTO_CD"
                rs = New ADODB.Recordset
                rs.Open(sql, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Not rs.EOF Then
                    ' As in the name cache, moving to the end lets RecordCount give the full count
                    ' before the array is sized.
                    rs.MoveLast()
                    recCnt = rs.RecordCount
                    ReDim AllmTANTO(recCnt - 1)
                    '全件取得し配列に格納しておく
                    rs.MoveFirst()
                    Do Until rs.EOF
                        AllmTANTO(idx) = New mmTANTO
                        AllmTANTO(idx).mTANTO_CD = rs.Fields(nTANTO_CD).Value
                        AllmTANTO(idx).mTANTO_KBN = rs.Fields(nTANTO_KBN).Value
                        AllmTANTO(idx).mTANTO_NM = rs.Fields(nTANTO_NM).Value
                        AllmTANTO(idx).mKS_SB = rs.Fields(nKS_SB).Value
                        idx = idx + 1
                        rs.MoveNext()
                    Loop
                End If
                rs.Close()
                rs = Nothing

                If OwnCn Then
                    Db_Access.Dbo_Close()
                End If
            Catch ex As Exception
                ' recCnt is reset to zero so a failed load looks empty, and an owned connection is
                ' closed here because this constructor has no Finally block.
                Call errorCatchDialog(ex, instr)
                recCnt = 0
                If OwnCn Then
                    Db_Access.Dbo_Close()
                End If
            End Try
        End Sub

        '*****************************************************************************************************************
        '機能: プロパティ
        '引数: なし
        '返り: 読込テーブルレコード数
        '機能: 
        '備考: 
        '*****************************************************************************************************************
        Public ReadOnly Property mRecordCount() As Integer
            Get
                Return recCnt
            End Get
        End Property

        '*****************************************************************************************************************
        '機能: プロパティ
        '引数: なし
        '返り: 配列レコードデータ
        '機能: 
        '備考: 
        '*****************************************************************************************************************
        Default Public ReadOnly Property GetRecordI(ByVal recIndex As Integer) As mmTANTO
            Get
                ' Any index outside 0 to recCnt-1, and every index when the load found nothing or
                ' failed, returns Nothing.
                If recCnt > 0 And recIndex >= 0 And recIndex < recCnt Then
                    GetRecordI = AllmTANTO(recIndex)
                Else
                    GetRecordI = Nothing
                End If
            End Get
        End Property

        '*****************************************************************************************************************
        '機能: ファンクション
        '引数: 
        '返り: レコードのインデックス（ＮＧ時ー１）
        '機能: 
        '備考: 
        '*****************************************************************************************************************
        Public Function GetRecordPK(ByVal tcd As Short) As Integer
            ' Scans in TANTO_CD order and returns the first index whose code equals tcd, or -1.
            ' For example, with codes 3, 7, 12 loaded, GetRecordPK(7) returns 1 and GetRecordPK(5)
            ' returns -1.
            GetRecordPK = -1        '帰り値初期化
            If recCnt <= 0 Then Exit Function
            Dim recIdx As Integer
            '全てのレコードから該当レコードを検索する
            For recIdx = 0 To recCnt - 1        '配列はゼロスタート
                If AllmTANTO(recIdx).mTANTO_CD = tcd Then
                    GetRecordPK = recIdx
                    Exit For
                End If
            Next
        End Function

        '内部レコード構造体
        Public Class mmTANTO
            ''' <summary>
            ''' One cached person row; KS_YMD is not read into it.
            ''' </summary>
            Public mTANTO_CD As Int16
            Public mTANTO_KBN As Byte
            Public mTANTO_NM As String
            Public mKS_SB As Byte

            '*****************************************************************************************************************
            '機能: コンストラクタ
            '引数: なし
            '戻値: なし
            '機能: 構造体を初期化する
            '備考: 
            '*****************************************************************************************************************
            Public Sub New()
                mTANTO_CD = 0
                mTANTO_KBN = 0
                mTANTO_NM = ""
                mKS_SB = 0
            End Sub
        End Class
    End Class

    '住所
    Partial Public Class mstJUSHO_Access
        ''' <summary>
        ''' String key fields are written into SQL text by the methods below after single quotes are
        ''' doubled, so values that contain quotes still form valid literals.
        ''' </summary>
        Public mJUSHO_CD As String              '住所コード
        Public mJUSHO_CD_OLD As String          '旧住所コード
        Public mYUBIN_NO As String              '郵便番号
        Public mJUSHO_NM1 As String             '住所１
        Public mJUSHO_NM2 As String             '住所２
        Public mKS_SB As Byte                   '削除・正・予備
        ''' <summary>
        ''' Set to the construction date as a yyyyMMdd integer and written to KS_YMD on insert,
        ''' update and delete.
        ''' </summary>
        Private mKS_YMD As Integer              '更新年月日
        Private Const nJUSHO_CD = "JUSHO_CD"
        Private Const nJUSHO_CD_OLD = "JUSHO_CD_OLD"
        Private Const nYUBIN_NO = "YUBIN_NO"
        Private Const nJUSHO_NM1 = "JUSHO_NM1"
        Private Const nJUSHO_NM2 = "JUSHO_NM2"
        Private Const nKS_SB = "KS_SB"
        Private Const nKS_YMD = "KS_YMD"

        '*****************************************************************************************************************
        '機能: コンストラクタ
        '引数: なし
        '戻値: なし
        '機能: 
        '備考: 
        '*****************************************************************************************************************
        Public Sub New()
            mJUSHO_CD = ""
            mJUSHO_CD_OLD = ""
            mYUBIN_NO = ""
            mJUSHO_NM1 = ""
            mJUSHO_NM2 = ""
            mKS_SB = 0
            mKS_YMD = CInt(Format(Now, "yyyyMMdd"))
        End Sub

        '*****************************************************************************************************************
        '機能: 登録（更新）
        '引数: ArgumentCode: flags: リクエスト(trkFlg)
        '返り: ReturnedValue: Boolean: TRUE=OK FALSE=NG
        '機能: 住所マスタ
        '備考: 
        '*****************************************************************************************************************
        Public Function Toroku(ByVal torokuFlg As trkFlg) As Boolean
            ' Writes this address to the row found by both JUSHO_CD and YUBIN_NO, following the
            ' same flag table as the person master except for how deleted rows are treated on
            ' update.
            Const instr As String = "住所マスタ 登録"
            Dim OwnCn As Boolean = False
            Dim rs As ADODB.Recordset
            Dim sql As String
            Try
                Toroku = True

                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        Toroku = False
                        Exit Function
                    Else
                        OwnCn = True
                    End If
                End If
                ' Doubling each single quote keeps a value such as O'Hara inside its quoted
                ' literal: it becomes 'O''Hara'.
                sql = "Select * From MSTJUSHO Where JUSHO_CD='" & Replace(mJUSHO_CD, "'", "''") & "' And YUBIN_NO='" & Replace(mYUBIN_NO, "'", "''") & "'"
                rs = New ADODB.Recordset
                rs.Open(sql, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                ' The row is matched on code and postal number together, so the same code with a
                ' different postal number is seen as missing and Insert or Auto adds another row.
                If rs.EOF Then
                    '既存データなし＝Insert
                    If torokuFlg = trkFlg.torokuInsert Or torokuFlg = trkFlg.torokuAuto Then
                        '登録処理
                        rs.AddNew()
                        rs.Fields(nJUSHO_CD).Value = mJUSHO_CD
                        rs.Fields(nJUSHO_CD_OLD).Value = mJUSHO_CD_OLD
                        rs.Fields(nYUBIN_NO).Value = mYUBIN_NO
                        rs.Fields(nJUSHO_NM1).Value = mJUSHO_NM1
                        rs.Fields(nJUSHO_NM2).Value = mJUSHO_NM2
                        rs.Fields(nKS_SB).Value = mKS_SB
                        rs.Fields(nKS_YMD).Value = mKS_YMD
                        rs.Update()
                    Else
                        Toroku = False
                    End If
                Else
                    '既存データあり＝Update
                    '更新では削除データも更新可能
                    If torokuFlg = trkFlg.torokuUpdate Or torokuFlg = trkFlg.torokuAuto Then
                        ' Only Auto is refused on a deleted row; an explicit Update may overwrite
                        ' a deleted row.
                        If torokuFlg = trkFlg.torokuAuto And rs.Fields(nKS_SB).Value = KS_SB_DEL Then
                            Toroku = False
                        Else
                            '更新処理
                            rs.Fields(nJUSHO_CD).Value = mJUSHO_CD
                            rs.Fields(nJUSHO_CD_OLD).Value = mJUSHO_CD_OLD
                            rs.Fields(nJUSHO_NM1).Value = mJUSHO_NM1
                            rs.Fields(nJUSHO_NM2).Value = mJUSHO_NM2
                            ' Writing mKS_SB here means an Update with a status other than
                            ' KS_SB_DEL restores a deleted row; YUBIN_NO is left unchanged because
                            ' it was part of the match.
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
                If OwnCn Then
                    Db_Access.Dbo_Close()
                End If
            Catch ex As Exception
                Call errorCatchDialog(ex, instr)
                If OwnCn Then
                    Db_Access.Dbo_Close()
                End If
                Toroku = False
            End Try
        End Function

        '*****************************************************************************************************************
        '機能: 削除
        '引数: なし
        '返り: True:参照出来た False:参照できずorエラー
        '機能: 
        '備考: 
        '*****************************************************************************************************************
        Public Function Sakujo() As Boolean
            ' Soft-deletes an address by code alone, setting KS_SB to KS_SB_DEL and stamping the
            ' date; it returns False when the code is not found or an error occurs.
            Const instr As String = "住所マスタ 削除"
            Dim OwnCn As Boolean = False
            Dim rs As ADODB.Recordset
            Dim sql As String
            Try
                Sakujo = True

                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        Sakujo = False : Exit Function
                    Else
                        OwnCn = True
                    End If
                End If
                ' Unlike Toroku, the postal number is not part of this match; if several rows
                ' share the code, only the first row returned, where the recordset is positioned,
                ' is marked.
                sql = "Select * From MSTJUSHO Where JUSHO_CD='" & Replace(mJUSHO_CD, "'", "''") & "'"
                rs = New ADODB.Recordset
                rs.Open(sql, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                If rs.EOF Then
                    Sakujo = False
                Else
                    ' Update affects only the current row of the recordset.
                    rs.Fields(nKS_SB).Value = KS_SB_DEL         '削除
                    rs.Fields(nKS_YMD).Value = mKS_YMD
                    rs.Update()
                End If

                rs.Close()
                rs = Nothing
                If OwnCn Then
                    Db_Access.Dbo_Close()
                End If
            Catch ex As Exception
                Call errorCatchDialog(ex, instr)
                If OwnCn Then
                    Db_Access.Dbo_Close()
                End If
                Sakujo = False
            End Try
        End Function

        '*****************************************************************************************************************
        '機能: 参照
        '引数: なし
        '返り: True:参照出来た False:参照できずorエラー
        '機能: 
        '備考: 
        '*****************************************************************************************************************
        Public Function Sansho() As sanshoError
            ' Fills the address fields from the row with code mJUSHO_CD, using the first row
            ' returned when several share the code.
            Const instr As String = "住所マスタ 参照"
            Dim OwnCn As Boolean = False
            Dim rs As ADODB.Recordset
            Dim sql As String
            Sansho = sanshoError.errorNothing
            Try
                ' An empty code gives errorKey before any connection is made.
                If mJUSHO_CD.Length = 0 Then
                    Sansho = sanshoError.errorKey
                    Exit Function
                End If

                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then
                        Sansho = sanshoError.errorOther
                        Exit Function
                    Else
                        OwnCn = True
                    End If
                End If
                sql = "Select * From MSTJUSHO Where JUSHO_CD='" & Replace(mJUSHO_CD, "'", "''") & "'"            '削除データも参照可能にして表示制御する
                rs = New ADODB.Recordset
                rs.Open(sql, Db_Access.Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' When nothing is found, the fields keep their earlier values and the result is
                ' errorNoData.
                If rs.EOF Then
                    Sansho = sanshoError.errorNoData
                Else
                    mJUSHO_CD_OLD = rs.Fields(nJUSHO_CD_OLD).Value
                    mYUBIN_NO = rs.Fields(nYUBIN_NO).Value
                    mJUSHO_NM1 = rs.Fields(nJUSHO_NM1).Value
                    mJUSHO_NM2 = rs.Fields(nJUSHO_NM2).Value
                    mKS_SB = rs.Fields(nKS_SB).Value
                    ' A deleted row still fills every field, but the result is errorDelData
                    ' instead of errorNothing, so callers can show the data while treating it as
                    ' deleted.
                    If mKS_SB = KS_SB_DEL Then Sansho = sanshoError.errorDelData
                End If
                rs.Close()
                rs = Nothing
                If OwnCn Then
                    Db_Access.Dbo_Close()
                End If
            Catch ex As Exception
                Call errorCatchDialog(ex, instr)
                If OwnCn Then
                    Db_Access.Dbo_Close()
                End If
                Sansho = sanshoError.errorOther
            End Try
        End Function

    End Class


End Class
