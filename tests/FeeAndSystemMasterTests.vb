''' <summary>mstAccessCommon's classes for the group, set-work, fee, tax, insurance, layout and system masters.</summary>
Public Class FeeAndSystemMasterTests
    Inherits MasterTest

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this runs before every test. It removes rows
    ''' in the T-prefixed and 201–209 / 9001–9009 key ranges that these tests use. FILSYSTEM is
    ''' emptied completely because its Sansho takes no key.
    ''' </summary>
    Public Sub New()
        Exec("DELETE FROM MSTKSGRP WHERE KSGROUP_CD LIKE 'T%'")
        Exec("DELETE FROM MSTKSGRSGPT WHERE KSGROUP_CD LIKE 'T%'")
        Exec("DELETE FROM MSTSETSAGYOH WHERE SETSAGYO_CD BETWEEN 9001 AND 9009")
        Exec("DELETE FROM MSTSETSAGYOI WHERE SETSAGYO_CD BETWEEN 9001 AND 9009")
        Exec("DELETE FROM MSTTEBUN WHERE TEBUN_CD BETWEEN 201 AND 209")
        Exec("DELETE FROM MSTBANKINMEI WHERE BANKINMEI_CD BETWEEN 9001 AND 9009")
        Exec("DELETE FROM MSTWEGTAX WHERE WEGTAX_KBN BETWEEN 201 AND 209")
        Exec("DELETE FROM MSTJBSHOKEN WHERE JBSHOKEN_CD BETWEEN 201 AND 209")
        Exec("DELETE FROM MSTSHAKEN WHERE SHAKEN_KBN BETWEEN 201 AND 209")
        Exec("DELETE FROM MSTHKNCOMP WHERE HKNCOMP_CD BETWEEN 201 AND 209")
        Exec("DELETE FROM MSTSHOHIYO WHERE SHOHIYO_CD BETWEEN 9001 AND 9009")
        Exec("DELETE FROM MSTLISTCTRLH WHERE LIST_NO LIKE 'T%'")
        Exec("DELETE FROM MSTLISTCTRLI WHERE LIST_NO LIKE 'T%'")
        Exec("DELETE FROM MSTSYSTEM WHERE KEY_CD BETWEEN 201 AND 209")
        Exec("DELETE FROM FILSYSTEM")
    End Sub

    <Fact>
    Public Sub Ksgrp_TorokuSanshoSakujo_AndGroupOfAModel()
        Assert.True(New mstKSGRP_Access With {.mKSGROUP_CD = "T01", .mKSGROUP_EDA = 2, .mMAKER_CD = 1, .mSHAMEI_CD = 5, .mKATASHIKI = "ZZE122", .mGENDOKI = "1ZZ", .mBIKO = "前期"}.Toroku(trkFlg.torokuInsert))

        Dim r As New mstKSGRP_Access With {.mKSGROUP_CD = "T01", .mKSGROUP_EDA = 2}
        Assert.Equal(sanshoError.errorNothing, r.Sansho())
        Assert.Equal("ZZE122", r.mKATASHIKI)
        Assert.Equal(CShort(5), r.mSHAMEI_CD)
        ' An object with no key set is rejected with errorKey rather than looked up.
        Assert.Equal(sanshoError.errorKey, New mstKSGRP_Access().Sansho())

        ' Get_KSGroupCd searches by maker, model name code, type and engine. It fills in the group
        ' code, its branch and BIKO from the matching row.
        Dim g As New mstKSGRP_Access With {.mMAKER_CD = 1, .mSHAMEI_CD = 5, .mKATASHIKI = "ZZE122", .mGENDOKI = "1ZZ"}
        Assert.Equal(sanshoError.errorNothing, g.Get_KSGroupCd())
        Assert.Equal("T01", g.mKSGROUP_CD)
        Assert.Equal(CShort(2), g.mKSGROUP_EDA)
        Assert.Equal("前期", g.mBIKO)

        Assert.True(r.Sakujo())
        ' For this class Sakujo leaves no row behind. The other classes here keep a row that
        ' Sansho then reports as errorDelData.
        Assert.Null(Scalar("SELECT KSGROUP_CD FROM MSTKSGRP WHERE KSGROUP_CD='T01'"))
    End Sub

    <Fact>
    Public Sub Ksgrsgpt_TorokuSanshoSakujo_AndBranchByCode()
        Assert.True(New mstKSGRSGPT_Access With {.mKSGROUP_CD = "T01", .mSAGYO_CD = 100, .mSAGYO_EDA = 3, .mSAGYO_PT_T = 1.5, .mSAGYO_PT_I = DBNull.Value, .mKINGAKU = 4000}.Toroku(trkFlg.torokuInsert))
        ' A DBNull.Value member is stored as SQL NULL, and Sansho hands it back as DBNull.
        Assert.True(IsDBNull(Scalar("SELECT SAGYO_PT_I FROM MSTKSGRSGPT WHERE KSGROUP_CD='T01'")))

        Dim r As New mstKSGRSGPT_Access With {.mKSGROUP_CD = "T01", .mSAGYO_CD = 100, .mSAGYO_EDA = 3}
        Assert.Equal(sanshoError.errorNothing, r.Sansho())
        Assert.Equal(1.5D, CDec(r.mSAGYO_PT_T))
        Assert.True(IsDBNull(r.mSAGYO_PT_I))
        Assert.Equal(4000, r.mKINGAKU)

        Dim noEda As New mstKSGRSGPT_Access With {.mKSGROUP_CD = "T01", .mSAGYO_CD = 100}
        ' Sansho_NoEda looks up by group and work code without a branch. With exactly one branch
        ' (3) it succeeds and fills mSAGYO_EDA in.
        Assert.Equal(mstKSGRSGPT_Access.sanshoFlexError.errorNothing, noEda.Sansho_NoEda())
        Assert.Equal(CByte(3), noEda.mSAGYO_EDA)
        Assert.True(New mstKSGRSGPT_Access With {.mKSGROUP_CD = "T01", .mSAGYO_CD = 100, .mSAGYO_EDA = 4}.Toroku(trkFlg.torokuInsert))
        ' Once a second branch (4) exists for the same group and work, the branch-free lookup
        ' reports errorSomeData instead of choosing one.
        Assert.Equal(mstKSGRSGPT_Access.sanshoFlexError.errorSomeData, New mstKSGRSGPT_Access With {.mKSGROUP_CD = "T01", .mSAGYO_CD = 100}.Sansho_NoEda())

        Assert.True(r.Sakujo())
        Assert.Equal(sanshoError.errorDelData, r.Sansho())
    End Sub

    <Fact>
    Public Sub Setsagyo_TorokuSanshoSakujo_WithItems()
        Dim s As New mstSETSAGYO_Access With {.mSETSAGYO_CD = 9001, .mSETSAGYO_NM = "12か月点検セット", .mKINGAKU = 15000, .mSETSAGYO_ITEM_CNT = 2}
        ' ReDim (1) makes two slots, matching mSETSAGYO_ITEM_CNT = 2.
        ReDim s.mSETSAGYO_ITEM(1)
        s.mSETSAGYO_ITEM(0) = New mstSETSAGYO_Access.T_mstSETSAGYOi With {.mTUBAN = 1, .mSAGYO_CD = 100, .mSAGYO_EDA = 1}
        s.mSETSAGYO_ITEM(1) = New mstSETSAGYO_Access.T_mstSETSAGYOi With {.mTUBAN = 2, .mSAGYO_CD = 200, .mSAGYO_EDA = 0}
        Assert.True(s.Toroku(trkFlg.torokuInsert))

        Dim r As New mstSETSAGYO_Access With {.mSETSAGYO_CD = 9001}
        Assert.Equal(sanshoError.errorNothing, r.Sansho())
        Assert.Equal("12か月点検セット", r.mSETSAGYO_NM)
        Assert.Equal(CByte(2), r.mSETSAGYO_ITEM_CNT)
        ' The codes are sorted before comparing, so the test does not depend on the order Sansho
        ' loads the items in.
        Assert.Equal({100S, 200S}, r.mSETSAGYO_ITEM.Select(Function(i) i.mSAGYO_CD).OrderBy(Function(c) c).ToArray())

        Assert.True(r.Sakujo())
        Assert.Equal(sanshoError.errorDelData, New mstSETSAGYO_Access With {.mSETSAGYO_CD = 9001}.Sansho())
        ' After Sakujo, an Auto-mode Toroku returns False. The item row keeps its old SAGYO_CD 200
        ' rather than the new 300.
        s.mSETSAGYO_ITEM(1).mSAGYO_CD = 300
        Assert.False(s.Toroku(trkFlg.torokuAuto))
        Assert.Equal(200, CInt(Scalar("SELECT SAGYO_CD FROM MSTSETSAGYOI WHERE SETSAGYO_CD=9001 AND TUBAN=2")))
        ' Sakujo_Item removes the item rows themselves. MySQL's COUNT(*) comes back as a Long,
        ' hence 0L.
        Assert.True(r.Sakujo_Item())
        Assert.Equal(0L, Scalar("SELECT COUNT(*) FROM MSTSETSAGYOI WHERE SETSAGYO_CD=9001"))
    End Sub

    <Fact>
    Public Sub Tebun_TorokuSanshoSakujo_AndList()
        Assert.True(New mstTEBUN_Access With {.mTEBUN_CD = 202, .mTEBUN_NM = "継続検査", .mDAIKO_COMMS = 8000, .mINSHI_GAKU = 1800}.Toroku(trkFlg.torokuInsert))
        ' Code 201 is inserted after 202. Its index still comes first below, so the list is
        ' ordered by code, not by insertion.
        Assert.True(New mstTEBUN_Access With {.mTEBUN_CD = 201, .mTEBUN_NM = "新規検査"}.Toroku(trkFlg.torokuInsert))

        Dim r As New mstTEBUN_Access With {.mTEBUN_CD = 202}
        Assert.Equal(sanshoError.errorNothing, r.Sansho())
        Assert.Equal("継続検査", r.mTEBUN_NM)
        Assert.Equal(1800, r.mINSHI_GAKU)

        Dim all As New mstTEBUN_All()
        Dim first As Integer = all.GetRecordPK(201)
        Assert.Equal(first + 1, all.GetRecordPK(202))
        Assert.Equal(8000, all(first + 1).mDAIKO_COMMS)
        ' GetRecordPK returns -1 for a code that is not in the list.
        Assert.Equal(-1, all.GetRecordPK(209))

        Assert.True(r.Sakujo())
        Assert.Equal(sanshoError.errorDelData, r.Sansho())
        ' A fresh list built after Sakujo no longer contains the deleted code.
        Assert.Equal(-1, New mstTEBUN_All().GetRecordPK(202))
    End Sub

    <Fact>
    Public Sub Bankinmei_TorokuSanshoSakujo()
        Assert.True(New mstBANKINMEI_Access With {.mBANKINMEI_CD = 9001, .mBANKINMEI_NM = "バンパー脱着", .mUNIT = "式", .mSAGYO_PT = 0.8, .mSAGYO_TNK = 6000}.Toroku(trkFlg.torokuInsert))

        Dim r As New mstBANKINMEI_Access With {.mBANKINMEI_CD = 9001}
        Assert.Equal(sanshoError.errorNothing, r.Sansho())
        Assert.Equal("バンパー脱着", r.mBANKINMEI_NM)
        ' mSAGYO_PT is converted with CDec so that the 0.8 read back compares exactly with the
        ' decimal literal.
        Assert.Equal(0.8D, CDec(r.mSAGYO_PT))
        Assert.Equal(6000, r.mSAGYO_TNK)

        Assert.True(r.Sakujo())
        Assert.Equal(sanshoError.errorDelData, r.Sansho())
    End Sub

    <Fact>
    Public Sub LookupsAndDeletes_OnALostConnection_ReportFailure()
        Assert.True(New mstTEBUN_Access With {.mTEBUN_CD = 203}.Toroku(trkFlg.torokuInsert))
        Assert.True(New mstBANKINMEI_Access With {.mBANKINMEI_CD = 9002}.Toroku(trkFlg.torokuInsert))
        ' Killing the server thread behind the shared connection makes every later database call
        ' in this test fail.
        Exec("KILL " & Db_Access.Cn.Db.ServerThread)

        Assert.False(New mstTEBUN_Access With {.mTEBUN_CD = 203}.Sakujo())
        Assert.Equal(sanshoError.errorOther, New mstTEBUN_Access With {.mTEBUN_CD = 203}.Sansho())
        Assert.False(New mstBANKINMEI_Access With {.mBANKINMEI_CD = 9002}.Sakujo())
        Assert.Equal(sanshoError.errorOther, New mstBANKINMEI_Access With {.mBANKINMEI_CD = 9002}.Sansho())
        ' getKsRk_Count reports a failed query as 99 rather than as a real count.
        Assert.Equal(CByte(99), New mstSHIRUI_Access With {.mKATA_NO = 9001, .mRUI_NO = 1}.getKsRk_Count())
        ' The five failing calls above leave five shown texts in Boxes.Texts, and the test then
        ' empties that list.
        Assert.Equal(5, Boxes.Texts.Count)
        Boxes.Texts.Clear()
    End Sub

    <Fact>
    Public Sub Wegtax_TorokuSanshoSakujo()
        Assert.True(New mstWEGTAX_Access With {.mWEGTAX_KBN = 201, .mJJ_CD = 1, .mMAX_WEG = 1.5D, .mSHAKEN_KIKAN = 2, .mWEGTAX_GAKU = 24600, .mOLDWEGTAX_GAKU = 32800}.Toroku(trkFlg.torokuInsert))

        Dim r As New mstWEGTAX_Access With {.mWEGTAX_KBN = 201, .mJJ_CD = 1, .mMAX_WEG = 1.5D, .mSHAKEN_KIKAN = 2}
        Assert.Equal(sanshoError.errorNothing, r.Sansho())
        Assert.Equal(24600, r.mWEGTAX_GAKU)
        Assert.Equal(32800, r.mOLDWEGTAX_GAKU)
        ' All four fields form the key. Changing only mMAX_WEG from 1.5 to 2 finds no row, so the
        ' result is errorNoData, not errorKey.
        Assert.Equal(sanshoError.errorNoData, New mstWEGTAX_Access With {.mWEGTAX_KBN = 201, .mJJ_CD = 1, .mMAX_WEG = 2D, .mSHAKEN_KIKAN = 2}.Sansho())
        Assert.Equal(sanshoError.errorKey, New mstWEGTAX_Access().Sansho())

        Assert.True(r.Sakujo())
        Assert.Equal(sanshoError.errorDelData, r.Sansho())
    End Sub

    <Fact>
    Public Sub Jbshoken_TorokuSanshoSakujo()
        Assert.True(New mstJBSHOKEN_Access With {.mJBSHOKEN_CD = 201, .mHOKEN_KIKAN = 25, .mKINGAKU = 17650, .mSHUBETSU_CD = 3}.Toroku(trkFlg.torokuInsert))

        Dim r As New mstJBSHOKEN_Access With {.mJBSHOKEN_CD = 201, .mHOKEN_KIKAN = 25}
        Assert.Equal(sanshoError.errorNothing, r.Sansho())
        Assert.Equal(17650, r.mKINGAKU)
        Assert.Equal(CByte(3), r.mSHUBETSU_CD)
        ' mHOKEN_KIKAN is part of the key, so leaving it at zero is rejected as errorKey.
        Assert.Equal(sanshoError.errorKey, New mstJBSHOKEN_Access With {.mJBSHOKEN_CD = 201}.Sansho())

        Assert.True(r.Sakujo())
        Assert.Equal(sanshoError.errorDelData, r.Sansho())
    End Sub

    <Fact>
    Public Sub Shaken_TorokuSanshoSakujo_AndList()
        Assert.True(New mstSHAKEN_Access With {.mSHAKEN_KBN = 202, .mSHAKEN_KBNNM = "自家用乗用", .mINI_SHAKEN_YEARS = 3, .mNOR_SHAKEN_YEARS = 2, .mTEIKEN_MONTHS = 12, .mTEIKEN_NM = "12か月点検"}.Toroku(trkFlg.torokuInsert))
        ' mTEIKEN_NM is given as an empty string, as every Shaken insert in this file does.
        Assert.True(New mstSHAKEN_Access With {.mSHAKEN_KBN = 201, .mSHAKEN_KBNNM = "貨物", .mTEIKEN_NM = ""}.Toroku(trkFlg.torokuInsert))

        Dim r As New mstSHAKEN_Access With {.mSHAKEN_KBN = 202}
        Assert.Equal(sanshoError.errorNothing, r.Sansho())
        Assert.Equal("自家用乗用", r.mSHAKEN_KBNNM)
        Assert.Equal(CByte(3), r.mINI_SHAKEN_YEARS)
        Assert.Equal(CByte(12), r.mTEIKEN_MONTHS)

        Dim all As New mstSHAKEN_All()
        Dim first As Integer = all.GetRecordPK(201)
        Assert.Equal(first + 1, all.GetRecordPK(202))
        Assert.Equal("12か月点検", all(first + 1).mTEIKEN_NM)
        Assert.Equal(-1, all.GetRecordPK(209))

        Assert.True(r.Sakujo())
        Assert.Equal(sanshoError.errorDelData, r.Sansho())
        Assert.Equal(-1, New mstSHAKEN_All().GetRecordPK(202))
    End Sub

    <Fact>
    Public Sub Hkncomp_TorokuSanshoSakujo_AndList()
        Assert.True(New mstHKNCOMP_Access With {.mHKNCOMP_CD = 202, .mHKNCOMP_NM = "東西海上", .mHKNCOMP_RYAKU = "東西", .mAGENCY_CD = "A1", .mAGENCY_COMMS = 500}.Toroku(trkFlg.torokuInsert))
        Assert.True(New mstHKNCOMP_Access With {.mHKNCOMP_CD = 201, .mHKNCOMP_NM = "南北火災"}.Toroku(trkFlg.torokuInsert))

        Dim r As New mstHKNCOMP_Access With {.mHKNCOMP_CD = 202}
        Assert.Equal(sanshoError.errorNothing, r.Sansho())
        Assert.Equal("東西海上", r.mHKNCOMP_NM)
        Assert.Equal(500, r.mAGENCY_COMMS)

        Dim all As New mstHKNCOMP_All()
        Dim first As Integer = all.GetRecordPK(201)
        Assert.Equal(first + 1, all.GetRecordPK(202))
        Assert.Equal("東西", all(first + 1).mHKNCOMP_RYAKU)
        Assert.Equal(-1, all.GetRecordPK(209))

        Assert.True(r.Sakujo())
        Assert.Equal(sanshoError.errorDelData, r.Sansho())
        Assert.Equal(-1, New mstHKNCOMP_All().GetRecordPK(202))
    End Sub

    <Fact>
    Public Sub Shohiyo_TorokuSanshoSakujo()
        Assert.True(New mstSHOHIYO_Access With {.mSHOHIYO_CD = 9001, .mSHOHIYO_NM = "印紙代", .mKINGAKU = 1100, .mSHZEI_FLG = 1}.Toroku(trkFlg.torokuInsert))

        Dim r As New mstSHOHIYO_Access With {.mSHOHIYO_CD = 9001}
        Assert.Equal(sanshoError.errorNothing, r.Sansho())
        Assert.Equal("印紙代", r.mSHOHIYO_NM)
        Assert.Equal(1100, r.mKINGAKU)
        Assert.Equal(CByte(1), r.mSHZEI_FLG)

        Assert.True(r.Sakujo())
        Assert.Equal(sanshoError.errorDelData, r.Sansho())
    End Sub

    Private Shared Function ListItem(ByVal frm As Byte, ByVal biko As String) As mstLISTCTRL_Access.T_mstLISTCTRLi
        Return New mstLISTCTRL_Access.T_mstLISTCTRLi With {.mPRINT_FLG = 1, .mPRINT_FRM = frm, .mYOKO_PRSTART_PT = 10.5D, .mFONT_SZ = 9.5D, .mBIKO = biko}
    End Function

    <Fact>
    Public Sub Listctrl_TorokuReplacesItems_SanshoSakujo()
        Dim l As New mstLISTCTRL_Access With {.mLIST_NO = "T01", .mPAPER_SIZE = 1, .mPRINT_NM = "請求書", .mLISTCTRL_ITEM_CNT = 3,
                                              .mLISTCTRL_ITEM = {ListItem(0, "日付"), ListItem(1, "氏名"), ListItem(2, "金額")}}
        ' The items carry no mTUBAN. The stored TUBAN values below come from their position in the
        ' array.
        Assert.True(l.Toroku(trkFlg.torokuInsert))
        l.mPRINT_NM = "請求書（控）"
        l.mLISTCTRL_ITEM_CNT = 2
        l.mLISTCTRL_ITEM = {ListItem(3, "宛名"), ListItem(4, "合計")}
        ' Update replaces the whole item set. Three items become two, and the query shows only
        ' "1:宛名,2:合計", with the third row gone.
        Assert.True(l.Toroku(trkFlg.torokuUpdate))
        Assert.Equal("1:宛名,2:合計", Scalar("SELECT GROUP_CONCAT(CONCAT(TUBAN,':',BIKO) ORDER BY TUBAN) FROM MSTLISTCTRLI WHERE LIST_NO='T01'"))

        Dim r As New mstLISTCTRL_Access With {.mLIST_NO = "T01"}
        Assert.Equal(sanshoError.errorNothing, r.Sansho())
        Assert.Equal("請求書（控）", r.mPRINT_NM)
        Assert.Equal(CShort(2), r.mLISTCTRL_ITEM_CNT)
        Assert.Equal("合計", r.mLISTCTRL_ITEM.Single(Function(i) i.mTUBAN = 2).mBIKO)
        Assert.Equal(9.5D, r.mLISTCTRL_ITEM(0).mFONT_SZ)

        Assert.True(r.Sakujo())
        Assert.Equal(sanshoError.errorDelData, New mstLISTCTRL_Access With {.mLIST_NO = "T01"}.Sansho())
    End Sub

    <Fact>
    Public Sub System_TorokuSanshoSakujo()
        Assert.True(New mstSYSTEM_Access With {.mKEY_CD = 201, .mGYOSHA_NM1 = "中央自動車", .mSHZEI_RITSU = 0.1D, .mBANK1_NM = "みどり銀行", .mSHIMEBI = 20, .mDEF_RIKUUN = 3}.Toroku(trkFlg.torokuInsert))

        Dim r As New mstSYSTEM_Access With {.mKEY_CD = 201}
        Assert.Equal(sanshoError.errorNothing, r.Sansho())
        Assert.Equal("中央自動車", r.mGYOSHA_NM1)
        Assert.Equal(0.1D, CDec(r.mSHZEI_RITSU))
        Assert.Equal("みどり銀行", r.mBANK1_NM)
        Assert.Equal(CByte(20), r.mSHIMEBI)

        ' Columns set to NULL are read back as fixed defaults: SHIMEBI becomes 99 and DEF_RIKUUN
        ' becomes 0. Non-null columns such as GYOSHA_NM1 are unaffected.
        Exec("UPDATE MSTSYSTEM SET BANK1_NM=NULL, SHIMEBI=NULL, DEF_RIKUUN=NULL, VER_STR=NULL WHERE KEY_CD=201")
        Dim n As New mstSYSTEM_Access With {.mKEY_CD = 201}
        Assert.Equal(sanshoError.errorNothing, n.Sansho())
        Assert.Equal(CByte(99), n.mSHIMEBI)
        Assert.Equal(CByte(0), n.mDEF_RIKUUN)
        Assert.Equal("中央自動車", n.mGYOSHA_NM1)

        Assert.True(r.Sakujo())
        Assert.Equal(sanshoError.errorDelData, r.Sansho())
        ' After Sakujo, Auto mode refuses to overwrite, and the stored name stays "中央自動車".
        Assert.False(New mstSYSTEM_Access With {.mKEY_CD = 201, .mGYOSHA_NM1 = "上書き"}.Toroku(trkFlg.torokuAuto))
        Assert.Equal("中央自動車", Scalar("SELECT GYOSHA_NM1 FROM MSTSYSTEM WHERE KEY_CD=201"))
    End Sub

    <Fact>
    Public Sub FilSystem_TorokuSansho()
        ' No key is given, yet the row is stored with KEY_CD 1, which Sansho with no key set then
        ' finds.
        Assert.True(New filSYSTEM_Access With {.mSBDNP_NO = 5, .mSHARYO_CD = 120, .mLAST_SKOSIN_YMD = 20260401}.Toroku(trkFlg.torokuInsert))
        Dim r As New filSYSTEM_Access
        Assert.Equal(sanshoError.errorNothing, r.Sansho())
        Assert.Equal(5, r.mSBDNP_NO)
        Assert.Equal(120, r.mSHARYO_CD)

        r.mSBDNP_NO = 6
        ' Update changes the single row in place. KEY_CD stays 1 and SBDNP_NO becomes 6.
        Assert.True(r.Toroku(trkFlg.torokuUpdate))
        Assert.Equal("1|6", Scalar("SELECT CONCAT_WS('|',KEY_CD,SBDNP_NO) FROM FILSYSTEM"))
    End Sub

    ''' <summary>
    ''' A deleted row (KS_SB 9): markDeleted marks it; updateWrites and autoWrites say whether
    ''' Toroku in Update and in Auto mode overwrite it. toroku writes the value (1 on insert, 2 on
    ''' update, 3 on auto) into a member that stored() reads back.
    ''' </summary>
    Private Shared Sub AssertDeletedRowRule(ByVal toroku As Func(Of trkFlg, Integer, Boolean), ByVal stored As Func(Of Object), ByVal markDeleted As Action, ByVal updateWrites As Boolean, ByVal autoWrites As Boolean)
        ' The insert always stores 1. When Update is refused, the stored value stays 1. When Auto
        ' is refused, it stays whatever Update left: 2 if Update wrote, otherwise 1.
        Assert.True(toroku(trkFlg.torokuInsert, 1))
        markDeleted()
        Assert.Equal(updateWrites, toroku(trkFlg.torokuUpdate, 2))
        Dim expected As Integer = If(updateWrites, 2, 1)
        Assert.Equal(expected, CInt(stored()))
        ' The row is marked deleted again, so the Auto call also meets a deleted row whatever the
        ' Update call left.
        markDeleted()
        Assert.Equal(autoWrites, toroku(trkFlg.torokuAuto, 3))
        Assert.Equal(If(autoWrites, 3, expected), CInt(stored()))
    End Sub

    <Fact>
    Public Sub Toroku_OnADeletedRow_RefusedInUpdateOrAutoModeByClass()
        ' MSTKSGRP is marked deleted by setting KS_SB = 9 directly, since this class's Sakujo
        ' removes the row instead of marking it.
        AssertDeletedRowRule(Function(f, v) New mstKSGRP_Access With {.mKSGROUP_CD = "T09", .mBIKO = CStr(v)}.Toroku(f),
                             Function() Scalar("SELECT BIKO FROM MSTKSGRP WHERE KSGROUP_CD='T09'"),
                             Sub() Exec("UPDATE MSTKSGRP SET KS_SB=9 WHERE KSGROUP_CD='T09'"), False, False)
        ' Only the group code is set, so the other key members keep their defaults. Insert, mark
        ' and lookup all use the same key.
        AssertDeletedRowRule(Function(f, v) New mstKSGRSGPT_Access With {.mKSGROUP_CD = "T09", .mKINGAKU = v}.Toroku(f),
                             Function() Scalar("SELECT KINGAKU FROM MSTKSGRSGPT WHERE KSGROUP_CD='T09'"),
                             Sub() Call New mstKSGRSGPT_Access With {.mKSGROUP_CD = "T09"}.Sakujo(), False, False)
        AssertDeletedRowRule(Function(f, v) New mstSETSAGYO_Access With {.mSETSAGYO_CD = 9009, .mSETSAGYO_NM = CStr(v)}.Toroku(f),
                             Function() Scalar("SELECT SETSAGYO_NM FROM MSTSETSAGYOH WHERE SETSAGYO_CD=9009"),
                             Sub() Call New mstSETSAGYO_Access With {.mSETSAGYO_CD = 9009}.Sakujo(), False, False)
        AssertDeletedRowRule(Function(f, v) New mstTEBUN_Access With {.mTEBUN_CD = 209, .mTEBUN_NM = CStr(v)}.Toroku(f),
                             Function() Scalar("SELECT TEBUN_NM FROM MSTTEBUN WHERE TEBUN_CD=209"),
                             Sub() Call New mstTEBUN_Access With {.mTEBUN_CD = 209}.Sakujo(), False, False)
        AssertDeletedRowRule(Function(f, v) New mstBANKINMEI_Access With {.mBANKINMEI_CD = 9009, .mBANKINMEI_NM = CStr(v)}.Toroku(f),
                             Function() Scalar("SELECT BANKINMEI_NM FROM MSTBANKINMEI WHERE BANKINMEI_CD=9009"),
                             Sub() Call New mstBANKINMEI_Access With {.mBANKINMEI_CD = 9009}.Sakujo(), False, False)
        AssertDeletedRowRule(Function(f, v) New mstWEGTAX_Access With {.mWEGTAX_KBN = 209, .mWEGTAX_GAKU = v}.Toroku(f),
                             Function() Scalar("SELECT WEGTAX_GAKU FROM MSTWEGTAX WHERE WEGTAX_KBN=209"),
                             Sub() Call New mstWEGTAX_Access With {.mWEGTAX_KBN = 209}.Sakujo(), False, False)
        AssertDeletedRowRule(Function(f, v) New mstLISTCTRL_Access With {.mLIST_NO = "T09", .mPRINT_NM = CStr(v)}.Toroku(f),
                             Function() Scalar("SELECT PRINT_NM FROM MSTLISTCTRLH WHERE LIST_NO='T09'"),
                             Sub() Call New mstLISTCTRL_Access With {.mLIST_NO = "T09"}.Sakujo(), False, False)

        ' These four classes let Update overwrite a deleted row but refuse it in Auto mode, so 2
        ' is stored and stays.
        AssertDeletedRowRule(Function(f, v) New mstJBSHOKEN_Access With {.mJBSHOKEN_CD = 209, .mHOKEN_KIKAN = 1, .mKINGAKU = v}.Toroku(f),
                             Function() Scalar("SELECT KINGAKU FROM MSTJBSHOKEN WHERE JBSHOKEN_CD=209"),
                             Sub() Call New mstJBSHOKEN_Access With {.mJBSHOKEN_CD = 209, .mHOKEN_KIKAN = 1}.Sakujo(), True, False)
        AssertDeletedRowRule(Function(f, v) New mstHKNCOMP_Access With {.mHKNCOMP_CD = 209, .mHKNCOMP_NM = CStr(v)}.Toroku(f),
                             Function() Scalar("SELECT HKNCOMP_NM FROM MSTHKNCOMP WHERE HKNCOMP_CD=209"),
                             Sub() Call New mstHKNCOMP_Access With {.mHKNCOMP_CD = 209}.Sakujo(), True, False)
        AssertDeletedRowRule(Function(f, v) New mstSHOHIYO_Access With {.mSHOHIYO_CD = 9009, .mSHOHIYO_NM = CStr(v)}.Toroku(f),
                             Function() Scalar("SELECT SHOHIYO_NM FROM MSTSHOHIYO WHERE SHOHIYO_CD=9009"),
                             Sub() Call New mstSHOHIYO_Access With {.mSHOHIYO_CD = 9009}.Sakujo(), True, False)
        AssertDeletedRowRule(Function(f, v) New mstSYSTEM_Access With {.mKEY_CD = 209, .mGYOSHA_NM1 = CStr(v)}.Toroku(f),
                             Function() Scalar("SELECT GYOSHA_NM1 FROM MSTSYSTEM WHERE KEY_CD=209"),
                             Sub() Call New mstSYSTEM_Access With {.mKEY_CD = 209}.Sakujo(), True, False)

        ' Only the Shaken class overwrites a deleted row in both modes. The stored value goes from
        ' 1 to 2 to 3.
        AssertDeletedRowRule(Function(f, v) New mstSHAKEN_Access With {.mSHAKEN_KBN = 209, .mSHAKEN_KBNNM = CStr(v), .mTEIKEN_NM = ""}.Toroku(f),
                             Function() Scalar("SELECT SHAKEN_KBNNM FROM MSTSHAKEN WHERE SHAKEN_KBN=209"),
                             Sub() Call New mstSHAKEN_Access With {.mSHAKEN_KBN = 209}.Sakujo(), True, True)
    End Sub

End Class
