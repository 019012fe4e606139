' Maps one row of the MSTKOKYAKU table, keyed by KOKYAKU_CD, onto public fields and moves it
' between memory and the database through ADO recordsets. A caller sets mKOKYAKU_CD, then calls
' Sansho to load the row, Toroku to insert or update it from the fields, or Sakujo to mark it
' deleted by setting KS_SB to KS_SB_DEL rather than removing it. All three methods handle the
' connection the same way. They use the shared Cn if it is already open; otherwise they open one
' with Dbo_Connect and close it again before returning, so a caller that holds Cn open can run
' several calls on one connection. Each method catches its own exceptions and reports failure
' through its return value instead of rethrowing.
Option Strict Off
Option Explicit On

Imports ADODB

Partial Public Class mstAccessCommon
	
	''' <summary>
	''' Status values stored in KS_SB. KS_SB_DEL marks a soft-deleted row.
	''' </summary>
	Public Const KS_SB_INI As Byte = 0
	''' <summary>
	''' A new instance starts with KS_SB_USER. Sakujo writes KS_SB_DEL, and Sansho compares against
	''' it to report a deleted row. KS_SB_INI and KS_SB_WEBPIT are not referenced by the code here.
	''' </summary>
	Public Const KS_SB_USER As Byte = 1
	Public Const KS_SB_WEBPIT As Byte = 2
	Public Const KS_SB_DEL As Byte = 9
	
    '売上用得意先情報クラス
    Partial Public Class mstKOKYAKU_Access

        ''' <summary>
        ''' Primary key of the row. Every method builds its WHERE clause from this value, so it must
        ''' be set before Sansho, Toroku or Sakujo is called.
        ''' </summary>
        Public mKOKYAKU_CD As Integer
        Public mKOKYAKU_NM1 As String
        Public mKOKYAKU_NM2 As String
        Public mKOKYAKU_RYAKU As String
        Public mKOKYAKU_KANA As String
        Public mKOKYAKU_TANTO_NM As String
        Public mKOKYAKU_KBN As Byte
        Public mKEIYAKU_KBN As Byte
        Public mGYOKUMI_CD As Integer
        Public mSB_KKRATE As Short
        Public mBH_KKRATE As Short
        Public mJUSHO_CD1 As String
        Public mYUBIN_NO1 As String
        Public mADDR1_1 As String
        Public mADDR1_2 As String
        Public mADDR1_3 As String
        Public mEMAIL1 As String
        Public mTEL1 As String
        Public mFAX1 As String
        Public mKEITEL1 As String
        Public mKINMU_NM As String
        Public mYUBIN_NO2 As String
        Public mADDR2_1 As String
        Public mADDR2_2 As String
        Public mADDR2_3 As String
        Public mEMAIL2 As String
        Public mTEL2 As String
        Public mFAX2 As String
        Public mSHIME_DD As Byte
        Public mKAISHU_DD As Byte
        Public mKAISHU_KBN As Byte
        Public mTANTO_CD As Short
        Public mSEIKYU_KBN As Byte
        Public mDM_KBN As Byte
        Public mSHOKU_CD As Short
        Public mTANJO_YMD As Integer
        Public mKEY_WORD As String
        Public mFREE_WD1 As String
        Public mFREE_WD2 As String
        Public mFREE_WD3 As String
        Public mFREE_WD4 As String
        Public mFREE_WD5 As String
        Public mMNT_FLG As Byte
        ''' <summary>
        ''' Toroku writes this value unchanged. After Sansho loads a deleted row, it holds
        ''' KS_SB_DEL, and a later Toroku keeps the row deleted unless the caller resets it.
        ''' </summary>
        Public mKS_SB As Byte
        ''' <summary>
        ''' Stamp date as an eight-digit yyyyMMdd integer. It is private and Sansho never reads it
        ''' back, so Toroku and Sakujo always stamp the date on which this instance was constructed.
        ''' </summary>
        Private mKS_YMD As Integer

        ''' <summary>
        ''' Column names used to index Rs.Fields. Each must match a column of MSTKOKYAKU exactly, or
        ''' the Fields lookup throws and the method falls into its Catch.
        ''' </summary>
        Private Const nKOKYAKU_CD As String = "KOKYAKU_CD"
        Private Const nKOKYAKU_NM1 As String = "KOKYAKU_NM1"
        Private Const nKOKYAKU_NM2 As String = "KOKYAKU_NM2"
        Private Const nKOKYAKU_RYAKU As String = "KOKYAKU_RYAKU"
        Private Const nKOKYAKU_KANA As String = "KOKYAKU_KANA"
        Private Const nKOKYAKU_TANTO_NM As String = "KOKYAKU_TANTO_NM"
        Private Const nKOKYAKU_KBN As String = "KOKYAKU_KBN"
        Private Const nKEIYAKU_KBN As String = "KEIYAKU_KBN"
        Private Const nGYOKUMI_CD As String = "GYOKUMI_CD"
        Private Const nSB_KKRATE As String = "SB_KKRATE"
        Private Const nBH_KKRATE As String = "BH_KKRATE"
        Private Const nJUSHO_CD1 As String = "JUSHO_CD1"
        Private Const nYUBIN_NO1 As String = "YUBIN_NO1"
        Private Const nADDR1_1 As String = "ADDR1_1"
        Private Const nADDR1_2 As String = "ADDR1_2"
        Private Const nADDR1_3 As String = "ADDR1_3"
        Private Const nEMAIL1 As String = "EMAIL1"
        Private Const nTEL1 As String = "TEL1"
        Private Const nFAX1 As String = "FAX1"
        Private Const nKEITEL1 As String = "KEITEL1"
        Private Const nKINMU_NM As String = "KINMU_NM"
        Private Const nYUBIN_NO2 As String = "YUBIN_NO2"
        Private Const nADDR2_1 As String = "ADDR2_1"
        Private Const nADDR2_2 As String = "ADDR2_2"
        Private Const nADDR2_3 As String = "ADDR2_3"
        Private Const nEMAIL2 As String = "EMAIL2"
        Private Const nTEL2 As String = "TEL2"
        Private Const nFAX2 As String = "FAX2"
        Private Const nSHIME_DD As String = "SHIME_DD"
        Private Const nKAISHU_DD As String = "KAISHU_DD"
        Private Const nKAISHU_KBN As String = "KAISHU_KBN"
        Private Const nTANTO_CD As String = "TANTO_CD"
        Private Const nSEIKYU_KBN As String = "SEIKYU_KBN"
        Private Const nDM_KBN As String = "DM_KBN"
        Private Const nSHOKU_CD As String = "SHOKU_CD"
        Private Const nTANJO_YMD As String = "TANJO_YMD"
        Private Const nKEY_WORD As String = "KEY_WORD"
        Private Const nFREE_WD1 As String = "FREE_WD1"
        Private Const nFREE_WD2 As String = "FREE_WD2"
        Private Const nFREE_WD3 As String = "FREE_WD3"
        Private Const nFREE_WD4 As String = "FREE_WD4"
        Private Const nFREE_WD5 As String = "FREE_WD5"
        Private Const nMNT_FLG As String = "MNT_FLG"
        Private Const nKS_SB As String = "KS_SB"
        Private Const nKS_YMD As String = "KS_YMD"

        ''' <summary>
        ''' Gives every field a non-Nothing default (empty strings, zero numbers), so Toroku on a
        ''' fresh instance writes no Nothing values into string columns.
        ''' </summary>
        Public Sub New()

            mKOKYAKU_CD = 0
            mKOKYAKU_NM1 = ""
            mKOKYAKU_NM2 = ""
            mKOKYAKU_RYAKU = ""
            mKOKYAKU_KANA = ""
            mKOKYAKU_TANTO_NM = ""
            mKOKYAKU_KBN = 0
            mKEIYAKU_KBN = 0
            mGYOKUMI_CD = 0
            mSB_KKRATE = 0
            mBH_KKRATE = 0
            mJUSHO_CD1 = ""
            mYUBIN_NO1 = ""
            mADDR1_1 = ""
            mADDR1_2 = ""
            mADDR1_3 = ""
            mEMAIL1 = ""
            mTEL1 = ""
            mFAX1 = ""
            mKEITEL1 = ""
            mKINMU_NM = ""
            mYUBIN_NO2 = ""
            mADDR2_1 = ""
            mADDR2_2 = ""
            mADDR2_3 = ""
            mEMAIL2 = ""
            mTEL2 = ""
            mFAX2 = ""
            mSHIME_DD = 0
            mKAISHU_DD = 0
            mKAISHU_KBN = 0
            mTANTO_CD = 0
            mSEIKYU_KBN = 0
            mDM_KBN = 0
            mSHOKU_CD = 0
            mTANJO_YMD = 0
            mKEY_WORD = ""
            mFREE_WD1 = ""
            mFREE_WD2 = ""
            mFREE_WD3 = ""
            mFREE_WD4 = ""
            mFREE_WD5 = ""
            mMNT_FLG = 0
            ' New records are marked as user-entered unless the caller changes mKS_SB before
            ' calling Toroku.
            mKS_SB = KS_SB_USER
            ' Format yields the current local date as yyyyMMdd text, and CInt turns it into the
            ' eight-digit integer stored in KS_YMD.
            mKS_YMD = CInt(Format(Now, "yyyyMMdd"))
        End Sub

        ''' <summary>
        ''' Writes the fields to the row with key mKOKYAKU_CD. The flag controls which paths may
        ''' run. If no row exists, Insert or Auto adds one. If a row exists, Update or Auto
        ''' overwrites it. Any other pairing writes nothing and returns False. For example, Insert
        ''' on an existing key returns False and leaves the row unchanged.
        ''' </summary>
        Public Function Toroku(ByVal torokuFlg As trkFlg) As Boolean
            Toroku = False
            Dim Rs As ADODB.Recordset
            Dim Sql As String
            Dim SysCn As Boolean

            Try
                ' The result is assumed True and cleared only on a refused flag, a failed connect,
                ' or an exception.
                Toroku = True

                ' SysCn records whether this call opened the connection. Only then is it closed
                ' here, which leaves a caller-owned Cn open.
                If Cn Is Nothing Then
                    If Dbo_Connect() = False Then
                        Toroku = False
                        Exit Function
                    End If
                    SysCn = True
                End If

                Sql = ""
                ' The key is an Integer, so CStr produces only digits and an optional minus sign.
                ' For example, code 1205 gives "...Where KOKYAKU_CD=1205".
                Sql = "Select * From MSTKOKYAKU Where KOKYAKU_CD=" & CStr(mKOKYAKU_CD)

                Rs = New ADODB.Recordset

                ' A keyset cursor with pessimistic locking makes the recordset updatable in place,
                ' which AddNew and Update below both need.
                Call Rs.Open(Sql, Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' Immediately after Open on a key match, EOF is true only when no row has this
                ' KOKYAKU_CD.
                If Rs.EOF = True Then
                    If torokuFlg = trkFlg.torokuInsert Or torokuFlg = trkFlg.torokuAuto Then
                        Rs.AddNew()
                        ' The key is written only on insert. The update branch leaves KOKYAKU_CD
                        ' as it is.
                        Rs.Fields(nKOKYAKU_CD).Value = mKOKYAKU_CD

                        Rs.Fields(nKOKYAKU_NM1).Value = mKOKYAKU_NM1
                        Rs.Fields(nKOKYAKU_NM2).Value = mKOKYAKU_NM2
                        Rs.Fields(nKOKYAKU_RYAKU).Value = mKOKYAKU_RYAKU
                        Rs.Fields(nKOKYAKU_KANA).Value = mKOKYAKU_KANA
                        Rs.Fields(nKOKYAKU_TANTO_NM).Value = mKOKYAKU_TANTO_NM
                        Rs.Fields(nKOKYAKU_KBN).Value = mKOKYAKU_KBN
                        Rs.Fields(nKEIYAKU_KBN).Value = mKEIYAKU_KBN
                        Rs.Fields(nGYOKUMI_CD).Value = mGYOKUMI_CD
                        Rs.Fields(nSB_KKRATE).Value = mSB_KKRATE
                        Rs.Fields(nBH_KKRATE).Value = mBH_KKRATE
                        Rs.Fields(nJUSHO_CD1).Value = mJUSHO_CD1
                        Rs.Fields(nYUBIN_NO1).Value = mYUBIN_NO1
                        Rs.Fields(nADDR1_1).Value = mADDR1_1
                        Rs.Fields(nADDR1_2).Value = mADDR1_2
                        Rs.Fields(nADDR1_3).Value = mADDR1_3
                        Rs.Fields(nEMAIL1).Value = mEMAIL1
                        Rs.Fields(nTEL1).Value = mTEL1
                        Rs.Fields(nFAX1).Value = mFAX1
                        Rs.Fields(nKEITEL1).Value = mKEITEL1
                        Rs.Fields(nKINMU_NM).Value = mKINMU_NM
                        Rs.Fields(nYUBIN_NO2).Value = mYUBIN_NO2
                        Rs.Fields(nADDR2_1).Value = mADDR2_1
                        Rs.Fields(nADDR2_2).Value = mADDR2_2
                        Rs.Fields(nADDR2_3).Value = mADDR2_3
                        Rs.Fields(nEMAIL2).Value = mEMAIL2
                        Rs.Fields(nTEL2).Value = mTEL2
                        Rs.Fields(nFAX2).Value = mFAX2
                        Rs.Fields(nSHIME_DD).Value = mSHIME_DD
                        Rs.Fields(nKAISHU_DD).Value = mKAISHU_DD
                        Rs.Fields(nKAISHU_KBN).Value = mKAISHU_KBN
                        Rs.Fields(nTANTO_CD).Value = mTANTO_CD
                        Rs.Fields(nSEIKYU_KBN).Value = mSEIKYU_KBN
                        Rs.Fields(nDM_KBN).Value = mDM_KBN
                        Rs.Fields(nSHOKU_CD).Value = mSHOKU_CD
                        Rs.Fields(nTANJO_YMD).Value = mTANJO_YMD
                        Rs.Fields(nKEY_WORD).Value = mKEY_WORD
                        Rs.Fields(nFREE_WD1).Value = mFREE_WD1
                        Rs.Fields(nFREE_WD2).Value = mFREE_WD2
                        Rs.Fields(nFREE_WD3).Value = mFREE_WD3
                        Rs.Fields(nFREE_WD4).Value = mFREE_WD4
                        Rs.Fields(nFREE_WD5).Value = mFREE_WD5
                        Rs.Fields(nMNT_FLG).Value = mMNT_FLG
                        Rs.Fields(nKS_SB).Value = mKS_SB
                        Rs.Fields(nKS_YMD).Value = mKS_YMD

                        ' Nothing is saved until Update. An exception from a column constraint or
                        ' type mismatch goes to the Catch, and the result is False.
                        Rs.Update()
                    Else
                        ' The row is missing and the flag is torokuUpdate, so no row is created.
                        Toroku = False
                    End If
                Else
                    ' With Auto, an existing row is overwritten, so the caller gets an upsert from
                    ' one call.
                    If torokuFlg = trkFlg.torokuUpdate Or torokuFlg = trkFlg.torokuAuto Then

                        ' Every non-key column is overwritten from the fields, so load the row
                        ' first with Sansho if only some fields are meant to change.
                        Rs.Fields(nKOKYAKU_NM1).Value = mKOKYAKU_NM1
                        Rs.Fields(nKOKYAKU_NM2).Value = mKOKYAKU_NM2
                        Rs.Fields(nKOKYAKU_RYAKU).Value = mKOKYAKU_RYAKU
                        Rs.Fields(nKOKYAKU_KANA).Value = mKOKYAKU_KANA
                        Rs.Fields(nKOKYAKU_TANTO_NM).Value = mKOKYAKU_TANTO_NM
                        Rs.Fields(nKOKYAKU_KBN).Value = mKOKYAKU_KBN
                        Rs.Fields(nKEIYAKU_KBN).Value = mKEIYAKU_KBN
                        Rs.Fields(nGYOKUMI_CD).Value = mGYOKUMI_CD
                        Rs.Fields(nSB_KKRATE).Value = mSB_KKRATE
                        Rs.Fields(nBH_KKRATE).Value = mBH_KKRATE
                        Rs.Fields(nJUSHO_CD1).Value = mJUSHO_CD1
                        Rs.Fields(nYUBIN_NO1).Value = mYUBIN_NO1
                        Rs.Fields(nADDR1_1).Value = mADDR1_1
                        Rs.Fields(nADDR1_2).Value = mADDR1_2
                        Rs.Fields(nADDR1_3).Value = mADDR1_3
                        Rs.Fields(nEMAIL1).Value = mEMAIL1
                        Rs.Fields(nTEL1).Value = mTEL1
                        Rs.Fields(nFAX1).Value = mFAX1
                        Rs.Fields(nKEITEL1).Value = mKEITEL1
                        Rs.Fields(nKINMU_NM).Value = mKINMU_NM
                        Rs.Fields(nYUBIN_NO2).Value = mYUBIN_NO2
                        Rs.Fields(nADDR2_1).Value = mADDR2_1
                        Rs.Fields(nADDR2_2).Value = mADDR2_2
                        Rs.Fields(nADDR2_3).Value = mADDR2_3
                        Rs.Fields(nEMAIL2).Value = mEMAIL2
                        Rs.Fields(nTEL2).Value = mTEL2
                        Rs.Fields(nFAX2).Value = mFAX2
                        Rs.Fields(nSHIME_DD).Value = mSHIME_DD
                        Rs.Fields(nKAISHU_DD).Value = mKAISHU_DD
                        Rs.Fields(nKAISHU_KBN).Value = mKAISHU_KBN
                        Rs.Fields(nTANTO_CD).Value = mTANTO_CD
                        Rs.Fields(nSEIKYU_KBN).Value = mSEIKYU_KBN
                        Rs.Fields(nDM_KBN).Value = mDM_KBN
                        Rs.Fields(nSHOKU_CD).Value = mSHOKU_CD
                        Rs.Fields(nTANJO_YMD).Value = mTANJO_YMD
                        Rs.Fields(nKEY_WORD).Value = mKEY_WORD
                        Rs.Fields(nFREE_WD1).Value = mFREE_WD1
                        Rs.Fields(nFREE_WD2).Value = mFREE_WD2
                        Rs.Fields(nFREE_WD3).Value = mFREE_WD3
                        Rs.Fields(nFREE_WD4).Value = mFREE_WD4
                        Rs.Fields(nFREE_WD5).Value = mFREE_WD5
                        Rs.Fields(nMNT_FLG).Value = mMNT_FLG
                        Rs.Fields(nKS_SB).Value = mKS_SB
                        Rs.Fields(nKS_YMD).Value = mKS_YMD

                        ' Saves the modified current row through the same locked cursor.
                        Rs.Update()
                    Else
                        ' The row exists but the flag is torokuInsert, so the existing row is left
                        ' untouched and False signals a duplicate key.
                        Toroku = False
                    End If
                End If
                ' The recordset is closed before the connection, so Dbo_Close runs with no open
                ' cursor from this call.
                Rs.Close()
                Rs = Nothing


                ' Closes only a connection this call opened itself.
                If SysCn = True Then Call Dbo_Close()

            Catch ex As System.Exception

                ' On any exception, the recordset and any self-opened connection are released, and
                ' the method returns False.
                Call errorCatchDialog(ex, "")
                Call Rs_Close(Rs)

                If SysCn = True Then Call Dbo_Close()

                ' Overrides the True assumed at the start, so callers see False for every
                ' exception path.
                Toroku = False

            End Try

        End Function

        ''' <summary>
        ''' Soft-deletes the row with key mKOKYAKU_CD instead of removing it. Returns True when a
        ''' row was marked and False when no row exists, the connection fails, or an exception
        ''' occurs.
        ''' </summary>
        Public Function Sakujo() As Boolean
            Sakujo = False
            Dim Rs As ADODB.Recordset
            Dim Sql As String
            Dim SysCn As Boolean

            Try
                ' The result is assumed True and cleared when the row is missing or an error
                ' occurs.
                Sakujo = True

                ' Uses the same connection-ownership rule as Toroku, so a caller-owned Cn stays
                ' open.
                If Cn Is Nothing Then
                    If Dbo_Connect() = False Then
                        Sakujo = False
                        Exit Function
                    End If
                    SysCn = True
                End If

                Sql = ""
                Sql = "Select * From MSTKOKYAKU Where KOKYAKU_CD=" & CStr(mKOKYAKU_CD)

                Rs = New ADODB.Recordset

                Call Rs.Open(Sql, Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                ' A missing key is reported as False rather than treated as already deleted.
                If Rs.EOF = True Then
                    Sakujo = False
                Else
                    ' MNT_FLG is cleared together with the deletion mark.
                    Rs.Fields(nMNT_FLG).Value = 0
                    ' After this, the row stays in the table, and Sansho reports it as
                    ' errorDelData while still loading its fields.
                    Rs.Fields(nKS_SB).Value = KS_SB_DEL
                    ' The stamp is this instance's construction date, not a date read from the
                    ' row.
                    Rs.Fields(nKS_YMD).Value = mKS_YMD

                    Rs.Update()
                End If

                ' The recordset is released before the optional connection close, in the same
                ' order as Toroku.
                Rs.Close()
                Rs = Nothing


                ' Closes only a connection this call opened itself.
                If SysCn = True Then Call Dbo_Close()

            Catch ex As System.Exception

                ' Error cleanup mirrors Toroku: the dialog, the recordset close, the optional
                ' connection close, then a False result.
                Call errorCatchDialog(ex, "")
                Call Rs_Close(Rs)

                If SysCn = True Then Call Dbo_Close()

                Sakujo = False

            End Try

        End Function

        ''' <summary>
        ''' Loads the row with key mKOKYAKU_CD into the fields. The result reports whether the row
        ''' was found and whether it is marked deleted.
        ''' </summary>
        Public Function Sansho() As Byte
            Dim Rs As ADODB.Recordset
            Dim Sql As String
            Dim SysCn As Boolean

            Try

                ' Return codes are the sanshoError values as a Byte: errorNothing (0) for a live
                ' row found, errorKey (1) for a negative code, errorNoData (2) for no row,
                ' errorDelData (3) for a soft-deleted row (its fields are still loaded), and
                ' errorOther (99) for a connection failure or exception.
                Sansho = sanshoError.errorNothing

                ' A negative key is rejected before any connection is opened. Zero is accepted and
                ' looked up like any other code.
                If mKOKYAKU_CD < 0 Then
                    Sansho = sanshoError.errorKey
                    Exit Function
                End If

                ' The connection is opened only after the key check, so an errorKey return never
                ' touches the database.
                If Cn Is Nothing Then
                    If Dbo_Connect() = False Then
                        Sansho = sanshoError.errorOther
                        Exit Function
                    End If
                    SysCn = True
                End If

                Sql = ""
                Sql = "Select * From MSTKOKYAKU Where KOKYAKU_CD=" & CStr(mKOKYAKU_CD)

                Rs = New ADODB.Recordset

                Call Rs.Open(Sql, Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                ' On errorNoData, the fields keep whatever values they held before the call.
                If Rs.EOF = True Then
                    Sansho = sanshoError.errorNoData
                Else

                    ' Option Strict Off lets each Field.Value convert implicitly to the field's
                    ' type. A value that cannot convert throws, and the method returns errorOther
                    ' with some fields already overwritten.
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
                    ' KS_SB is loaded, but KS_YMD is not, so mKS_YMD keeps its construction-time
                    ' value.
                    mKS_SB = Rs.Fields(nKS_SB).Value

                    ' The status is checked only after all fields are loaded, so a deleted row
                    ' returns errorDelData with its full data available to the caller.
                    If mKS_SB = KS_SB_DEL Then Sansho = sanshoError.errorDelData

                End If

                ' The recordset is closed on both the found and not-found paths before the
                ' optional connection close.
                Rs.Close()
                Rs = Nothing

                ' Closes only a connection this call opened itself.
                If SysCn = True Then Call Dbo_Close()

            Catch ex As System.Exception

                ' Any exception during the open or the field reads ends here. The recordset and
                ' any self-opened connection are released.
                Call errorCatchDialog(ex, "")
                Call Rs_Close(Rs)

                If SysCn = True Then Call Dbo_Close()

                ' Replaces any earlier result, including errorDelData, so the caller sees only
                ' errorOther after an exception.
                Sansho = sanshoError.errorOther

            End Try

        End Function

    End Class

End Class
