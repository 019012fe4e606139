' Holds ADODB-based record classes for the address, name, parts and work master tables, all nested
' in the partial class mstAccessCommon. Each access object keeps one row's columns in public
' fields. The caller sets the key fields and then calls Sansho to load a row, Toroku to insert or
' update it, or Sakujo to mark it deleted. Each method connects through Dbo_Connect only when the
' shared connection Cn is Nothing, and afterwards closes only a connection it opened, so a caller
' that holds Cn open keeps it across calls. Errors go to errorCatchDialog and come back as False
' or errorOther, and mstMEISHO_All loads one name category into an array for lookup by index or by
' key.
Option Explicit On

Imports ADODB

Partial Public Class mstAccessCommon
    ''' <summary>
    ''' 住所テーブルへのアクセス。
    ''' </summary>
    Partial Public Class mstJUSHO_Access

        ''住所マスタテーブルの参照処理
        Public Function Sansho2() As sanshoError
            ' mConnect records whether this call opened Cn itself. Only then is Dbo_Close called,
            ' on both the normal path and the error path, so a connection the caller opened stays
            ' open.
            Dim mConnect As Boolean = False
            Dim SqlTxt As String
            Dim Rs_JUSHO As Recordset
            Try
                ' The result starts as errorNothing, and each branch below replaces it only when
                ' something goes wrong.
                Sansho2 = sanshoError.errorNothing
                ' Both key parts must be non-empty before any query runs. A key field holding
                ' Nothing throws on Length, and the Catch turns that into errorOther.
                If mJUSHO_CD.Length = 0 Then
                    Sansho2 = sanshoError.errorKey
                ElseIf mYUBIN_NO.Length = 0 Then
                    Sansho2 = sanshoError.errorKey
                Else
                    If Cn Is Nothing Then
                        If Not Dbo_Connect() Then
                            Sansho2 = sanshoError.errorOther
                            Exit Function
                        End If
                        mConnect = True
                    End If
                    ' Each key value has its single quotes doubled, so a quote inside a key cannot
                    ' end the SQL string literal early. A row must match both the code and the
                    ' postal number.
                    SqlTxt = "Select * From MSTJUSHO" & " Where " & _
                        "JUSHO_CD='" & Replace(mJUSHO_CD, "'", "''") & "' And " & _
                        "YUBIN_NO ='" & Replace(mYUBIN_NO, "'", "''") & "'"
                    Rs_JUSHO = New Recordset
                    Rs_JUSHO.Open(SqlTxt, Cn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

                    If Rs_JUSHO.EOF Then
                        Sansho2 = sanshoError.errorNoData
                    Else
                        '項目の取得
                        mJUSHO_CD_OLD = Rs_JUSHO.Fields(nJUSHO_CD_OLD).Value
                        ' The postal number is overwritten with the stored value, so after the
                        ' call the fields show the database copy.
                        mYUBIN_NO = Rs_JUSHO.Fields(nYUBIN_NO).Value
                        mJUSHO_NM1 = Rs_JUSHO.Fields(nJUSHO_NM1).Value
                        mJUSHO_NM2 = Rs_JUSHO.Fields(nJUSHO_NM2).Value
                        mKS_SB = Rs_JUSHO.Fields(nKS_SB).Value
                        ' A logically deleted row still fills every field. The caller can tell it
                        ' apart only by the errorDelData result.
                        If mKS_SB = KS_SB_DEL Then
                            Sansho2 = sanshoError.errorDelData
                        End If
                    End If
                    Rs_JUSHO.Close()
                    Rs_JUSHO = Nothing

                    ' This line is reached only after the recordset has been closed, so the
                    ' connection is never closed under an open recordset on this path.
                    If mConnect Then Call Dbo_Close()
                End If
            Catch oExcept As Exception
                errorCatchDialog(oExcept, "")
                If mConnect Then Call Dbo_Close()
                ' Any exception, including one from Open or from reading a field, ends as
                ' errorOther.
                Sansho2 = sanshoError.errorOther
            End Try

        End Function

    End Class

    ''' <summary>
    ''' 名称マスタテーブルへのアクセス。
    ''' </summary>
    Public Class mstMEISHO_Access
        ''' <summary>
        ''' The category and the code together form the row key used by every query in this class.
        ''' </summary>
        Public mMEISHO_KBN As Byte          '名称区分
        Public mMEISHO_CD As Short              '名称コード
        Public mMEISHO_YOMI As String           '読み
        Public mMEISHO As String                '名称
        Public mKS_SB As Byte                   '削除区分
        ''' <summary>
        ''' Set once in the constructor to the yyyyMMdd text of the current day, stored as an
        ''' Integer. Every later Toroku or Sakujo on the same instance writes that day, not the day
        ''' of the call.
        ''' </summary>
        Private mKS_YMD As Integer              '更新ＹＭＤ（VB6User定義）

        Private Const nMEISHO_KBN = "MEISHO_KBN"
        Private Const nMEISHO_CD = "MEISHO_CD"
        Private Const nMEISHO_YOMI = "MEISHO_YOMI"
        Private Const nMEISHO = "MEISHO"
        Private Const nKS_SB = "KS_SB"
        Private Const nKS_YMD = "KS_YMD"

        ''' <summary>
        ''' This is a field rather than a local because MEISHO_UPDATE writes through it. It is open
        ''' only between Open and Close inside Toroku, Sakujo and Sansho.
        ''' </summary>
        Private Rs_MEI As Recordset

        Public Sub New()
            mMEISHO_KBN = 0
            mMEISHO_CD = 0
            mMEISHO_YOMI = ""
            mMEISHO = ""
            mKS_SB = 0
            mKS_YMD = Format(Now, "yyyyMMdd")
        End Sub

        '名称マスタの登録処理
        Public Function Toroku(ByVal torokuFlg As trkFlg) As Boolean
            ' torokuInsert only adds a missing row, torokuUpdate only changes an existing row, and
            ' torokuAuto does whichever one applies. For example, torokuInsert with a key that
            ' already exists returns False and writes nothing, while torokuAuto with the same key
            ' updates the row.
            Dim mConnect As Boolean = False
            Dim SQLtxt As String

            Try
                ' Toroku starts as True. Each branch that writes nothing sets it to False, so True
                ' means a row was added or changed.
                Toroku = True

                If Cn Is Nothing Then
                    '接続状態判定
                    If Not Dbo_Connect() Then
                        Toroku = False
                        Exit Function
                    End If
                    mConnect = True
                End If

                '該当レコードの取得
                SQLtxt = "Select * From MSTMEISHO Where MEISHO_KBN=" & mMEISHO_KBN & " And " & _
                    " MEISHO_CD=" & mMEISHO_CD
                Rs_MEI = New Recordset
                Rs_MEI.Open(SQLtxt, Cn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

                '該当レコード無り ?
                If Rs_MEI.EOF Then
                    '新規レコード登録？
                    If torokuFlg = trkFlg.torokuInsert Or torokuFlg = trkFlg.torokuAuto Then
                        '----------------------------------
                        '   新規レコード作成
                        '----------------------------------
                        Rs_MEI.AddNew()
                        '----------------------------------------------
                        '   登録キー項目の設定
                        '----------------------------------------------
                        Rs_MEI.Fields(nMEISHO_KBN).Value = mMEISHO_KBN
                        ' The key columns are written only for a new row. An update leaves the key
                        ' as it was found.
                        Rs_MEI.Fields(nMEISHO_CD).Value = mMEISHO_CD

                        ' MEISHO_UPDATE fills the remaining columns and commits the pending
                        ' AddNew.
                        Call MEISHO_UPDATE()        '名称マスタの更新登録処理

                    Else
                        Toroku = False
                    End If

                    '該当レコード有り 
                Else
                    If torokuFlg = trkFlg.torokuUpdate Or torokuFlg = trkFlg.torokuAuto Then
                        '----------------------------------------------
                        '   該当キーの削除データでないか判定
                        '----------------------------------------------
                        If Rs_MEI.Fields(nKS_SB).Value = KS_SB_DEL Then
                            ' A row already marked deleted is not revived. The call returns False
                            ' and the row is left unchanged.
                            Toroku = False
                        Else
                            Call MEISHO_UPDATE()        '名称マスタの更新登録処理
                        End If

                    Else
                        Toroku = False
                    End If

                End If
                Rs_MEI.Close()
                Rs_MEI = Nothing
                If mConnect Then Call Dbo_Close()
            Catch oExcept As Exception
                errorCatchDialog(oExcept, "")
                Call Rs_Close(Rs_MEI)
                If mConnect Then Call Dbo_Close()
                Toroku = False
            End Try
        End Function

        ''' <summary>
        ''' Needs Rs_MEI to be open and on the row to be written, either just after AddNew or on the
        ''' row that was found. Nothing here checks that, so the calling order inside Toroku is what
        ''' makes it work.
        ''' </summary>
        Sub MEISHO_UPDATE()
            Rs_MEI.Fields(nMEISHO_YOMI).Value = mMEISHO_YOMI
            Rs_MEI.Fields(nMEISHO).Value = mMEISHO
            ' KS_SB is copied from the field. Saving with mKS_SB equal to KS_SB_DEL therefore
            ' marks the row deleted, the same as Sakujo would.
            Rs_MEI.Fields(nKS_SB).Value = mKS_SB
            Rs_MEI.Fields(nKS_YMD).Value = mKS_YMD
            Rs_MEI.Update()

        End Sub

        '削除ＳＢ:等の状態変更の処理
        Public Function Sakujo() As Boolean
            ' The row is found by category and code, and deleted rows are not filtered out.
            ' Calling Sakujo on a row that is already flagged flags it again and returns True.
            Dim mConnect As Boolean = False
            Dim SQL As String
            Try
                Sakujo = True
                'オープン処理
                If Cn Is Nothing Then
                    '接続状態判定
                    If Not Dbo_Connect() Then
                        Sakujo = False
                        Exit Function
                    End If
                    mConnect = True
                End If
                '該当データの取得
                SQL = "Select * From MSTMEISHO" & " Where " & _
                    "MEISHO_KBN=" & mMEISHO_KBN & " And " & _
                    " MEISHO_CD=" & mMEISHO_CD
                Rs_MEI = New Recordset
                Rs_MEI.Open(SQL, Cn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                '該当データ無無し?
                If Rs_MEI.EOF Then
                    Sakujo = False
                ElseIf mMEISHO_KBN = 2 Then
                    '履歴　完全削除
                    Rs_MEI.Delete(AffectEnum.adAffectCurrent)
                Else
                    ' Rows in category 2 are removed with Delete on the current row. Any other
                    ' category keeps the row and sets KS_SB to KS_SB_DEL, with this instance's
                    ' stamped date. After that, Sansho and mstMEISHO_All no longer return the row.
                    Rs_MEI.Fields(nKS_SB).Value = KS_SB_DEL
                    Rs_MEI.Fields(nKS_YMD).Value = mKS_YMD
                    Rs_MEI.Update()
                End If
                Rs_MEI.Close()
                Rs_MEI = Nothing
                If mConnect Then Call Dbo_Close()
            Catch oExcept As Exception
                errorCatchDialog(oExcept, "")
                If mConnect Then Call Dbo_Close()
                Sakujo = False
            End Try
        End Function

        '単一キーによる参照処理
        Public Function Sansho() As sanshoError
            ' The lookup returns errorKey, errorNoData, errorOther or errorNothing. Only on
            ' errorNothing are the reading, the name and KS_SB copied into the fields.
            Dim mConnect As Boolean = False
            Dim SQL As String
            Try
                Sansho = sanshoError.errorNothing
                ' The category is a Byte, so only a negative code can produce errorKey here.
                If mMEISHO_KBN < 0 Or mMEISHO_CD < 0 Then
                    Sansho = sanshoError.errorKey
                Else
                    If Cn Is Nothing Then
                        '接続状態判定
                        If Not Dbo_Connect() Then
                            Sansho = sanshoError.errorOther
                            Exit Function
                        End If
                        mConnect = True
                    End If
                    '該当レコード取得
                    SQL = "Select * From MSTMEISHO" & " Where " & _
                                "MEISHO_KBN=" & mMEISHO_KBN & " And " & _
                                " MEISHO_CD=" & mMEISHO_CD & " And" & _
                                " KS_SB<>" & KS_SB_DEL
                    ' The query excludes rows whose KS_SB equals KS_SB_DEL, so a deleted row gives
                    ' errorNoData here. The parts lookup behaves differently and returns
                    ' errorDelData for a deleted row.
                    Rs_MEI = New Recordset
                    Rs_MEI.Open(SQL, Cn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

                    If Rs_MEI.EOF Then
                        Sansho = sanshoError.errorNoData
                    Else
                        '変数へデータを移す
                        mMEISHO_YOMI = Rs_MEI.Fields(nMEISHO_YOMI).Value
                        mMEISHO = Rs_MEI.Fields(nMEISHO).Value
                        ' Because of the filter in the query, the value loaded here is never
                        ' KS_SB_DEL.
                        mKS_SB = Rs_MEI.Fields(nKS_SB).Value

                    End If
                    Rs_MEI.Close()
                    Rs_MEI = Nothing
                    If mConnect Then Call Dbo_Close()
                End If
            Catch oExcept As Exception
                errorCatchDialog(oExcept, "")
                If mConnect Then Call Dbo_Close()
                Sansho = sanshoError.errorOther
            End Try
        End Function
    End Class

    ''' <summary>
    ''' 名称マスタレコードを取得する。
    ''' </summary>
    ''' <remarks>
    ''' 1)該当区分を読み込むclassを作成してください。
    '''   Dim varAry as New mstMEISHO_All(2)
    ''' 2)読み込んだクラスをワークとして名称の利用先
    '''    ＣＯＭＢＯボックスでも意味あり。
    '''    単一検索WHERE（名称コード＝？）
    ''' </remarks>
    Public Class mstMEISHO_All
        ''' <summary>
        ''' 名称マスタ用配列
        ''' </summary>
        Private AllmMEISHO() As mmMEISHO


        ''' <summary>
        ''' レコード数
        ''' </summary>
        Private recCnt As Integer

        ''' <summary>
        ''' These are the same column names used by mstMEISHO_Access, repeated here because that
        ''' class keeps its constants private.
        ''' </summary>
        Private Const nMEISHO_KBN = "MEISHO_KBN"
        Private Const nMEISHO_CD = "MEISHO_CD"
        Private Const nMEISHO_YOMI = "MEISHO_YOMI"
        Private Const nMEISHO = "MEISHO"
        Private Const nKS_SB = "KS_SB"
        Private Const nKS_YMD = "KS_YMD"

        '名称マスタの全レコード参照処理
        Public Sub New(ByVal mkbn As Byte)
            ' The array always exists and recCnt stays 0 until a read succeeds. A failed
            ' connection leaves the object empty, with no error shown.
            Dim mConnect As Boolean = False
            Dim mPos As Integer = 0       '配列を増やすための数量（マスタ）
            ' ReDim(0) leaves one slot that holds Nothing. The indexer and GetRecordPK go through
            ' recCnt, so that slot is never handed out.
            ReDim AllmMEISHO(0)         '配列の初期値を０とする
            recCnt = 0
            Dim Rs_MEI As Recordset
            Dim SQL As String

            Try
                If Cn Is Nothing Then
                    '接続状態判定
                    If Not Dbo_Connect() Then
                        Exit Sub
                    End If
                    mConnect = True
                End If
                '該当データの取得
                SQL = "Select * From MSTMEISHO Where MEISHO_KBN=" & mkbn & _
                    " And KS_SB<>" & KS_SB_DEL & _
                    " Order By MEISHO_CD"
                ' The query returns only rows of the requested category that are not deleted,
                ' sorted by code. Array index order therefore follows ascending code.
                Rs_MEI = New Recordset
                Rs_MEI.Open(SQL, Cn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                If Not Rs_MEI.EOF Then
                    ' RecordCount is read with the cursor at the end of the set, and it sizes the
                    ' array exactly. For example, 3 rows give ReDim(2), which means indexes 0 to
                    ' 2.
                    Rs_MEI.MoveLast()
                    recCnt = Rs_MEI.RecordCount

                    ReDim AllmMEISHO(recCnt - 1)

                    ' The cursor goes back to the first row so that the copy loop visits every row
                    ' in code order.
                    Rs_MEI.MoveFirst()
                    Do Until Rs_MEI.EOF
                        ' Each row gets a fresh holder. mPos moves forward in step with MoveNext,
                        ' so it ends equal to recCnt.
                        AllmMEISHO(mPos) = New mmMEISHO

                        AllmMEISHO(mPos).mMEISHO_KBN = Rs_MEI.Fields(nMEISHO_KBN).Value
                        AllmMEISHO(mPos).mMEISHO_CD = Rs_MEI.Fields(nMEISHO_CD).Value
                        AllmMEISHO(mPos).mMEISHO_YOMI = Rs_MEI.Fields(nMEISHO_YOMI).Value
                        AllmMEISHO(mPos).mMEISHO = Rs_MEI.Fields(nMEISHO).Value
                        AllmMEISHO(mPos).mKS_SB = Rs_MEI.Fields(nKS_SB).Value

                        mPos = mPos + 1
                        Rs_MEI.MoveNext()

                    Loop
                End If
                Rs_MEI.Close()
                Rs_MEI = Nothing
                If mConnect Then Call Dbo_Close()

            Catch oExcept As Exception
                errorCatchDialog(oExcept, "")
                ' On an error, recCnt is reset to 0. The indexer and GetRecordPK then treat the
                ' list as empty, even if some slots were already filled.
                recCnt = 0
                If mConnect Then Call Dbo_Close()

            End Try

        End Sub

        ''' <summary>
        ''' The number of rows loaded. It is 0 after an empty result, a failed connection or an
        ''' error.
        ''' </summary>
        Public ReadOnly Property mRecordCount() As Integer
            Get
                Return recCnt
            End Get

        End Property

        Default Public ReadOnly Property GetRecordI(ByVal recIndex As Integer) As mmMEISHO
            Get
                ' A negative index, or one at or past the count, gives Nothing rather than an
                ' out-of-range error.
                ' An empty list always gives Nothing.
                If recCnt > 0 And recIndex >= 0 And recIndex < recCnt Then
                    Return AllmMEISHO(recIndex)
                Else
                    Return Nothing
                End If

            End Get
        End Property

        ''キーによるデータの位置取得処理
        Public Function GetRecordPK(ByVal nkbn As Byte, ByVal ncd As Short) As Integer
            ' A linear scan from index 0 that returns the first index whose category and code both
            ' match, or -1 otherwise. For a list loaded for category 3 holding codes 1, 5 and 9,
            ' GetRecordPK(3, 5) gives 1. GetRecordPK(4, 5) gives -1, because every loaded row has
            ' category 3.
            GetRecordPK = -1
            If recCnt <= 0 Then
                'ー１を戻す
            Else
                Dim I As Integer
                For I = 0 To recCnt - 1
                    If AllmMEISHO(I).mMEISHO_KBN = nkbn And _
                       AllmMEISHO(I).mMEISHO_CD = ncd Then
                        GetRecordPK = I
                        Exit For
                    End If
                Next
            End If
        End Function


        '内部クラス　mmMEISHO
        Public Class mmMEISHO

            ''' <summary>
            ''' A plain value holder for one name row. It has no database access of its own and is
            ''' filled only by the mstMEISHO_All constructor.
            ''' </summary>
            Public mMEISHO_KBN As Byte          '名称区分
            Public mMEISHO_CD As Short          '名称コード
            Public mMEISHO_YOMI As String       '読み
            Public mMEISHO As String            '名称
            Public mKS_SB As Byte               '削除ＳＢ
            Public Sub New()
                mMEISHO_KBN = 0
                mMEISHO_CD = 0
                mMEISHO_YOMI = ""
                mMEISHO = ""
                mKS_SB = 0
            End Sub
        End Class

    End Class

    ''' <summary>
    ''' 部品テーブルへのアクセス。
    ''' </summary>
    Public Class mstBUHIN_Access
        ''' <summary>
        ''' BUHIN_CD alone is the row key for every query in this class.
        ''' </summary>
        Public mBUHIN_CD As Short               '部品コード
        Public mBUHIN_KBN As Byte               '部品区分
        Public mBUHIN_NM As String              '部品名
        Public mUNIT As String                  '単位
        Public mBUHIN_TNK As Integer            '部品単価
        Public mSHUKEI_KBN As Byte              '集計区分
        Public mKS_SB As Byte                   '削除ＳＢ
        ''' <summary>
        ''' Stamped once at construction in the same way as in the name class. Later saves reuse
        ''' that day.
        ''' </summary>
        Private mKS_YMD As Integer              '更新ＹＭＤ（VB6User定義）

        Private Const nBUHIN_CD = "BUHIN_CD"
        Private Const nBUHIN_KBN = "BUHIN_KBN"
        Private Const nBUHIN_NM = "BUHIN_NM"
        Private Const nUNIT = "UNIT"
        Private Const nBUHIN_TNK = "BUHIN_TNK"
        Private Const nSHUKEI_KBN = "SHUKEI_KBN"
        Private Const nKS_SB = "KS_SB"
        Private Const nKS_YMD = "KS_YMD"

        ''' <summary>
        ''' BHKBN_NM and BHKBN_CD are parallel lists split by "|", with 12 entries each, and the nth
        ''' name pairs with the nth code. For example, ブレーキ is the 7th name, so it pairs with "7".
        ''' The full-width commas inside the 2nd entry belong to the name and are not separators.
        ''' </summary>
        Public Const BHKBN_NM As String = "エンジン全体|ルブリケーション，クーリング，フューエル|エンジン・エレクトリカル|パワートレーン|アクセル＆サスペンション|ステアリング|ブレーキ|ボデー・エレクトリカル|フレーム＆ボデー|油脂|用品|その他"
        Public Const BHKBN_CD As String = "1|2|3|4|5|6|7|8|9|10|11|12"

        Public Sub New()
            mBUHIN_CD = 0
            mBUHIN_KBN = 0
            mBUHIN_NM = ""
            mUNIT = ""
            mBUHIN_TNK = 0
            mSHUKEI_KBN = 0
            mKS_SB = 0
            mKS_YMD = Format(Now, "yyyyMMdd")
        End Sub

        '部品マスタの登録処理
        Public Function Toroku(ByVal torokuFlg As trkFlg) As Boolean
            ' Follows the same flag rules as the name class: insert only when the row is missing,
            ' update only when it exists and is not deleted, and torokuAuto does either. A False
            ' result means nothing was written.
            Dim mConnect As Boolean = False
            Dim SQLtxt As String
            Dim Rs_BUH As ADODB.Recordset

            Try
                Toroku = True
                If Cn Is Nothing Then
                    '接続状態判定
                    If Not Dbo_Connect() Then
                        Toroku = False
                        Exit Function
                    End If
                    mConnect = True
                End If
                '該当レコードの取得
                SQLtxt = "Select * From MSTBUHIN" & " Where " & _
                    "BUHIN_CD=" & mBUHIN_CD
                Rs_BUH = New ADODB.Recordset
                Rs_BUH.Open(SQLtxt, Cn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

                '該当レコード無り ?
                If Rs_BUH.EOF Then
                    '新規レコード登録？
                    If torokuFlg = trkFlg.torokuInsert Or torokuFlg = trkFlg.torokuAuto Then
                        '----------------------------------
                        '   新規レコード作成
                        '----------------------------------
                        Rs_BUH.AddNew()
                        '----------------------------------------------
                        '   登録キー項目の設定
                        '----------------------------------------------
                        Rs_BUH.Fields(nBUHIN_CD).Value = mBUHIN_CD
                        ' On insert, every column is written straight from the fields, and Update
                        ' commits the new row.
                        Rs_BUH.Fields(nBUHIN_KBN).Value = mBUHIN_KBN
                        Rs_BUH.Fields(nBUHIN_NM).Value = mBUHIN_NM
                        Rs_BUH.Fields(nUNIT).Value = mUNIT
                        Rs_BUH.Fields(nBUHIN_TNK).Value = mBUHIN_TNK
                        Rs_BUH.Fields(nSHUKEI_KBN).Value = mSHUKEI_KBN
                        Rs_BUH.Fields(nKS_SB).Value = mKS_SB
                        Rs_BUH.Fields(nKS_YMD).Value = mKS_YMD
                        Rs_BUH.Update()
                    Else
                        Toroku = False
                    End If

                    '該当レコード有り 
                Else
                    If torokuFlg = trkFlg.torokuUpdate Or torokuFlg = trkFlg.torokuAuto Then
                        '----------------------------------------------
                        '   該当キーの削除データでないか判定
                        '----------------------------------------------
                        If Rs_BUH.Fields(nKS_SB).Value = KS_SB_DEL Then
                            Toroku = False
                            '----------------------------------------------
                            '　更新処理
                            '----------------------------------------------
                        Else
                            ' On update, every column except BUHIN_CD is rewritten. This includes
                            ' KS_SB, which can mark the row deleted if mKS_SB holds KS_SB_DEL.
                            Rs_BUH.Fields(nBUHIN_KBN).Value = mBUHIN_KBN
                            Rs_BUH.Fields(nBUHIN_NM).Value = mBUHIN_NM
                            Rs_BUH.Fields(nUNIT).Value = mUNIT
                            Rs_BUH.Fields(nBUHIN_TNK).Value = mBUHIN_TNK
                            Rs_BUH.Fields(nSHUKEI_KBN).Value = mSHUKEI_KBN
                            Rs_BUH.Fields(nKS_SB).Value = mKS_SB
                            Rs_BUH.Fields(nKS_YMD).Value = mKS_YMD
                            Rs_BUH.Update()
                        End If
                    Else
                        Toroku = False
                    End If

                End If
                Rs_BUH.Close()
                Rs_BUH = Nothing
                If mConnect Then Call Dbo_Close()
            Catch oExcept As Exception
                errorCatchDialog(oExcept, "")
                If mConnect Then Call Dbo_Close()
                Toroku = False
            End Try
        End Function

        '部品マスタの削除処理
        Public Function Sakujo() As Boolean
            ' Deletion is always logical. The row stays in the table with KS_SB set to KS_SB_DEL,
            ' and a row that is already deleted is flagged again with a True result.
            Dim mConnect As Boolean = False
            Dim SQL As String
            Dim Rs_BUH As ADODB.Recordset
            Try
                Sakujo = True
                'オープン処理
                If Cn Is Nothing Then
                    '接続状態判定
                    If Not Dbo_Connect() Then
                        Sakujo = False
                        Exit Function
                    End If
                    mConnect = True
                End If
                '該当データの取得
                SQL = "Select * From MSTBUHIN" & " Where " & _
                    "BUHIN_CD=" & mBUHIN_CD
                Rs_BUH = New ADODB.Recordset
                Rs_BUH.Open(SQL, Cn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                '該当データ無無し?
                If Rs_BUH.EOF Then
                    Sakujo = False
                Else
                    Rs_BUH.Fields(nKS_SB).Value = KS_SB_DEL
                    Rs_BUH.Fields(nKS_YMD).Value = mKS_YMD
                    Rs_BUH.Update()
                End If
                Rs_BUH.Close()
                Rs_BUH = Nothing
                If mConnect Then Call Dbo_Close()
            Catch oExcept As Exception
                errorCatchDialog(oExcept, "")
                If mConnect Then Call Dbo_Close()
                Sakujo = False
            End Try
        End Function

        '単一キーによる参照処理
        Public Function Sansho() As sanshoError
            ' Nothing filters out deleted rows here. A deleted part still fills all the fields and
            ' returns errorDelData, where the name lookup would return errorNoData.
            Dim mConnect As Boolean = False
            Dim SQL As String
            Dim Rs_BUHIN As ADODB.Recordset
            Try
                Sansho = sanshoError.errorNothing
                ' The code is a Short, so only a negative value gives errorKey. A code of 0 is
                ' still looked up.
                If mBUHIN_CD < 0 Then
                    Sansho = sanshoError.errorKey
                Else
                    If Cn Is Nothing Then
                        '接続状態判定
                        If Not Dbo_Connect() Then
                            Sansho = sanshoError.errorOther
                            Exit Function
                        End If
                        mConnect = True
                    End If
                    '該当レコード取得
                    SQL = "Select * From MSTBUHIN Where BUHIN_CD=" & mBUHIN_CD
                    Rs_BUHIN = New ADODB.Recordset
                    Rs_BUHIN.Open(SQL, Cn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

                    If Rs_BUHIN.EOF Then
                        Sansho = sanshoError.errorNoData
                    Else
                        '変数へデータを移す
                        mBUHIN_KBN = Rs_BUHIN.Fields(nBUHIN_KBN).Value
                        mBUHIN_NM = Rs_BUHIN.Fields(nBUHIN_NM).Value
                        mUNIT = Rs_BUHIN.Fields(nUNIT).Value
                        mBUHIN_TNK = Rs_BUHIN.Fields(nBUHIN_TNK).Value
                        mSHUKEI_KBN = Rs_BUHIN.Fields(nSHUKEI_KBN).Value
                        mKS_SB = Rs_BUHIN.Fields(nKS_SB).Value

                        If mKS_SB = KS_SB_DEL Then
                            Sansho = sanshoError.errorDelData
                        End If
                    End If
                    Rs_BUHIN.Close()
                    Rs_BUHIN = Nothing

                    If mConnect Then Call Dbo_Close()
                End If
            Catch oExcept As Exception
                errorCatchDialog(oExcept, "")
                If mConnect Then Call Dbo_Close()
                Sansho = sanshoError.errorOther
            End Try

        End Function

    End Class

    ''' <summary>
    ''' 作業テーブルへのアクセス。
    ''' </summary>
    Partial Public Class mstSAGYO_Access
        ''' <summary>
        ''' The code and its branch number sit with seven name columns, KS_SB and a list of part
        ''' items, and all of them start empty in the constructor.
        ''' </summary>
        Public mSAGYO_CD As Short                               '作業コード
        Public mSAGYO_EDA As Byte                               '作業コード枝番
        Public mSAGYO_NM1 As String                             '作業名1
        Public mSAGYO_NM2 As String                             '作業名2
        Public mSAGYO_NM3 As String                             '作業名3
        Public mSAGYO_NM4 As String                             '作業名4
        Public mSAGYO_NM5 As String                             '作業名5
        Public mSAGYO_NM6 As String                             '作業名6
        Public mSAGYO_NM7 As String                             '作業名7
        Public mUNIT As String                                  '単位 廃止
        Public mKS_SB As Byte                                   '削除ＳＢ
        Private mKS_YMD As Integer                              '更新ＹＭＤ（VB6User定義）
        Public mSAGYO_ITEM_CNT As Byte                          '作業部品テーブルレコード数
        ''' <summary>
        ''' Holds the item rows for this work record. mSAGYO_ITEM_CNT, not the array length, gives
        ''' how many entries are in use.
        ''' </summary>
        Public mSAGYO_ITEM() As T_mstSAGYOi                     '作業部品データ 
        ''' <summary>
        ''' The fixed upper bound of 30 on the number of item rows one work record carries.
        ''' </summary>
        Public Const MAX_SAGYO_ITEM As Byte = 30                '作業部品数　SAGYO_ITEM = MAX_SAGYO_ITEM

#Region "テーブル項目"
#End Region
#Region "項目テーブル"

#End Region
        Public Sub New()
            mSAGYO_CD = 0
            mSAGYO_EDA = 0
            mSAGYO_NM1 = ""
            mSAGYO_NM2 = ""
            mSAGYO_NM3 = ""
            mSAGYO_NM4 = ""
            mSAGYO_NM5 = ""
            mSAGYO_NM6 = ""
            mSAGYO_NM7 = ""
            mUNIT = ""
            mKS_SB = 0
            ' Stamped once at construction as the yyyyMMdd text of the current day, stored as an
            ' Integer.
            mKS_YMD = Format(Now, "yyyyMMdd")
            mSAGYO_ITEM_CNT = 0
            ' ReDim(0) leaves a single slot holding Nothing, while mSAGYO_ITEM_CNT = 0 says that
            ' no items are in use yet.
            ReDim mSAGYO_ITEM(0)
        End Sub

    End Class

End Class
