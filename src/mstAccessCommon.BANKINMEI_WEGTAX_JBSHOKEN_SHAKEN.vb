' Reads, writes and soft-deletes rows of several master tables through ADODB recordsets, with one
' nested class per table that keeps a row's columns in public m-prefixed fields. A caller sets the
' key fields and then calls Sansho to load the other columns, Toroku to insert or update from the
' fields, or Sakujo to mark the row deleted. Every method reuses the shared connection
' Db_Access.Cn when it is already open; otherwise it opens one and closes it again in Finally.
' Deletion never removes a row: it sets KS_SB to KS_SB_DEL and stamps KS_YMD. Exceptions are shown
' through errorCatchDialog and turned into a failure result.
Option Strict Off
Option Explicit On

Imports ADODB

Partial Public Class mstAccessCommon

    'MSTBAKINMEI_Access
    Partial Public Class mstBANKINMEI_Access


        ''' <summary>
        ''' Looks up one row by mBANKINMEI_CD and copies its columns into the member fields. Only a
        ''' negative code is rejected as errorKey, so zero is a valid key here, unlike the zero
        ''' checks in the other classes.
        ''' </summary>
        Public Function Sansho() As sanshoError
            Dim openOK As Boolean = False

            Try
                Sansho = sanshoError.errorNothing

                If mBANKINMEI_CD < 0 Then Sansho = sanshoError.errorKey : Exit Function

                ' The connection is opened here only when none exists, and openOK records that, so
                ' Finally closes only what this call opened and leaves a caller's connection open.
                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then Sansho = sanshoError.errorOther : Exit Function
                    openOK = True
                End If

                Dim rst As ADODB.Recordset
                Dim strSQL As String = "Select * From MSTBANKINMEI Where BANKINMEI_CD=" & CStr(mBANKINMEI_CD)
                rst = New ADODB.Recordset
                ' A keyset cursor with pessimistic locking is used even though this method only
                ' reads.
                rst.Open(strSQL, Db_Access.Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                If rst.EOF = True Then

                    Sansho = sanshoError.errorNoData

                Else

                    mBANKINMEI_KBN = CByte(rst.Fields(nBANKINMEI_KBN).Value)
                    mBANKINMEI_NM = CStr(rst.Fields(nBANKINMEI_NM).Value)
                    mUNIT = CStr(rst.Fields(nUNIT).Value)
                    ' This value is assigned without an explicit conversion, so the conversion to
                    ' the field's type happens implicitly under Option Strict Off.
                    mSAGYO_PT = rst.Fields(nSAGYO_PT).Value
                    mSAGYO_TNK = CInt(rst.Fields(nSAGYO_TNK).Value)
                    mKS_SB = CByte(rst.Fields(nKS_SB).Value)

                    ' A soft-deleted row still fills the fields, but the result is errorDelData
                    ' instead of errorNothing, so callers must check it before trusting the data.
                    If mKS_SB = KS_SB_DEL Then Sansho = sanshoError.errorDelData
                End If
                rst.Close()
                rst = Nothing

            Catch ex As Exception
                ' Any failure, including a column value that does not convert, ends as errorOther
                ' after the dialog.
                Call errorCatchDialog(ex, "")
                Sansho = sanshoError.errorOther
            Finally
                If openOK Then
                    Call Db_Access.Dbo_Close()
                End If
            End Try

        End Function

    End Class

    'MSTWegTax_Access
    Public Class mstWEGTAX_Access

        '定数宣言------------------------------------------------------------------------------------
        '効率化の為、あらかじめ定義
        Public mWEGTAX_KBN As Byte
        Public mJJ_CD As Byte
        Public mMAX_WEG As Decimal
        Public mSHAKEN_KIKAN As Byte
        Public mWEGTAX_GAKU As Integer
        Public mOLDWEGTAX_GAKU As Integer
        Public mSHUBETSU_CD As Byte
        Public mYOTO_CD As Byte
        Public mKS_SB As Byte
        ''' <summary>
        ''' Date stamp written to KS_YMD on insert, update and delete: today's date formatted
        ''' yyyyMMdd and parsed into an eight-digit integer. It is set once in New, so an object
        ''' kept across midnight still writes the day it was constructed.
        ''' </summary>
        Private mKS_YMD As Integer

        ''' <summary>
        ''' Column names used as Fields indexes, so each must match the MSTWEGTAX column exactly or
        ''' Fields throws at run time.
        ''' </summary>
        Public Const nWEGTAX_KBN As String = "WEGTAX_KBN"
        Public Const nJJ_CD As String = "JJ_CD"
        Public Const nMAX_WEG As String = "MAX_WEG"
        Public Const nSHAKEN_KIKAN As String = "SHAKEN_KIKAN"
        Public Const nWEGTAX_GAKU As String = "WEGTAX_GAKU"
        Public Const nOLDWEGTAX_GAKU As String = "OLDWEGTAX_GAKU"
        Public Const nSHUBETSU_CD As String = "SHUBETSU_CD"
        Public Const nYOTO_CD As String = "YOTO_CD"
        Public Const nKS_SB As String = "KS_SB"
        Public Const nKS_YMD As String = "KS_YMD"

        ''' <summary>
        ''' Starts every key and data field at zero, which Sansho treats as "no key" for
        ''' mWEGTAX_KBN.
        ''' </summary>
        Public Sub New()
            mWEGTAX_KBN = 0
            mJJ_CD = 0
            mMAX_WEG = 0
            mSHAKEN_KIKAN = 0
            mWEGTAX_GAKU = 0
            mOLDWEGTAX_GAKU = 0
            mSHUBETSU_CD = 0
            mYOTO_CD = 0
            mKS_SB = 0
            mKS_YMD = CInt(Format(Now, "yyyyMMdd"))

        End Sub

        ''' <summary>
        ''' Chooses insert or update from torokuFlg and whether the key already exists. Missing row
        ''' with torokuInsert or torokuAuto: add it. Existing row with torokuUpdate or torokuAuto:
        ''' overwrite it unless it is soft-deleted. Any other pairing returns False without writing,
        ''' e.g. torokuUpdate on a key that is not in the table.
        ''' </summary>
        Public Function Toroku(ByVal torokuFlg As trkFlg) As Boolean
            Dim openOK As Boolean = False
            Dim rst As ADODB.Recordset
            Dim strSQL As String

            Try

                Toroku = True
                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then Toroku = False : Exit Function
                    openOK = True
                End If

                ' The key has four parts, and all four must be set before calling, because a zero
                ' in any part matches only rows stored with zero.
                strSQL = "Select * From MSTWEGTAX Where " & _
                 "WEGTAX_KBN=" & CStr(mWEGTAX_KBN) & " And " & _
                 "JJ_CD=" & CStr(mJJ_CD) & " And " & _
                 "MAX_WEG=" & CStr(mMAX_WEG) & " And " & _
                 "SHAKEN_KIKAN=" & CStr(mSHAKEN_KIKAN)
                rst = New ADODB.Recordset
                rst.Open(strSQL, Db_Access.Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                If rst.EOF = True Then
                    If torokuFlg = trkFlg.torokuInsert Or torokuFlg = trkFlg.torokuAuto Then
                        ' The new row takes every field, including mKS_SB, so a caller can insert
                        ' a row already marked deleted if mKS_SB holds KS_SB_DEL.
                        rst.AddNew()
                        rst.Fields(nWEGTAX_KBN).Value = mWEGTAX_KBN
                        rst.Fields(nJJ_CD).Value = mJJ_CD
                        rst.Fields(nMAX_WEG).Value = mMAX_WEG
                        rst.Fields(nSHAKEN_KIKAN).Value = mSHAKEN_KIKAN
                        rst.Fields(nWEGTAX_GAKU).Value = mWEGTAX_GAKU
                        rst.Fields(nOLDWEGTAX_GAKU).Value = mOLDWEGTAX_GAKU
                        rst.Fields(nSHUBETSU_CD).Value = mSHUBETSU_CD
                        rst.Fields(nYOTO_CD).Value = mYOTO_CD
                        rst.Fields(nKS_SB).Value = mKS_SB
                        rst.Fields(nKS_YMD).Value = mKS_YMD
                        rst.Update()
                    Else
                        Toroku = False
                    End If
                Else
                    If torokuFlg = trkFlg.torokuUpdate Or torokuFlg = trkFlg.torokuAuto Then
                        ' A soft-deleted row blocks both torokuUpdate and torokuAuto here, so
                        ' Toroku cannot revive it. The JBSHOKEN version blocks only torokuAuto.
                        If rst.Fields(nKS_SB).Value = KS_SB_DEL Then
                            Toroku = False
                        Else
                            ' The four key columns are not rewritten because the row was found by
                            ' exactly those values.
                            rst.Fields(nWEGTAX_GAKU).Value = mWEGTAX_GAKU
                            rst.Fields(nOLDWEGTAX_GAKU).Value = mOLDWEGTAX_GAKU
                            rst.Fields(nSHUBETSU_CD).Value = mSHUBETSU_CD
                            rst.Fields(nYOTO_CD).Value = mYOTO_CD
                            rst.Fields(nKS_SB).Value = mKS_SB
                            rst.Fields(nKS_YMD).Value = mKS_YMD
                            rst.Update()
                        End If
                    Else
                        Toroku = False
                    End If
                End If
                rst.Close()
                rst = Nothing

            Catch ex As Exception

                Call errorCatchDialog(ex, "")
                ' Return False inside Catch still runs Finally, so a connection opened here is
                ' closed on failure too.
                Return False

            Finally
                If openOK Then
                    Call Db_Access.Dbo_Close()
                End If
            End Try

        End Function

        ''' <summary>
        ''' Soft-deletes the row with the four-part key by setting KS_SB to KS_SB_DEL and KS_YMD to
        ''' the construction-day stamp. A missing key returns False. A row that is already deleted
        ''' is marked again and returns True.
        ''' </summary>
        Public Function Sakujo() As Boolean
            Dim openOK As Boolean = False

            Try
                Sakujo = True
                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then Sakujo = False : Exit Function
                    openOK = True
                End If

                Dim rst As ADODB.Recordset
                Dim strSQL As String = "Select * From MSTWEGTAX Where " & _
                             "WEGTAX_KBN=" & CStr(mWEGTAX_KBN) & " And " & _
                             "JJ_CD=" & CStr(mJJ_CD) & " And " & _
                             "MAX_WEG=" & CStr(mMAX_WEG) & " And " & _
                             "SHAKEN_KIKAN=" & CStr(mSHAKEN_KIKAN)
                rst = New ADODB.Recordset
                rst.Open(strSQL, Db_Access.Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                If rst.EOF = True Then
                    Sakujo = False
                Else
                    rst.Fields(nKS_SB).Value = KS_SB_DEL
                    rst.Fields(nKS_YMD).Value = mKS_YMD
                    rst.Update()
                End If
                rst.Close()
                rst = Nothing

            Catch ex As Exception

                Call errorCatchDialog(ex, "")
                Return False

            Finally
                If openOK Then
                    Call Db_Access.Dbo_Close()
                End If
            End Try

        End Function

        ''' <summary>
        ''' Loads the non-key columns for the four-part key. Only mWEGTAX_KBN is checked for zero,
        ''' so the other three key parts may be zero and are matched as given.
        ''' </summary>
        Public Function Sansho() As sanshoError
            Dim openOK As Boolean = False
            Dim rst As ADODB.Recordset

            Try
                Sansho = sanshoError.errorNothing

                If mWEGTAX_KBN = 0 Then Sansho = sanshoError.errorKey : Exit Function

                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then Sansho = sanshoError.errorOther : Exit Function
                    openOK = True
                End If

                Dim strSQL As String = "Select * From MSTWEGTAX Where " & _
                                                "WEGTAX_KBN=" & CStr(mWEGTAX_KBN) & " And " & _
                                                "JJ_CD=" & CStr(mJJ_CD) & " And " & _
                                                "MAX_WEG=" & CStr(mMAX_WEG) & " And " & _
                                                "SHAKEN_KIKAN=" & CStr(mSHAKEN_KIKAN)
                rst = New ADODB.Recordset
                rst.Open(strSQL, Db_Access.Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                If rst.EOF = True Then

                    Sansho = sanshoError.errorNoData

                Else

                    mWEGTAX_GAKU = CInt(rst.Fields(nWEGTAX_GAKU).Value)
                    mOLDWEGTAX_GAKU = CInt(rst.Fields(nOLDWEGTAX_GAKU).Value)
                    mSHUBETSU_CD = CByte(rst.Fields(nSHUBETSU_CD).Value)
                    mYOTO_CD = CByte(rst.Fields(nYOTO_CD).Value)
                    mKS_SB = CByte(rst.Fields(nKS_SB).Value)

                    ' As with the other lookups, a deleted row is loaded but reported as
                    ' errorDelData.
                    If mKS_SB = KS_SB_DEL Then Sansho = sanshoError.errorDelData

                End If
                rst.Close()
                rst = Nothing

            Catch ex As Exception
                Call errorCatchDialog(ex, "")
                ' The recordset, which may still be open or never assigned when the exception
                ' occurred, is handed to Db_Access.Rs_Close before the result is set to
                ' errorOther.
                Call Db_Access.Rs_Close(rst)
                Sansho = sanshoError.errorOther
            Finally
                If openOK Then
                    Call Db_Access.Dbo_Close()
                End If
            End Try

        End Function


    End Class

    'MSTJBSHOKEN_Access
    Public Class mstJBSHOKEN_Access

        '定数宣言------------------------------------------------------------------------------------
        '効率化の為、あらかじめ定義
        Public mJBSHOKEN_CD As Byte
        Public mHOKEN_KIKAN As Byte
        Public mKINGAKU As Integer
        Public mSHUBETSU_CD As Byte
        Public mYOTO_CD As Byte
        Public mJJ_CD As Byte
        Public mKS_SB As Byte
        ''' <summary>
        ''' Same construction-day yyyyMMdd stamp as in the weight tax class, written to KS_YMD by
        ''' Toroku and Sakujo.
        ''' </summary>
        Private mKS_YMD As Integer

        Public Const nJBSHOKEN_CD As String = "JBSHOKEN_CD"
        Public Const nHOKEN_KIKAN As String = "HOKEN_KIKAN"
        Public Const nKINGAKU As String = "KINGAKU"
        Public Const nSHUBETSU_CD As String = "SHUBETSU_CD"
        Public Const nYOTO_CD As String = "YOTO_CD"
        Public Const nJJ_CD As String = "JJ_CD"
        Public Const nKS_SB As String = "KS_SB"
        Public Const nKS_YMD As String = "KS_YMD"

        Public Sub New()
            mJBSHOKEN_CD = 0
            mHOKEN_KIKAN = 0
            mKINGAKU = 0
            mSHUBETSU_CD = 0
            mYOTO_CD = 0
            mJJ_CD = 0
            mKS_SB = 0
            mKS_YMD = CInt(Format(Now, "yyyyMMdd"))

        End Sub

        ''' <summary>
        ''' Same insert-or-update decision table as the weight tax Toroku, keyed on JBSHOKEN_CD and
        ''' HOKEN_KIKAN. The exception is how soft-deleted rows are handled, described below.
        ''' </summary>
        Public Function Toroku(ByVal torokuFlg As trkFlg) As Boolean
            Dim openOK As Boolean = False
            Dim rst As ADODB.Recordset
            Dim strSQL As String

            Try

                Toroku = True
                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then Toroku = False : Exit Function
                    openOK = True
                End If

                '既存データの取得
                strSQL = "Select * From MSTJBSHOKEN Where JBSHOKEN_CD=" & mJBSHOKEN_CD.ToString() & " And HOKEN_KIKAN=" & mHOKEN_KIKAN.ToString()
                rst = New ADODB.Recordset
                rst.Open(strSQL, Db_Access.Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                If rst.EOF = True Then
                    If torokuFlg = trkFlg.torokuInsert Or torokuFlg = trkFlg.torokuAuto Then
                        rst.AddNew()
                        rst.Fields(nJBSHOKEN_CD).Value = mJBSHOKEN_CD
                        rst.Fields(nHOKEN_KIKAN).Value = mHOKEN_KIKAN
                        rst.Fields(nKINGAKU).Value = mKINGAKU
                        rst.Fields(nSHUBETSU_CD).Value = mSHUBETSU_CD
                        rst.Fields(nYOTO_CD).Value = mYOTO_CD
                        rst.Fields(nJJ_CD).Value = mJJ_CD
                        rst.Fields(nKS_SB).Value = mKS_SB
                        rst.Fields(nKS_YMD).Value = mKS_YMD
                        rst.Update()
                    Else
                        Toroku = False
                    End If
                Else
                    If torokuFlg = trkFlg.torokuUpdate Or torokuFlg = trkFlg.torokuAuto Then
                        ' Only torokuAuto is refused on a deleted row. With torokuUpdate the row
                        ' is overwritten, including KS_SB from mKS_SB, so it comes back to life
                        ' when mKS_SB is not KS_SB_DEL. Trace: existing KS_SB equals KS_SB_DEL and
                        ' the flag is torokuUpdate, so the And is False and the writes below run.
                        ' And does not short-circuit, so the field comparison is evaluated for
                        ' every flag.
                        If CBool(torokuFlg = trkFlg.torokuAuto And rst.Fields(nKS_SB).Value = KS_SB_DEL) Then
                            Toroku = False
                        Else
                            ' The two key columns stay as found. Every other column, including the
                            ' deletion flag, comes from the fields.
                            rst.Fields(nKINGAKU).Value = mKINGAKU
                            rst.Fields(nSHUBETSU_CD).Value = mSHUBETSU_CD
                            rst.Fields(nYOTO_CD).Value = mYOTO_CD
                            rst.Fields(nJJ_CD).Value = mJJ_CD
                            rst.Fields(nKS_SB).Value = mKS_SB
                            rst.Fields(nKS_YMD).Value = mKS_YMD
                            rst.Update()
                        End If
                    Else
                        Toroku = False
                    End If
                End If
                rst.Close()
                rst = Nothing

            Catch ex As Exception

                Call errorCatchDialog(ex, "")
                Return False

            Finally
                If openOK Then
                    Call Db_Access.Dbo_Close()
                End If
            End Try

        End Function

        ''' <summary>
        ''' Soft-deletes the row with this JBSHOKEN_CD and HOKEN_KIKAN. It returns False only when
        ''' no row matches or an exception occurs.
        ''' </summary>
        Public Function Sakujo() As Boolean
            Dim openOK As Boolean = False

            Try
                Sakujo = True
                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then Sakujo = False : Exit Function
                    openOK = True
                End If
                '既存データの取得
                Dim rst As ADODB.Recordset
                Dim strSQL As String = "Select * From MSTJBSHOKEN Where JBSHOKEN_CD=" & mJBSHOKEN_CD.ToString() & " And HOKEN_KIKAN=" & mHOKEN_KIKAN.ToString()
                rst = New ADODB.Recordset
                rst.Open(strSQL, Db_Access.Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                If rst.EOF = True Then
                    Sakujo = False
                Else
                    rst.Fields(nKS_SB).Value = KS_SB_DEL
                    rst.Fields(nKS_YMD).Value = mKS_YMD
                    rst.Update()
                End If

                rst.Close()
                rst = Nothing

            Catch ex As Exception

                Call errorCatchDialog(ex, "")
                Return False

            Finally
                If openOK Then
                    Call Db_Access.Dbo_Close()
                End If
            End Try

        End Function

        Public Function Sansho() As sanshoError
            Dim openOK As Boolean = False

            Try
                Sansho = sanshoError.errorNothing

                ' Both key parts must be non-zero. For example, JBSHOKEN_CD 3 with HOKEN_KIKAN 0
                ' returns errorKey before any connection is opened.
                If mJBSHOKEN_CD = 0 Or mHOKEN_KIKAN = 0 Then Sansho = sanshoError.errorKey : Exit Function

                If Db_Access.Cn Is Nothing Then
                    If Not Db_Access.Dbo_Connect() Then Sansho = sanshoError.errorOther : Exit Function
                    openOK = True
                End If

                Dim rst As ADODB.Recordset
                Dim strSQL As String = "Select * From MSTJBSHOKEN Where JBSHOKEN_CD=" & mJBSHOKEN_CD.ToString() & " And HOKEN_KIKAN=" & mHOKEN_KIKAN.ToString()
                rst = New ADODB.Recordset
                rst.Open(strSQL, Db_Access.Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                If rst.EOF = True Then
                    Sansho = sanshoError.errorNoData
                Else
                    ' Each column is converted explicitly, so a Null or out-of-range value throws
                    ' and ends as errorOther.
                    mKINGAKU = CInt(rst.Fields(nKINGAKU).Value)
                    mSHUBETSU_CD = CByte(rst.Fields(nSHUBETSU_CD).Value)
                    mYOTO_CD = CByte(rst.Fields(nYOTO_CD).Value)
                    mJJ_CD = CByte(rst.Fields(nJJ_CD).Value)
                    mKS_SB = CByte(rst.Fields(nKS_SB).Value)

                    If mKS_SB = KS_SB_DEL Then Sansho = sanshoError.errorDelData
                End If
                rst.Close()
                rst = Nothing

            Catch ex As Exception
                Call errorCatchDialog(ex, "")
                Sansho = sanshoError.errorOther
            Finally
                If openOK Then
                    Call Db_Access.Dbo_Close()
                End If
            End Try

        End Function

    End Class

    'MSTSHAKEN_Access
    Partial Public Class mstSHAKEN_Access

        '効率化の為、あらかじめ定義
        Public mSHAKEN_KBN As Byte
        ''' <summary>
        ''' Text columns of the shaken master, started at an empty string rather than Nothing in
        ''' New.
        ''' </summary>
        Public mSHAKEN_KBNNM As String
        Public mINI_SHAKEN_YEARS As Byte
        Public mNOR_SHAKEN_YEARS As Byte
        Public mTEIKEN_MONTHS As Byte
        Public mTEIKEN_NM As String
        Public mSHUBETSU_CD As Byte
        Public mYOTO_CD As Byte
        Public mJJ_CD As Byte
        Public mKS_SB As Byte
        ''' <summary>
        ''' Construction-day yyyyMMdd stamp, kept private as in the other classes.
        ''' </summary>
        Private mKS_YMD As Integer

        ''' <summary>
        ''' Column-name constants are Private in this class, so code outside it cannot use them as
        ''' Fields indexes, unlike the Public constants in the other classes.
        ''' </summary>
        Private Const nSHAKEN_KBN As String = "SHAKEN_KBN"
        Private Const nSHAKEN_KBNNM As String = "SHAKEN_KBNNM"
        Private Const nINI_SHAKEN_YEARS As String = "INI_SHAKEN_YEARS"
        Private Const nNOR_SHAKEN_YEARS As String = "NOR_SHAKEN_YEARS"
        Private Const nTEIKEN_MONTHS As String = "TEIKEN_MONTHS"
        Private Const nTEIKEN_NM As String = "TEIKEN_NM"
        Private Const nSHUBETSU_CD As String = "SHUBETSU_CD"
        Private Const nYOTO_CD As String = "YOTO_CD"
        Private Const nJJ_CD As String = "JJ_CD"
        Private Const nKS_SB As String = "KS_SB"
        Private Const nKS_YMD As String = "KS_YMD"

        ''' <summary>
        ''' Resets all numeric fields to zero and both name fields to an empty string, then stamps
        ''' the current day into mKS_YMD.
        ''' </summary>
        Public Sub New()
            mSHAKEN_KBN = 0
            mSHAKEN_KBNNM = ""
            mINI_SHAKEN_YEARS = 0
            mNOR_SHAKEN_YEARS = 0
            mTEIKEN_MONTHS = 0
            mTEIKEN_NM = ""
            mSHUBETSU_CD = 0
            mYOTO_CD = 0
            mJJ_CD = 0
            mKS_SB = 0
            mKS_YMD = CInt(Format(Now, "yyyyMMdd"))

        End Sub

    End Class

End Class
