' Reads, writes and deletes single rows of two master tables through ADO recordsets, with one
' nested class per table. MSTSHIRUI rows are keyed by KATA_NO, RUI_NO and SHIRUI_EDA_NO, and
' MSTSHAMEI rows by MAKER_CD and SHAMEI_CD. A caller fills the public m-fields with the key, and
' with the data for writes. It then calls a method that opens a keyset, pessimistically locked
' recordset on the shared Db_Access.Cn connection. Each method connects only when Db_Access.Cn is
' Nothing and closes the connection afterwards only if it opened it, so a connection that is
' already open stays open. Rows whose KS_SB equals KS_SB_DEL count as deleted: updates refuse
' them, Sansho reports them with its own code, and the branch-number count skips them.
Option Strict Off
Option Explicit On 

Imports ADODB
Partial Public Class mstAccessCommon

    'テーブルアクセスクラス
    '----------------------------------------------------------------------------------------
    '車種
    Public Class mstSHIRUI_Access

        '構造体と同じもの
        Public mKATA_NO As Integer = 0
        ''' <summary>
        ''' mKATA_NO, mRUI_NO and mSHIRUI_EDA_NO together form the row key for every MSTSHIRUI query
        ''' in this class, so set them before calling Toroku, Sakujo or Sansho. getKsRk_Count reads
        ''' only the first two and may overwrite mSHIRUI_EDA_NO.
        ''' </summary>
        Public mRUI_NO As Short = 0
        Public mSHIRUI_EDA_NO As Byte = 0  '付加フィールド
        ''' <summary>
        ''' The remaining public fields mirror the non-key columns one to one. Toroku copies them
        ''' into the row and Sansho copies the row back into them. Under Option Strict Off these
        ''' copies convert implicitly, so a column value outside a field's type range throws at run
        ''' time.
        ''' </summary>
        Public mKSGROUP_CD As String = ""
        Public mMAKER_CD As Short = 0
        Public mSHAMEI_CD As Short = 0
        Public mKATASHIKI As String = ""
        Public mKEIJO_CD As Byte = 0
        Public mGENDOKI As String = ""
        Public mHAIKIRYO As Short = 0
        Public mNENRYO_KBN As Byte = 0
        Public mWEGTAX_KBN As Byte = 0
        Public mNAGASA As Integer = 0
        Public mHABA As Integer = 0
        Public mTAKASA As Integer = 0
        Public mTEIIN1 As Byte = 0
        Public mTEIIN2 As Byte = 0
        Public mMAX_SEKISAI1 As Integer = 0
        Public mMAX_SEKISAI2 As Integer = 0
        Public mSHARYO_JURYO As Integer = 0
        Public mSUM_JURYO1 As Integer = 0
        Public mSUM_JURYO2 As Integer = 0
        Public mZEN_MAEJIKU_JU As Integer = 0
        Public mZEN_ATOJIKU_JU As Integer = 0
        Public mATO_MAEJIKU_JU As Integer = 0
        Public mATO_ATOJIKU_JU As Integer = 0
        Public mBIKO As String = ""
        ''' <summary>
        ''' Status flag. When it equals KS_SB_DEL, Toroku refuses to update the row, Sansho returns
        ''' errorDelData, and getKsRk_Count does not count the row.
        ''' </summary>
        Public mKS_SB As Byte = 0
        ''' <summary>
        ''' Captured once, as an eight-digit yyyyMMdd integer, when the object is created, not when
        ''' Toroku runs, so a long-lived instance writes its creation date. The field is private, so
        ''' callers cannot set it, and Sansho never reads it back.
        ''' </summary>
        Private mKS_YMD As Integer = CInt(Format(Now, "yyyyMMdd"))

        'フィールド名
        Public Const nKATA_NO = "KATA_NO"
        ''' <summary>
        ''' Column names used to index rsIn.Fields. Each must match the table's column exactly, or
        ''' the Fields lookup fails at run time and the method falls into its catch.
        ''' </summary>
        Public Const nRUI_NO = "RUI_NO"
        Public Const nSHIRUI_EDA_NO = "SHIRUI_EDA_NO"
        Public Const nKSGROUP_CD = "KSGROUP_CD"
        Public Const nMAKER_CD = "MAKER_CD"
        Public Const nSHAMEI_CD = "SHAMEI_CD"
        Public Const nKATASHIKI = "KATASHIKI"
        Public Const nKEIJO_CD = "KEIJO_CD"
        Public Const nGENDOKI = "GENDOKI"
        Public Const nHAIKIRYO = "HAIKIRYO"
        Public Const nNENRYO_KBN = "NENRYO_KBN"
        Public Const nWEGTAX_KBN = "WEGTAX_KBN"
        Public Const nNAGASA = "NAGASA"
        Public Const nHABA = "HABA"
        Public Const nTAKASA = "TAKASA"
        Public Const nTEIIN1 = "TEIIN1"
        Public Const nTEIIN2 = "TEIIN2"
        Public Const nMAX_SEKISAI1 = "MAX_SEKISAI1"
        Public Const nMAX_SEKISAI2 = "MAX_SEKISAI2"
        Public Const nSHARYO_JURYO = "SHARYO_JURYO"
        Public Const nSUM_JURYO1 = "SUM_JURYO1"
        Public Const nSUM_JURYO2 = "SUM_JURYO2"
        Public Const nZEN_MAEJIKU_JU = "ZEN_MAEJIKU_JU"
        Public Const nZEN_ATOJIKU_JU = "ZEN_ATOJIKU_JU"
        Public Const nATO_MAEJIKU_JU = "ATO_MAEJIKU_JU"
        Public Const nATO_ATOJIKU_JU = "ATO_ATOJIKU_JU"
        Public Const nBIKO = "BIKO"
        Public Const nKS_SB = "KS_SB"
        Public Const nKS_YMD = "KS_YMD"

        'DB接続確認後マスターを登録する
        Public Function Toroku(ByVal torokuFlg As mstAccessCommon.trkFlg) As Boolean
            ' Returns True only when a row was inserted or updated. torokuInsert inserts only if
            ' the key is absent, torokuUpdate updates only if the key exists, and torokuAuto does
            ' whichever applies. Any other combination, or an existing row flagged KS_SB_DEL,
            ' returns False without writing. ConFlg records whether this call opened the
            ' connection, so Finally closes only a connection this call owns.
            Dim ConFlg As Boolean = False
            ' Declared outside Try so the catch can still hand it to Db_Access.Rs_Close after a
            ' failure.
            Dim rsIn As Recordset
            Try
                Dim strSQL As String

                ' Assume success; each refusing branch below sets False.
                Toroku = True

                'DB接続
                If Db_Access.Cn Is Nothing Then
                    ' Exit Function here still runs Finally, but ConFlg is still False, so no
                    ' connection is closed.
                    If Not Db_Access.Dbo_Connect Then
                        Toroku = False
                        Exit Function
                    End If
                    ConFlg = True
                End If

                ' Selects the row for the three key fields; EOF below then means the key is
                ' absent.
                strSQL = "Select * From MSTSHIRUI Where KATA_NO=" & CStr(Me.mKATA_NO) & " And  RUI_NO=" & CStr(Me.mRUI_NO) & " And  SHIRUI_EDA_NO=" & CStr(Me.mSHIRUI_EDA_NO)

                rsIn = New Recordset
                ' A keyset cursor with pessimistic locking makes the recordset updatable, so
                ' AddNew, the field assignments and Update write straight back to MSTSHIRUI.
                rsIn.Open(strSQL, Db_Access.Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


                If rsIn.EOF Then
                    '指定キーなし
                    If torokuFlg = mstAccessCommon.trkFlg.torokuInsert Or torokuFlg = mstAccessCommon.trkFlg.torokuAuto Then
                        'インサート
                        rsIn.AddNew()
                        ' Every column is written, key included, from the current m-fields. KS_YMD
                        ' gets the date captured when this object was created.
                        rsIn.Fields(nKATA_NO).Value = Me.mKATA_NO
                        rsIn.Fields(nRUI_NO).Value = Me.mRUI_NO
                        rsIn.Fields(nSHIRUI_EDA_NO).Value = Me.mSHIRUI_EDA_NO
                        rsIn.Fields(nKSGROUP_CD).Value = Me.mKSGROUP_CD
                        rsIn.Fields(nMAKER_CD).Value = Me.mMAKER_CD
                        rsIn.Fields(nSHAMEI_CD).Value = Me.mSHAMEI_CD
                        rsIn.Fields(nKATASHIKI).Value = Me.mKATASHIKI
                        rsIn.Fields(nKEIJO_CD).Value = Me.mKEIJO_CD
                        rsIn.Fields(nGENDOKI).Value = Me.mGENDOKI
                        rsIn.Fields(nHAIKIRYO).Value = Me.mHAIKIRYO
                        rsIn.Fields(nNENRYO_KBN).Value = Me.mNENRYO_KBN
                        rsIn.Fields(nWEGTAX_KBN).Value = Me.mWEGTAX_KBN
                        rsIn.Fields(nNAGASA).Value = Me.mNAGASA
                        rsIn.Fields(nHABA).Value = Me.mHABA
                        rsIn.Fields(nTAKASA).Value = Me.mTAKASA
                        rsIn.Fields(nTEIIN1).Value = Me.mTEIIN1
                        rsIn.Fields(nTEIIN2).Value = Me.mTEIIN2
                        rsIn.Fields(nMAX_SEKISAI1).Value = Me.mMAX_SEKISAI1
                        rsIn.Fields(nMAX_SEKISAI2).Value = Me.mMAX_SEKISAI2
                        rsIn.Fields(nSHARYO_JURYO).Value = Me.mSHARYO_JURYO
                        rsIn.Fields(nSUM_JURYO1).Value = Me.mSUM_JURYO1
                        rsIn.Fields(nSUM_JURYO2).Value = Me.mSUM_JURYO2
                        rsIn.Fields(nZEN_MAEJIKU_JU).Value = Me.mZEN_MAEJIKU_JU
                        rsIn.Fields(nZEN_ATOJIKU_JU).Value = Me.mZEN_ATOJIKU_JU
                        rsIn.Fields(nATO_MAEJIKU_JU).Value = Me.mATO_MAEJIKU_JU
                        rsIn.Fields(nATO_ATOJIKU_JU).Value = Me.mATO_ATOJIKU_JU
                        rsIn.Fields(nBIKO).Value = Me.mBIKO
                        rsIn.Fields(nKS_SB).Value = Me.mKS_SB
                        rsIn.Fields(nKS_YMD).Value = Me.mKS_YMD

                        ' Commits the new row. A constraint or type error raised here is handled
                        ' by the catch, which returns False.
                        rsIn.Update()
                    Else
                        ' The key is absent and the flag is torokuUpdate, so nothing is written.
                        Toroku = False
                    End If
                Else
                    '指定キーあり
                    If torokuFlg = mstAccessCommon.trkFlg.torokuUpdate Or torokuFlg = mstAccessCommon.trkFlg.torokuAuto Then
                        'アップデート
                        If rsIn.Fields(nKS_SB).Value = KS_SB_DEL Then
                            '削除済
                            Toroku = False
                        Else

                            ' Key columns are not reassigned, so the row keeps its key. Every
                            ' other column is overwritten, KS_SB included, so an update can itself
                            ' set the deleted flag.
                            rsIn.Fields(nKSGROUP_CD).Value = Me.mKSGROUP_CD
                            rsIn.Fields(nMAKER_CD).Value = Me.mMAKER_CD
                            rsIn.Fields(nSHAMEI_CD).Value = Me.mSHAMEI_CD
                            rsIn.Fields(nKATASHIKI).Value = Me.mKATASHIKI
                            rsIn.Fields(nKEIJO_CD).Value = Me.mKEIJO_CD
                            rsIn.Fields(nGENDOKI).Value = Me.mGENDOKI
                            rsIn.Fields(nHAIKIRYO).Value = Me.mHAIKIRYO
                            rsIn.Fields(nNENRYO_KBN).Value = Me.mNENRYO_KBN
                            rsIn.Fields(nWEGTAX_KBN).Value = Me.mWEGTAX_KBN
                            rsIn.Fields(nNAGASA).Value = Me.mNAGASA
                            rsIn.Fields(nHABA).Value = Me.mHABA
                            rsIn.Fields(nTAKASA).Value = Me.mTAKASA
                            rsIn.Fields(nTEIIN1).Value = Me.mTEIIN1
                            rsIn.Fields(nTEIIN2).Value = Me.mTEIIN2
                            rsIn.Fields(nMAX_SEKISAI1).Value = Me.mMAX_SEKISAI1
                            rsIn.Fields(nMAX_SEKISAI2).Value = Me.mMAX_SEKISAI2
                            rsIn.Fields(nSHARYO_JURYO).Value = Me.mSHARYO_JURYO
                            rsIn.Fields(nSUM_JURYO1).Value = Me.mSUM_JURYO1
                            rsIn.Fields(nSUM_JURYO2).Value = Me.mSUM_JURYO2
                            rsIn.Fields(nZEN_MAEJIKU_JU).Value = Me.mZEN_MAEJIKU_JU
                            rsIn.Fields(nZEN_ATOJIKU_JU).Value = Me.mZEN_ATOJIKU_JU
                            rsIn.Fields(nATO_MAEJIKU_JU).Value = Me.mATO_MAEJIKU_JU
                            rsIn.Fields(nATO_ATOJIKU_JU).Value = Me.mATO_ATOJIKU_JU
                            rsIn.Fields(nBIKO).Value = Me.mBIKO
                            rsIn.Fields(nKS_SB).Value = Me.mKS_SB
                            rsIn.Fields(nKS_YMD).Value = Me.mKS_YMD
                            rsIn.Update()
                        End If
                    Else
                        ' The key is present and the flag is torokuInsert, so a duplicate insert
                        ' is refused with False.
                        Toroku = False
                    End If
                End If

                ' Closed here only on the normal path; after an exception the catch closes it
                ' through Rs_Close instead.
                rsIn.Close()
                rsIn = Nothing

            Catch ex As Exception
                ' The error is shown in a dialog rather than rethrown, so callers see only False.
                Call dialogCommon.errorCatchDialog(ex, "")
                Call Db_Access.Rs_Close(rsIn)
                Toroku = False
            Finally
                'DB切断
                If ConFlg Then Db_Access.Dbo_Close()

            End Try

        End Function

        'DB接続確認後マスターを削除する
        Public Function Sakujo() As Boolean
            ' Physically removes the keyed MSTSHIRUI row instead of setting KS_SB. Returns False
            ' when no row has that key or on any error. Connection ownership works as in Toroku,
            ' through ConFlg and Finally.
            Dim ConFlg As Boolean = False
            Try
                Dim rsIn As Recordset
                Dim strSQL As String

                Sakujo = True

                'DB接続
                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect Then
                        Sakujo = False
                        Exit Function
                    End If
                    ConFlg = True
                End If

                ' Uses the same key query as Toroku, so Sakujo removes exactly the row that Toroku
                ' would write.
                strSQL = "Select * From MSTSHIRUI Where KATA_NO=" & CStr(Me.mKATA_NO) & " And  RUI_NO=" & CStr(Me.mRUI_NO) & " And  SHIRUI_EDA_NO=" & CStr(Me.mSHIRUI_EDA_NO)

                rsIn = New Recordset
                rsIn.Open(strSQL, Db_Access.Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                ' On this immediate-update recordset, Delete on the current row removes it at
                ' once, with no Update call following.
                If rsIn.EOF Then
                    '指定キーなし
                    Sakujo = False
                Else
                    '指定キーあり
                    'レコード削除
                    rsIn.Delete(AffectEnum.adAffectCurrent)
                End If

                rsIn.Close()
                rsIn = Nothing


            Catch ex As Exception
                Call dialogCommon.errorCatchDialog(ex, "")
                Sakujo = False
            Finally
                'DB切断
                If ConFlg Then Db_Access.Dbo_Close()

            End Try
        End Function

        'DB接続しSELECT文実行
        Public Function Sansho() As sanshoError
            ' Loads the keyed MSTSHIRUI row into the m-fields and returns a sanshoError code. The
            ' codes are errorNothing on success, errorKey for a negative key and errorNoData when
            ' the key is absent. A row flagged deleted returns errorDelData but is still loaded,
            ' and a connection failure or exception returns errorOther.
            Dim ConFlg As Boolean = False
            Try
                Dim rsIn As Recordset
                Dim strSQL As String

                ' Default result; only the branches below change it.
                Sansho = sanshoError.errorNothing
                'データチェック
                If Me.mKATA_NO < 0 Or Me.mRUI_NO < 0 Or Me.mSHIRUI_EDA_NO < 0 Then
                    Sansho = sanshoError.errorKey
                    Exit Function
                End If

                'DB接続
                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect Then
                        Sansho = sanshoError.errorOther
                        Exit Function
                    End If
                    ConFlg = True
                End If

                ' Same key query as Toroku and Sakujo.
                strSQL = "Select * From MSTSHIRUI Where KATA_NO=" & CStr(Me.mKATA_NO) & " And  RUI_NO=" & CStr(Me.mRUI_NO) & " And  SHIRUI_EDA_NO=" & CStr(Me.mSHIRUI_EDA_NO)

                rsIn = New Recordset
                rsIn.Open(strSQL, Db_Access.Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                If rsIn.EOF Then
                    '指定キーなし
                    Sansho = sanshoError.errorNoData
                Else
                    '指定キーあり
                    Me.mKSGROUP_CD = rsIn.Fields(nKSGROUP_CD).Value
                    ' Key fields stay as the caller set them, and every other column except KS_YMD
                    ' is copied in. If a conversion throws partway, the catch returns errorOther
                    ' with some fields already overwritten.
                    Me.mMAKER_CD = rsIn.Fields(nMAKER_CD).Value
                    Me.mSHAMEI_CD = rsIn.Fields(nSHAMEI_CD).Value
                    Me.mKATASHIKI = rsIn.Fields(nKATASHIKI).Value
                    Me.mKEIJO_CD = rsIn.Fields(nKEIJO_CD).Value
                    Me.mGENDOKI = rsIn.Fields(nGENDOKI).Value
                    Me.mHAIKIRYO = rsIn.Fields(nHAIKIRYO).Value
                    Me.mNENRYO_KBN = rsIn.Fields(nNENRYO_KBN).Value
                    Me.mWEGTAX_KBN = rsIn.Fields(nWEGTAX_KBN).Value
                    Me.mNAGASA = rsIn.Fields(nNAGASA).Value
                    Me.mHABA = rsIn.Fields(nHABA).Value
                    Me.mTAKASA = rsIn.Fields(nTAKASA).Value
                    Me.mTEIIN1 = rsIn.Fields(nTEIIN1).Value
                    Me.mTEIIN2 = rsIn.Fields(nTEIIN2).Value
                    Me.mMAX_SEKISAI1 = rsIn.Fields(nMAX_SEKISAI1).Value
                    Me.mMAX_SEKISAI2 = rsIn.Fields(nMAX_SEKISAI2).Value
                    Me.mSHARYO_JURYO = rsIn.Fields(nSHARYO_JURYO).Value
                    Me.mSUM_JURYO1 = rsIn.Fields(nSUM_JURYO1).Value
                    Me.mSUM_JURYO2 = rsIn.Fields(nSUM_JURYO2).Value
                    Me.mZEN_MAEJIKU_JU = rsIn.Fields(nZEN_MAEJIKU_JU).Value
                    Me.mZEN_ATOJIKU_JU = rsIn.Fields(nZEN_ATOJIKU_JU).Value
                    Me.mATO_MAEJIKU_JU = rsIn.Fields(nATO_MAEJIKU_JU).Value
                    Me.mATO_ATOJIKU_JU = rsIn.Fields(nATO_ATOJIKU_JU).Value
                    Me.mBIKO = rsIn.Fields(nBIKO).Value
                    Me.mKS_SB = rsIn.Fields(nKS_SB).Value
                    ' A deleted row is still loaded into the fields, and only the return code
                    ' marks it. Toroku would refuse to update such a row.
                    If Me.mKS_SB = KS_SB_DEL Then Sansho = sanshoError.errorDelData

                End If

                rsIn.Close()
                rsIn = Nothing


            Catch ex As Exception
                Call dialogCommon.errorCatchDialog(ex, "")
                Sansho = sanshoError.errorOther
            Finally
                'DB切断
                If ConFlg Then Db_Access.Dbo_Close()

            End Try

        End Function

        '車両代わとなる枝番を取得する
        Public Function getKsRk_Count() As Byte
            ' Counts the active MSTSHIRUI rows sharing mKATA_NO and mRUI_NO, whatever their
            ' SHIRUI_EDA_NO. Returns the count, or 99 on a connection failure or error. When
            ' exactly one row matches, its SHIRUI_EDA_NO is stored in mSHIRUI_EDA_NO, so a
            ' following Sansho or Toroku targets that row. With two or more matches the field is
            ' left unchanged.
            Dim ConFlg As Boolean = False
            Try
                Dim rsIn As Recordset
                Dim strSQL As String

                ' Starts at 0, the result when no active row matches.
                getKsRk_Count = 0

                'DB接続
                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect Then
                        ' Same value as the catch, so callers get one code for any failure.
                        getKsRk_Count = 99
                        Exit Function
                    End If
                    ConFlg = True
                End If

                ' Rows flagged KS_SB_DEL are excluded, so deleted branches are neither counted nor
                ' picked.
                strSQL = "Select SHIRUI_EDA_NO From MSTSHIRUI Where KATA_NO=" & CStr(Me.mKATA_NO) & " And  RUI_NO=" & CStr(Me.mRUI_NO) & " And KS_SB<>" & CStr(KS_SB_DEL)

                rsIn = New Recordset
                rsIn.Open(strSQL, Db_Access.Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                If Not rsIn.EOF Then
                    ' Moving to the last record makes the whole result set fetched, so RecordCount
                    ' below reflects the real number of rows.
                    rsIn.MoveLast()
                    ' CByte throws when more than 255 active rows match, and the catch below then
                    ' returns 99, as for a failed connection.
                    getKsRk_Count = CByte(rsIn.RecordCount)
                    ' Returns to the first row, which is the only row when the count is 1.
                    rsIn.MoveFirst()
                    ' For example, a single active row with SHIRUI_EDA_NO 2 returns 1 and sets
                    ' mSHIRUI_EDA_NO to 2. Three active rows return 3 and leave the field as it
                    ' was.
                    If getKsRk_Count = 1 Then Me.mSHIRUI_EDA_NO = rsIn.Fields(nSHIRUI_EDA_NO).Value
                End If

                ' Reached only when no exception occurred; the connection itself is released in
                ' Finally.
                rsIn.Close()
                rsIn = Nothing


            Catch ex As Exception
                ' 99, as for a failed connection, so a failure is not read as a count.
                Call dialogCommon.errorCatchDialog(ex, "")
                getKsRk_Count = 99
            Finally
                'DB切断
                If ConFlg Then Db_Access.Dbo_Close()

            End Try

        End Function
    End Class

    '車名
    Partial Public Class mstSHAMEI_Access

        ''' <summary>
        ''' mMAKER_CD and mSHAMEI_CD form the MSTSHAMEI key. mSHAMEI_NM is the only data column
        ''' besides the status and date fields.
        ''' </summary>
        Public mMAKER_CD As Short = 0
        Public mSHAMEI_CD As Short = 0
        Public mSHAMEI_NM As String = ""
        ''' <summary>
        ''' Same status convention as in mstSHIRUI_Access: KS_SB_DEL marks the row as deleted and
        ''' blocks updates.
        ''' </summary>
        Public mKS_SB As Byte = 0
        ''' <summary>
        ''' Fixed at object creation as a yyyyMMdd integer and written by every insert or update
        ''' this instance makes.
        ''' </summary>
        Private mKS_YMD As Integer = CInt(Format(Now, "yyyyMMdd"))

        'フィールド名
        Public Const nMAKER_CD = "MAKER_CD"
        ''' <summary>
        ''' Column names used to index rsIn.Fields; each must match the MSTSHAMEI column exactly.
        ''' </summary>
        Public Const nSHAMEI_CD = "SHAMEI_CD"
        Public Const nSHAMEI_NM = "SHAMEI_NM"
        Public Const nKS_SB = "KS_SB"
        Public Const nKS_YMD = "KS_YMD"

        'DB接続確認後マスターを登録する
        Public Function Toroku(ByVal torokuFlg As mstAccessCommon.trkFlg) As Boolean
            ' Follows the same insert and update rules as mstSHIRUI_Access.Toroku, keyed on
            ' MAKER_CD and SHAMEI_CD. An update rewrites only SHAMEI_NM, KS_SB and KS_YMD. Cleanup
            ' sits at the end of Try and again in the catch instead of in a Finally, so both exits
            ' close the connection when ConFlg is set.
            Dim ConFlg As Boolean = False
            Dim rsIn As Recordset
            Try
                Dim strSQL As String

                Toroku = True

                'DB接続
                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect Then
                        ' Returning here skips the close at the end, and no close is needed
                        ' because this call opened no connection.
                        Toroku = False
                        Exit Function
                    End If
                    ConFlg = True
                End If

                ' Selects the row for the maker and name codes; EOF below means the key is absent.
                strSQL = "Select * From MSTSHAMEI Where MAKER_CD=" & CStr(Me.mMAKER_CD) & " And SHAMEI_CD=" & CStr(Me.mSHAMEI_CD)

                rsIn = New Recordset
                rsIn.Open(strSQL, Db_Access.Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


                If rsIn.EOF Then
                    '指定キーなし
                    If torokuFlg = mstAccessCommon.trkFlg.torokuInsert Or torokuFlg = mstAccessCommon.trkFlg.torokuAuto Then
                        'インサート
                        rsIn.AddNew()
                        ' Writes the key and all data columns of the new row from the m-fields.
                        rsIn.Fields(nMAKER_CD).Value = Me.mMAKER_CD
                        rsIn.Fields(nSHAMEI_CD).Value = Me.mSHAMEI_CD
                        rsIn.Fields(nSHAMEI_NM).Value = Me.mSHAMEI_NM
                        rsIn.Fields(nKS_SB).Value = Me.mKS_SB
                        rsIn.Fields(nKS_YMD).Value = Me.mKS_YMD

                        rsIn.Update()
                    Else
                        Toroku = False
                    End If
                Else
                    '指定キーあり
                    If torokuFlg = mstAccessCommon.trkFlg.torokuUpdate Or torokuFlg = mstAccessCommon.trkFlg.torokuAuto Then
                        'アップデート
                        If rsIn.Fields(nKS_SB).Value = KS_SB_DEL Then
                            '削除済
                            Toroku = False
                        Else
                            ' Key columns are left as found; only the name, status and date
                            ' change.
                            rsIn.Fields(nSHAMEI_NM).Value = Me.mSHAMEI_NM
                            rsIn.Fields(nKS_SB).Value = Me.mKS_SB
                            rsIn.Fields(nKS_YMD).Value = Me.mKS_YMD

                            rsIn.Update()
                        End If
                    Else
                        Toroku = False
                    End If
                End If

                rsIn.Close()
                rsIn = Nothing

                'DB切断
                If ConFlg Then Db_Access.Dbo_Close()

            Catch ex As Exception
                ' Since there is no Finally, the catch itself releases the recordset and, if this
                ' call opened it, the connection.
                Call Db_Access.Rs_Close(rsIn)
                Call dialogCommon.errorCatchDialog(ex, "")
                If ConFlg Then Db_Access.Dbo_Close()
                Toroku = False
            End Try

        End Function
        'DB接続確認後マスターを削除する
        Public Function Sakujo() As Boolean
            ' Physically removes the MSTSHAMEI row for the maker and name codes. Returns False if
            ' the key is absent or on error. MSTSHIRUI rows that carry the same codes are neither
            ' checked nor changed here.
            Dim ConFlg As Boolean = False
            Try
                Dim rsIn As Recordset
                Dim strSQL As String

                Sakujo = True

                'DB接続
                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect Then
                        Sakujo = False
                        Exit Function
                    End If
                    ConFlg = True
                End If

                ' Same key query as Toroku in this class.
                strSQL = "Select * From MSTSHAMEI Where MAKER_CD=" & CStr(Me.mMAKER_CD) & " And  SHAMEI_CD=" & CStr(Me.mSHAMEI_CD)

                rsIn = New Recordset
                rsIn.Open(strSQL, Db_Access.Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                ' EOF means no row has this key, so the method reports False and deletes nothing.
                If rsIn.EOF Then
                    '指定キーなし
                    Sakujo = False
                Else
                    '指定キーあり
                    'レコード削除
                    rsIn.Delete(AffectEnum.adAffectCurrent)
                End If

                rsIn.Close()
                rsIn = Nothing

                'DB切断
                If ConFlg Then Db_Access.Dbo_Close()

            Catch ex As Exception
                Call dialogCommon.errorCatchDialog(ex, "")
                ' The connection is closed here as well, because no Finally block follows to do it
                ' on the failure path.
                If ConFlg Then Db_Access.Dbo_Close()
                Sakujo = False
            End Try


        End Function

    End Class

End Class
