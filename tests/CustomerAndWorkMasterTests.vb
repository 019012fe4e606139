''' <summary>mstAccessCommon's classes for the customer, vehicle, name, staff, address, part and work masters.</summary>
Public Class CustomerAndWorkMasterTests
    Inherits MasterTest

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this runs before every test and removes rows
    ''' under each key the tests use: codes 9001 to 9009 (only 9001 for MSTSHIRUI), maker 201, kinds
    ''' 2 and 250, and every address code beginning with M.
    ''' </summary>
    Public Sub New()
        Exec("DELETE FROM MSTKOKYAKU WHERE KOKYAKU_CD BETWEEN 9001 AND 9009")
        Exec("DELETE FROM MSTSHARYO WHERE SHARYO_CD BETWEEN 9001 AND 9009")
        Exec("DELETE FROM MSTSHIRUI WHERE KATA_NO=9001")
        Exec("DELETE FROM MSTSHAMEI WHERE MAKER_CD=201")
        Exec("DELETE FROM MSTTANTO WHERE TANTO_CD BETWEEN 9001 AND 9009")
        Exec("DELETE FROM MSTJUSHO WHERE JUSHO_CD LIKE 'M%'")
        Exec("DELETE FROM MSTMEISHO WHERE MEISHO_KBN IN (2,250)")
        Exec("DELETE FROM MSTBUHIN WHERE BUHIN_CD BETWEEN 9001 AND 9009")
        Exec("DELETE FROM MSTSAGYOH WHERE SAGYO_CD BETWEEN 9001 AND 9009")
        Exec("DELETE FROM MSTSAGYOI WHERE SAGYO_CD BETWEEN 9001 AND 9009")
    End Sub

    <Fact>
    Public Sub Kokyaku_TorokuSanshoSakujo()
        Dim k As New mstKOKYAKU_Access With {.mKOKYAKU_CD = 9001, .mKOKYAKU_NM1 = "山田商事", .mTEL1 = "03-1234-5678", .mSHIME_DD = 20, .mTANTO_CD = 3, .mTANJO_YMD = 19800101}
        Assert.True(k.Toroku(trkFlg.torokuInsert))

        ' A fresh object keyed only by code shows that Sansho fills the fields from the stored row
        ' and returns 0 when the row is found and live.
        Dim r As New mstKOKYAKU_Access With {.mKOKYAKU_CD = 9001}
        Assert.Equal(CByte(0), r.Sansho())
        Assert.Equal("山田商事", r.mKOKYAKU_NM1)
        Assert.Equal("03-1234-5678", r.mTEL1)
        Assert.Equal(CByte(20), r.mSHIME_DD)
        Assert.Equal(CShort(3), r.mTANTO_CD)
        Assert.Equal(19800101, r.mTANJO_YMD)
        ' The test never set mKS_SB, so Toroku must stamp the new row with KS_SB_USER for Sansho
        ' to read it back.
        Assert.Equal(KS_SB_USER, r.mKS_SB)

        ' Sakujo keeps the customer row: it sets KS_SB to 9 and MNT_FLG to 0, and Sansho then
        ' answers 3 for that code.
        Assert.True(r.Sakujo())
        Assert.Equal("9|0", Scalar("SELECT CONCAT_WS('|',KS_SB,MNT_FLG) FROM MSTKOKYAKU WHERE KOKYAKU_CD=9001"))
        Assert.Equal(CByte(3), New mstKOKYAKU_Access With {.mKOKYAKU_CD = 9001}.Sansho())
    End Sub

    <Fact>
    Public Sub Kokyaku_EditLock()
        ' On a code with no row, HAITASansho answers 0 and leaves a placeholder row with KS_SB 9
        ' and MNT_FLG 1, and a second caller then gets 3 for the same code.
        Dim k As New mstKOKYAKU_Access With {.mKOKYAKU_CD = 9002}
        Assert.Equal(CByte(0), k.HAITASansho())
        Assert.Equal("9|1", Scalar("SELECT CONCAT_WS('|',KS_SB,MNT_FLG) FROM MSTKOKYAKU WHERE KOKYAKU_CD=9002"))
        Assert.Equal(CByte(3), New mstKOKYAKU_Access With {.mKOKYAKU_CD = 9002}.HAITASansho())
        ' Haita_Reset(0) removes that placeholder row outright.
        Assert.True(k.Haita_Reset(0))
        Assert.Null(Scalar("SELECT KOKYAKU_CD FROM MSTKOKYAKU WHERE KOKYAKU_CD=9002"))

        Assert.True(New mstKOKYAKU_Access With {.mKOKYAKU_CD = 9003, .mKOKYAKU_NM1 = "鈴木"}.Toroku(trkFlg.torokuInsert))
        ' On a stored, live row, HAITASansho answers 1, loads the fields and sets MNT_FLG to 1,
        ' and while the flag is 1 another caller gets 2.
        Dim first As New mstKOKYAKU_Access With {.mKOKYAKU_CD = 9003}
        Assert.Equal(CByte(1), first.HAITASansho())
        Assert.Equal("鈴木", first.mKOKYAKU_NM1)
        Assert.Equal(1, CInt(Scalar("SELECT MNT_FLG FROM MSTKOKYAKU WHERE KOKYAKU_CD=9003")))
        Assert.Equal(CByte(2), New mstKOKYAKU_Access With {.mKOKYAKU_CD = 9003}.HAITASansho())
        ' Haita_Reset(1) only clears MNT_FLG and leaves the row, so the next HAITASansho gets 1
        ' again.
        Assert.True(first.Haita_Reset(1))
        Assert.Equal(0, CInt(Scalar("SELECT MNT_FLG FROM MSTKOKYAKU WHERE KOKYAKU_CD=9003")))
        Assert.Equal(CByte(1), New mstKOKYAKU_Access With {.mKOKYAKU_CD = 9003}.HAITASansho())
    End Sub

    <Fact>
    Public Sub Sharyo_TorokuSanshoSakujo()
        Dim s As New mstSHARYO_Access With {.mSHARYO_CD = 9001, .mSHANO_RIKUUN = "品川", .mSHANO_BANGO = "12-34", .mKATA_NO = 12345, .mMAKER_CD = 1, .mNAGASA = 470, .mSHOYUSHA_CD = 9001, .mBIKO = "社用車"}
        Assert.True(s.Toroku(trkFlg.torokuInsert))

        Dim r As New mstSHARYO_Access With {.mSHARYO_CD = 9001}
        Assert.Equal(CByte(0), r.Sansho())
        Assert.Equal("品川", r.mSHANO_RIKUUN)
        Assert.Equal(12345, r.mKATA_NO)
        Assert.Equal(CShort(470), r.mNAGASA)
        Assert.Equal("社用車", r.mBIKO)

        ' Like customer rows, vehicle rows stay after Sakujo with KS_SB 9, and Sansho then answers
        ' 3.
        Assert.True(r.Sakujo())
        Assert.Equal(9, CInt(Scalar("SELECT KS_SB FROM MSTSHARYO WHERE SHARYO_CD=9001")))
        Assert.Equal(CByte(3), New mstSHARYO_Access With {.mSHARYO_CD = 9001}.Sansho())
    End Sub

    <Fact>
    Public Sub Sharyo_EditLock()
        Dim s As New mstSHARYO_Access With {.mSHARYO_CD = 9002}
        Assert.Equal(CByte(0), s.HAITASansho())
        Assert.Equal("9|1", Scalar("SELECT CONCAT_WS('|',KS_SB,MNT_FLG) FROM MSTSHARYO WHERE SHARYO_CD=9002"))
        ' Unlike the customer class, a second HAITASansho on a vehicle placeholder answers 2, not
        ' 3.
        Assert.Equal(CByte(2), New mstSHARYO_Access With {.mSHARYO_CD = 9002}.HAITASansho())
        Assert.True(s.Haita_Reset(0))
        Assert.Null(Scalar("SELECT SHARYO_CD FROM MSTSHARYO WHERE SHARYO_CD=9002"))

        Assert.True(New mstSHARYO_Access With {.mSHARYO_CD = 9003, .mSHANO_KIGO = "あ"}.Toroku(trkFlg.torokuInsert))
        Dim first As New mstSHARYO_Access With {.mSHARYO_CD = 9003}
        Assert.Equal(CByte(1), first.HAITASansho())
        Assert.Equal("あ", first.mSHANO_KIGO)
        Assert.Equal(CByte(2), New mstSHARYO_Access With {.mSHARYO_CD = 9003}.HAITASansho())
        Assert.True(first.Haita_Reset(1))
        Assert.Equal(0, CInt(Scalar("SELECT MNT_FLG FROM MSTSHARYO WHERE SHARYO_CD=9003")))
    End Sub

    <Fact>
    Public Sub EditLock_WhenConnectingFails_ReturnsTheErrorCode()
        ' The shared connection is closed first so that each HAITASansho must connect again inside
        ' WithoutIni, and both classes must then return 99 instead of throwing.
        Db_Access.Dbo_Close()
        WithoutIni(Sub()
                       Assert.Equal(CByte(99), New mstKOKYAKU_Access With {.mKOKYAKU_CD = 9004}.HAITASansho())
                       Assert.Equal(CByte(99), New mstSHARYO_Access With {.mSHARYO_CD = 9004}.HAITASansho())
                   End Sub)
    End Sub

    <Fact>
    Public Sub Shirui_TorokuSanshoSakujo_AndLiveBranchCount()
        ' The branch key is KATA_NO, RUI_NO and SHIRUI_EDA_NO, and getKsRk_Count takes only the
        ' first two.
        Dim s As New mstSHIRUI_Access With {.mKATA_NO = 9001, .mRUI_NO = 1, .mSHIRUI_EDA_NO = 2, .mKATASHIKI = "ABC-123", .mHAIKIRYO = 1500, .mNAGASA = 4500}
        Assert.True(s.Toroku(trkFlg.torokuInsert))
        ' With exactly one live branch, getKsRk_Count returns 1 and also copies that branch's
        ' number, 2, into mSHIRUI_EDA_NO.
        Assert.Equal(CByte(1), New mstSHIRUI_Access With {.mKATA_NO = 9001, .mRUI_NO = 1}.getKsRk_Count())
        Dim found As New mstSHIRUI_Access With {.mKATA_NO = 9001, .mRUI_NO = 1}
        found.getKsRk_Count()
        Assert.Equal(CByte(2), found.mSHIRUI_EDA_NO)

        Dim r As New mstSHIRUI_Access With {.mKATA_NO = 9001, .mRUI_NO = 1, .mSHIRUI_EDA_NO = 2}
        Assert.Equal(sanshoError.errorNothing, r.Sansho())
        Assert.Equal("ABC-123", r.mKATASHIKI)
        Assert.Equal(CShort(1500), r.mHAIKIRYO)
        Assert.Equal(4500, r.mNAGASA)

        ' Branch 3 is stored with KS_SB 9, so the count over branches 2, 3 and 4 comes to 2,
        ' because rows with KS_SB 9 are not counted.
        Assert.True(New mstSHIRUI_Access With {.mKATA_NO = 9001, .mRUI_NO = 1, .mSHIRUI_EDA_NO = 3, .mKS_SB = 9}.Toroku(trkFlg.torokuInsert))
        Assert.True(New mstSHIRUI_Access With {.mKATA_NO = 9001, .mRUI_NO = 1, .mSHIRUI_EDA_NO = 4}.Toroku(trkFlg.torokuInsert))
        Assert.Equal(CByte(2), New mstSHIRUI_Access With {.mKATA_NO = 9001, .mRUI_NO = 1}.getKsRk_Count())
        ' torokuAuto on the deleted branch 3 is refused with False, and the row still reads as
        ' errorDelData afterwards.
        Assert.False(New mstSHIRUI_Access With {.mKATA_NO = 9001, .mRUI_NO = 1, .mSHIRUI_EDA_NO = 3, .mKATASHIKI = "X"}.Toroku(trkFlg.torokuAuto))
        Assert.Equal(sanshoError.errorDelData, New mstSHIRUI_Access With {.mKATA_NO = 9001, .mRUI_NO = 1, .mSHIRUI_EDA_NO = 3}.Sansho())

        ' Unlike the customer and vehicle masters, this Sakujo deletes the row, so Sansho then
        ' gives errorNoData rather than errorDelData.
        Assert.True(r.Sakujo())
        Assert.Null(Scalar("SELECT KATA_NO FROM MSTSHIRUI WHERE KATA_NO=9001 AND SHIRUI_EDA_NO=2"))
        Assert.Equal(sanshoError.errorNoData, r.Sansho())
    End Sub

    <Fact>
    Public Sub Shamei_TorokuSanshoSakujo_AndMakerList()
        Assert.True(New mstSHAMEI_Access With {.mMAKER_CD = 201, .mSHAMEI_CD = 2, .mSHAMEI_NM = "ビスタ"}.Toroku(trkFlg.torokuInsert))
        Assert.True(New mstSHAMEI_Access With {.mMAKER_CD = 201, .mSHAMEI_CD = 3, .mSHAMEI_NM = "アリオン"}.Toroku(trkFlg.torokuInsert))
        ' Code 4 is stored with KS_SB 9, so the maker list below must skip it and hold only codes
        ' 2 and 3.
        Assert.True(New mstSHAMEI_Access With {.mMAKER_CD = 201, .mSHAMEI_CD = 4, .mSHAMEI_NM = "カムリ", .mKS_SB = 9}.Toroku(trkFlg.torokuInsert))

        Dim r As New mstSHAMEI_Access With {.mMAKER_CD = 201, .mSHAMEI_CD = 2}
        Assert.Equal(sanshoError.errorNothing, r.Sansho())
        Assert.Equal("ビスタ", r.mSHAMEI_NM)

        ' mstSHAMEI_All(201) loads the live names of maker 201, and the asserts pin アリオン (code 3)
        ' at index 0 and code 2 at index 1, so its order is not by SHAMEI_CD.
        Dim all As New mstSHAMEI_All(201)
        Assert.Equal(2, all.mRecordCount)
        Assert.Equal("アリオン", all.GetRecordI(0).mSHAMEI_NM)
        Assert.Equal(CShort(2), all(1).mSHAMEI_CD)
        ' An index past the end gives Nothing rather than an exception.
        Assert.Null(all.GetRecordI(2))
        ' GetRecordPK maps maker and name code to a list index, or to -1 when no entry matches,
        ' since maker 0 is not in this list.
        Assert.Equal(1, all.GetRecordPK(201, 2))
        Assert.Equal(-1, all.GetRecordPK(0, 4))

        ' Name rows are deleted outright by Sakujo.
        Assert.True(r.Sakujo())
        Assert.Null(Scalar("SELECT SHAMEI_CD FROM MSTSHAMEI WHERE MAKER_CD=201 AND SHAMEI_CD=2"))
        Assert.Equal(sanshoError.errorNoData, r.Sansho())
    End Sub

    <Fact>
    Public Sub Tanto_TorokuSanshoSakujo_AndStaffList()
        ' Code 9002 is inserted before 9001, so the list checks below show the order does not
        ' follow insertion.
        Assert.True(New mstTANTO_Access With {.mTANTO_CD = 9002, .mTANTO_KBN = 1, .mTANTO_NM = "佐藤"}.Toroku(trkFlg.torokuInsert))
        Assert.True(New mstTANTO_Access With {.mTANTO_CD = 9001, .mTANTO_NM = "高橋"}.Toroku(trkFlg.torokuInsert))

        Dim r As New mstTANTO_Access With {.mTANTO_CD = 9002}
        Assert.Equal(sanshoError.errorNothing, r.Sansho())
        Assert.Equal("佐藤", r.mTANTO_NM)
        Assert.Equal(CByte(1), r.mTANTO_KBN)

        ' Indexes are looked up rather than fixed because the table may hold staff outside the
        ' test codes, and 9001 must sit right before 9002, so the list is ordered by TANTO_CD.
        Dim all As New mstTANTO_All()
        Dim first As Integer = all.GetRecordPK(9001)
        Assert.Equal(first + 1, all.GetRecordPK(9002))
        Assert.Equal("高橋", all(first).mTANTO_NM)
        Assert.Equal(-1, all.GetRecordPK(9009))

        ' Staff Sakujo marks KS_SB 9, yet, unlike the parts master, Sansho then answers
        ' errorNoData, and a new staff list leaves the row out.
        Assert.True(r.Sakujo())
        Assert.Equal(9, CInt(Scalar("SELECT KS_SB FROM MSTTANTO WHERE TANTO_CD=9002")))
        Assert.Equal(sanshoError.errorNoData, r.Sansho())
        Assert.Equal(-1, New mstTANTO_All().GetRecordPK(9002))
    End Sub

    <Fact>
    Public Sub Jusho_TorokuSanshoSansho2Sakujo()
        ' Both rows share JUSHO_CD M01 and differ in YUBIN_NO, and both are stored, so one code
        ' can hold several postal codes.
        Assert.True(New mstJUSHO_Access With {.mJUSHO_CD = "M01", .mYUBIN_NO = "1000001", .mJUSHO_NM1 = "東京都千代田区", .mJUSHO_NM2 = "千代田"}.Toroku(trkFlg.torokuInsert))
        Assert.True(New mstJUSHO_Access With {.mJUSHO_CD = "M01", .mYUBIN_NO = "1000002", .mJUSHO_NM1 = "東京都千代田区", .mJUSHO_NM2 = "丸の内"}.Toroku(trkFlg.torokuInsert))
        Assert.Equal(2L, Scalar("SELECT COUNT(*) FROM MSTJUSHO WHERE JUSHO_CD='M01'"))

        ' Sansho needs only the code, and both rows share JUSHO_NM1, so the test does not pin
        ' which of them it reads.
        Dim r As New mstJUSHO_Access With {.mJUSHO_CD = "M01"}
        Assert.Equal(sanshoError.errorNothing, r.Sansho())
        Assert.Equal("東京都千代田区", r.mJUSHO_NM1)
        ' Sansho2 reads the single row for a code and postal code pair.
        Dim r2 As New mstJUSHO_Access With {.mJUSHO_CD = "M01", .mYUBIN_NO = "1000002"}
        Assert.Equal(sanshoError.errorNothing, r2.Sansho2())
        Assert.Equal("丸の内", r2.mJUSHO_NM2)
        Assert.Equal(sanshoError.errorNoData, New mstJUSHO_Access With {.mJUSHO_CD = "M01", .mYUBIN_NO = "1000003"}.Sansho2())
        ' An object with no code gives errorKey from Sansho, and Sansho2 also gives errorKey when
        ' the postal code is missing.
        Assert.Equal(sanshoError.errorKey, New mstJUSHO_Access().Sansho())
        Assert.Equal(sanshoError.errorKey, New mstJUSHO_Access With {.mJUSHO_CD = "M01"}.Sansho2())

        ' After Sakujo on the object read by code alone, the 1000001 row reads as errorDelData.
        Assert.True(r.Sakujo())
        Assert.Equal(sanshoError.errorDelData, New mstJUSHO_Access With {.mJUSHO_CD = "M01", .mYUBIN_NO = "1000001"}.Sansho2())
    End Sub

    <Fact>
    Public Sub Meisho_TorokuSanshoSakujo_AndKindList()
        ' Kind 250 gets two names, with code 2 inserted before code 1, and kind 2 gets one, so the
        ' kind list below can be checked for order and for filtering by kind.
        Assert.True(New mstMEISHO_Access With {.mMEISHO_KBN = 250, .mMEISHO_CD = 2, .mMEISHO = "乗用", .mMEISHO_YOMI = "ジョウヨウ"}.Toroku(trkFlg.torokuInsert))
        Assert.True(New mstMEISHO_Access With {.mMEISHO_KBN = 250, .mMEISHO_CD = 1, .mMEISHO = "貨物"}.Toroku(trkFlg.torokuInsert))
        Assert.True(New mstMEISHO_Access With {.mMEISHO_KBN = 2, .mMEISHO_CD = 1, .mMEISHO = "品川"}.Toroku(trkFlg.torokuInsert))

        Dim r As New mstMEISHO_Access With {.mMEISHO_KBN = 250, .mMEISHO_CD = 2}
        Assert.Equal(sanshoError.errorNothing, r.Sansho())
        Assert.Equal("乗用", r.mMEISHO)
        Assert.Equal("ジョウヨウ", r.mMEISHO_YOMI)

        ' mstMEISHO_All(250) holds only kind 250, ordered by MEISHO_CD (code 1, 貨物, at index 0 and
        ' code 2 at index 1), and a kind 2 key gives -1.
        Dim all As New mstMEISHO_All(250)
        Assert.Equal(2, all.mRecordCount)
        Assert.Equal("貨物", all(0).mMEISHO)
        Assert.Equal(1, all.GetRecordPK(250, 2))
        Assert.Equal(-1, all.GetRecordPK(2, 1))

        ' On the kind 250 row, Sakujo marks KS_SB 9 and a new list drops it, while on the kind 2
        ' row it deletes the row outright.
        Assert.True(r.Sakujo())
        Assert.Equal(9, CInt(Scalar("SELECT KS_SB FROM MSTMEISHO WHERE MEISHO_KBN=250 AND MEISHO_CD=2")))
        Assert.Equal(1, New mstMEISHO_All(250).mRecordCount)
        Assert.True(New mstMEISHO_Access With {.mMEISHO_KBN = 2, .mMEISHO_CD = 1}.Sakujo())
        Assert.Null(Scalar("SELECT MEISHO_CD FROM MSTMEISHO WHERE MEISHO_KBN=2 AND MEISHO_CD=1"))
    End Sub

    <Fact>
    Public Sub Buhin_TorokuSanshoSakujo()
        Assert.True(New mstBUHIN_Access With {.mBUHIN_CD = 9001, .mBUHIN_KBN = 10, .mBUHIN_NM = "エンジンオイル", .mUNIT = "L", .mBUHIN_TNK = 1200, .mSHUKEI_KBN = 2}.Toroku(trkFlg.torokuInsert))

        Dim r As New mstBUHIN_Access With {.mBUHIN_CD = 9001}
        Assert.Equal(sanshoError.errorNothing, r.Sansho())
        Assert.Equal("エンジンオイル", r.mBUHIN_NM)
        Assert.Equal(1200, r.mBUHIN_TNK)
        Assert.Equal(CByte(2), r.mSHUKEI_KBN)

        ' Parts rows stay after Sakujo, and Sansho then reports them as errorDelData.
        Assert.True(r.Sakujo())
        Assert.Equal(sanshoError.errorDelData, New mstBUHIN_Access With {.mBUHIN_CD = 9001}.Sansho())
    End Sub

    ''' <summary>
    ''' This builds a work header with one item per part code, numbered from 1 in mTUBAN, so
    ''' Sagyo(9001, 1, 501, 502) gives TUBAN 1 with part 501, TUBAN 2 with part 502 and
    ''' mSAGYO_ITEM_CNT 2.
    ''' </summary>
    Private Shared Function Sagyo(ByVal cd As Short, ByVal eda As Byte, ByVal ParamArray buhin() As Short) As mstSAGYO_Access
        Dim s As New mstSAGYO_Access With {.mSAGYO_CD = cd, .mSAGYO_EDA = eda, .mSAGYO_NM1 = "オイル交換", .mSAGYO_NM2 = "エレメント", .mSAGYO_ITEM_CNT = CByte(buhin.Length)}
        ' With no part codes, buhin.Length is 0 and ReDim to -1 gives an empty array, which
        ' matches the count of 0.
        ReDim s.mSAGYO_ITEM(buhin.Length - 1)
        For i As Integer = 0 To buhin.Length - 1
            s.mSAGYO_ITEM(i).mTUBAN = CByte(i + 1)
            s.mSAGYO_ITEM(i).mBUHIN_CD = buhin(i)
        Next
        Return s
    End Function

    <Fact>
    Public Sub Sagyo_TorokuSanshoSakujo_WithItems()
        ' Toroku writes the header to MSTSAGYOH and one MSTSAGYOI row per item.
        Assert.True(Sagyo(9001, 1, 501, 502).Toroku(trkFlg.torokuInsert))
        Assert.Equal(2L, Scalar("SELECT COUNT(*) FROM MSTSAGYOI WHERE SAGYO_CD=9001 AND SAGYO_EDA=1"))

        Dim r As New mstSAGYO_Access With {.mSAGYO_CD = 9001, .mSAGYO_EDA = 1}
        Assert.Equal(sanshoError.errorNothing, r.Sansho())
        Assert.Equal("エレメント", r.mSAGYO_NM2)
        Assert.Equal(CByte(2), r.mSAGYO_ITEM_CNT)
        ' The part codes are sorted before comparing, so the test does not depend on the order in
        ' which Sansho reads the items.
        Assert.Equal({501S, 502S}, r.mSAGYO_ITEM.Select(Function(i) i.mBUHIN_CD).OrderBy(Function(c) c).ToArray())

        ' Sansho_NoEda looks up by SAGYO_CD alone: with one branch stored it succeeds and fills
        ' mSAGYO_EDA and the items, and once branch 2 exists it answers errorSomeData.
        Dim noEda As New mstSAGYO_Access With {.mSAGYO_CD = 9001}
        Assert.Equal(mstSAGYO_Access.sanshoFlexError.errorNothing, noEda.Sansho_NoEda())
        Assert.Equal(CByte(1), noEda.mSAGYO_EDA)
        Assert.Equal(CByte(2), noEda.mSAGYO_ITEM_CNT)
        Assert.True(Sagyo(9001, 2, 503).Toroku(trkFlg.torokuInsert))
        Assert.Equal(mstSAGYO_Access.sanshoFlexError.errorSomeData, New mstSAGYO_Access With {.mSAGYO_CD = 9001}.Sansho_NoEda())

        ' Sakujo marks only the header with KS_SB 9, and the item rows go only with the separate
        ' Sakujo_Item call.
        Assert.True(r.Sakujo())
        Assert.Equal(9, CInt(Scalar("SELECT KS_SB FROM MSTSAGYOH WHERE SAGYO_CD=9001 AND SAGYO_EDA=1")))
        Assert.Equal(sanshoError.errorDelData, New mstSAGYO_Access With {.mSAGYO_CD = 9001, .mSAGYO_EDA = 1}.Sansho())
        Assert.True(r.Sakujo_Item())
        Assert.Equal(0L, Scalar("SELECT COUNT(*) FROM MSTSAGYOI WHERE SAGYO_CD=9001 AND SAGYO_EDA=1"))
    End Sub

    <Fact>
    Public Sub Sagyo_SanshoNoEda_ClosesTheConnectionItOpened()
        ' With the shared connection closed first, Sansho_NoEda must open its own and close it
        ' again, leaving Db_Access.Cn as Nothing, even when nothing is found.
        Db_Access.Dbo_Close()
        Assert.Equal(mstSAGYO_Access.sanshoFlexError.errorNoData, New mstSAGYO_Access With {.mSAGYO_CD = 9006}.Sansho_NoEda())
        Assert.Null(Db_Access.Cn)
    End Sub

    <Fact>
    Public Sub Toroku_InsertOnAnExistingKeyAndUpdateOnAMissingOneWriteNothing()
        ' Each call hands AssertTorokuRules a writer, which builds the object on one test key with
        ' the given flag and name, and a query that reads that name back, and the constructor
        ' clears every one of these keys.
        AssertTorokuRules(Function(f, nm) New mstKOKYAKU_Access With {.mKOKYAKU_CD = 9009, .mKOKYAKU_NM1 = nm}.Toroku(f),
                          Function() Scalar("SELECT KOKYAKU_NM1 FROM MSTKOKYAKU WHERE KOKYAKU_CD=9009"))
        AssertTorokuRules(Function(f, nm) New mstSHARYO_Access With {.mSHARYO_CD = 9009, .mBIKO = nm}.Toroku(f),
                          Function() Scalar("SELECT BIKO FROM MSTSHARYO WHERE SHARYO_CD=9009"))
        AssertTorokuRules(Function(f, nm) New mstSHIRUI_Access With {.mKATA_NO = 9001, .mRUI_NO = 9, .mBIKO = nm}.Toroku(f),
                          Function() Scalar("SELECT BIKO FROM MSTSHIRUI WHERE KATA_NO=9001 AND RUI_NO=9"))
        AssertTorokuRules(Function(f, nm) New mstSHAMEI_Access With {.mMAKER_CD = 201, .mSHAMEI_CD = 9, .mSHAMEI_NM = nm}.Toroku(f),
                          Function() Scalar("SELECT SHAMEI_NM FROM MSTSHAMEI WHERE MAKER_CD=201 AND SHAMEI_CD=9"))
        AssertTorokuRules(Function(f, nm) New mstTANTO_Access With {.mTANTO_CD = 9009, .mTANTO_NM = nm}.Toroku(f),
                          Function() Scalar("SELECT TANTO_NM FROM MSTTANTO WHERE TANTO_CD=9009"))
        AssertTorokuRules(Function(f, nm) New mstJUSHO_Access With {.mJUSHO_CD = "M09", .mYUBIN_NO = "9", .mJUSHO_NM1 = nm}.Toroku(f),
                          Function() Scalar("SELECT JUSHO_NM1 FROM MSTJUSHO WHERE JUSHO_CD='M09'"))
        AssertTorokuRules(Function(f, nm) New mstMEISHO_Access With {.mMEISHO_KBN = 250, .mMEISHO_CD = 9, .mMEISHO = nm}.Toroku(f),
                          Function() Scalar("SELECT MEISHO FROM MSTMEISHO WHERE MEISHO_KBN=250 AND MEISHO_CD=9"))
        AssertTorokuRules(Function(f, nm) New mstBUHIN_Access With {.mBUHIN_CD = 9009, .mBUHIN_NM = nm}.Toroku(f),
                          Function() Scalar("SELECT BUHIN_NM FROM MSTBUHIN WHERE BUHIN_CD=9009"))
        AssertTorokuRules(Function(f, nm) New mstSAGYO_Access With {.mSAGYO_CD = 9009, .mSAGYO_NM1 = nm}.Toroku(f),
                          Function() Scalar("SELECT SAGYO_NM1 FROM MSTSAGYOH WHERE SAGYO_CD=9009"))
    End Sub

    <Fact>
    Public Sub Sansho_ReturnCodes()
        ' Customer and vehicle Sansho return bytes: 0 when found, 1 for a negative code and 2 when
        ' there is no row.
        Assert.True(New mstKOKYAKU_Access With {.mKOKYAKU_CD = 9004}.Toroku(trkFlg.torokuInsert))
        Assert.Equal(CByte(0), New mstKOKYAKU_Access With {.mKOKYAKU_CD = 9004}.Sansho())
        Assert.Equal(CByte(1), New mstKOKYAKU_Access With {.mKOKYAKU_CD = -1}.Sansho())
        Assert.Equal(CByte(2), New mstKOKYAKU_Access With {.mKOKYAKU_CD = 9005}.Sansho())

        Assert.Equal(CByte(1), New mstSHARYO_Access With {.mSHARYO_CD = -1}.Sansho())
        Assert.Equal(CByte(2), New mstSHARYO_Access With {.mSHARYO_CD = 9005}.Sansho())

        ' The other masters return sanshoError: errorKey for a negative key and errorNoData for a
        ' key with no row, and no test here inserts code 9005.
        Assert.Equal(sanshoError.errorKey, New mstSHIRUI_Access With {.mKATA_NO = -1}.Sansho())
        Assert.Equal(sanshoError.errorKey, New mstSHAMEI_Access With {.mMAKER_CD = -1}.Sansho())
        Assert.Equal(sanshoError.errorKey, New mstTANTO_Access With {.mTANTO_CD = -1}.Sansho())
        Assert.Equal(sanshoError.errorKey, New mstBUHIN_Access With {.mBUHIN_CD = -1}.Sansho())
        Assert.Equal(sanshoError.errorKey, New mstSAGYO_Access With {.mSAGYO_CD = -1}.Sansho())
        Assert.Equal(sanshoError.errorNoData, New mstBUHIN_Access With {.mBUHIN_CD = 9005}.Sansho())
        Assert.Equal(sanshoError.errorNoData, New mstSAGYO_Access With {.mSAGYO_CD = 9005}.Sansho())
        Assert.Equal(mstSAGYO_Access.sanshoFlexError.errorNoData, New mstSAGYO_Access With {.mSAGYO_CD = 9005}.Sansho_NoEda())
    End Sub

End Class
