' Declares plain record structures, each grouping the fields of one kind of row, with no methods
' and no shared state; callers set and read the fields directly. Being value types, a structure
' assigned to another variable or passed ByVal is copied field by field, so edits to the copy
' leave the original unchanged. Several structures repeat a field name with the same type, so a
' value can move between them without conversion. Most of them end with the same pair, mKS_SB and
' mKS_YMD.
Option Strict Off
''' <summary>
''' WUP001_M 構造体定義
''' </summary>
Module WUP001_M
#Region " WUP001_M の Declares ステートメント "
	''' <summary>
	''' Dim inside a Structure declares a public member, so every field here is public. A fresh
	''' instance holds zero in each numeric field and Nothing in each String.
	''' </summary>
	Public Structure ST_ACCESSORY
		Dim mACCESSORY_CD As Short
		''' <summary>
		''' Byte fields hold 0 to 255 and Short fields hold -32768 to 32767, so converting 256 into
		''' mACCESSORY_KBN or 40000 into mACCESSORY_CD raises OverflowException.
		''' </summary>
		Dim mACCESSORY_KBN As Byte
		Dim mACCESSORY_NM As String
		Dim mKINGAKU As Integer
        Dim mKS_SB As Byte
		Dim mKS_YMD As Integer
	End Structure

	Public Structure ST_BANKIN
		Dim mBANKINMEI_CD As Short
		Dim mBANKINMEI_KBN As Byte
		Dim mBANKINMEI_NM As String
		Dim mUNIT As String
		''' <summary>
		''' This field is Object rather than Single, so it can hold a boxed number of any type or
		''' DBNull.Value. Reading it as a number takes a conversion, and DBNull.Value must be tested
		''' for first because converting it to Single throws InvalidCastException.
		''' </summary>
		Dim mSAGYO_PT As Object 'Single
		Dim mSAGYO_TNK As Integer
        Dim mKS_SB As Byte
		Dim mKS_YMD As Integer
	End Structure

	Public Structure ST_BUHIN
		Dim mBUHIN_CD As Short
		Dim mBUHIN_KBN As Byte
		Dim mBUHIN_NM As String
		Dim mUNIT As String
		Dim mBUHIN_TNK As Integer
		Dim mSHUKEI_KBN As Byte
        Dim mKS_SB As Byte
		Dim mKS_YMD As Integer
	End Structure

	Public Structure ST_GENGO
		Dim mGENGO_CD As Short
		Dim mGENGO As String
	End Structure

	Public Structure ST_JIBAI
		Dim mJBSHOKEN_CD As Byte
		Dim mHOKEN_KIKAN As Byte
		Dim mKINGAKU As Integer
		Dim mSHUBETSU_CD As Byte
		Dim mYOTO_CD As Byte
		Dim mJJ_CD As Byte
        Dim mKS_SB As Byte
		Dim mKS_YMD As Integer
	End Structure

	Public Structure ST_JURYO
		Dim mWEGTAX_KBN As Byte
		Dim mJJ_CD As Byte
		''' <summary>
		''' Decimal stores base-ten fractions exactly, so a value such as 0.1 keeps its exact value
		''' here, which a Single field would not.
		''' </summary>
		Dim mMAX_WEG As Decimal
		Dim mSHAKEN_KIKAN As Byte
		Dim mWEGTAX_GAKU As Integer
		Dim mOLDWEGTAX_GAKU As Integer
		Dim mSHUBETSU_CD As Byte
		Dim mYOTO_CD As Byte
        Dim mKS_SB As Byte
		Dim mKS_YMD As Integer
	End Structure

	Public Structure ST_JUSHO
		''' <summary>
		''' A String code keeps its text exactly as given, so "007" stays "007" where a numeric
		''' field would hold 7.
		''' </summary>
		Dim mJUSHO_CD As String
		Dim mJUSHO_CD_OLD As String
		Dim mYUBIN_NO As String
		Dim mJUSHO_NM1 As String
		Dim mJUSHO_NM2 As String
        Dim mKS_SB As Byte
		Dim mKS_YMD As Integer
	End Structure

	Public Structure ST_KSGRP
		''' <summary>
		''' mKSGROUP_CD is a String here, in ST_KSGRSGPT and in ST_SHIRUI, so the same value can be
		''' carried across all three.
		''' </summary>
		Dim mKSGROUP_CD As String
		Dim mKSGROUP_EDA As Byte
		Dim mMAKER_CD As Short
		Dim mSHAMEI_CD As Short
		Dim mKATASHIKI As String
		Dim mGENDOKI As String
		Dim mBIKO As String
        Dim mKS_SB As Byte
		Dim mKS_YMD As Integer
	End Structure

	Public Structure ST_KSGRSGPT
		Dim mKSGROUP_CD As String
		Dim mSAGYO_CD As Short
		Dim mSAGYO_EDA As Byte
		''' <summary>
		''' Both point fields are Object for the same reason as mSAGYO_PT in ST_BANKIN, and need the
		''' same DBNull check before conversion.
		''' </summary>
		Dim mSAGYO_PT_T As Object 'Single
		Dim mSAGYO_PT_I As Object 'Single
		Dim mKINGAKU As Integer
        Dim mKS_SB As Byte
		Dim mKS_YMD As Integer
	End Structure

	Public Structure ST_LISTH
		Dim mLIST_NO As String
		Dim mPAPER_SIZE As Byte
		Dim mYOKO_PRSTART_PT As Decimal
		Dim mTATE_PRSTART_PT As Decimal
		Dim mPRINT_NM As String
        Dim mKS_SB As Byte
		Dim mKS_YMD As Integer
	End Structure

	Public Structure ST_LISTI
		''' <summary>
		''' mLIST_NO and the two start points match ST_LISTH by name and type. This structure adds
		''' mTUBAN and matching end points.
		''' </summary>
		Dim mLIST_NO As String
		Dim mTUBAN As Short
		Dim mPRINT_FLG As Byte
		Dim mPRINT_FRM As Byte
		Dim mYOKO_PRSTART_PT As Decimal
		Dim mTATE_PRSTART_PT As Decimal
		Dim mYOKO_PREND_PT As Decimal
		Dim mTATE_PREND_PT As Decimal
		Dim mFONT_SZ As Decimal
		Dim mFONT_NM As Byte
		Dim mKM_RADIUS As Decimal
		Dim mBIKO As String
	End Structure

	Public Structure ST_MEISHO
		Dim mMEISHO_KBN As Byte
		Dim mMEISHO_CD As Short
		Dim mMEISHO_YOMI As String
		Dim mMEISHO As String
        Dim mKS_SB As Byte
		Dim mKS_YMD As Integer
	End Structure

	Public Structure ST_PROCKAN
		Dim mPROGRAM_ID As String
		Dim mPROGRAM_NM As String
		Dim mNICKNAME As String
		Dim mKANRI_FLG As Byte
	End Structure

	Public Structure ST_SAGYOH
        Dim mSAGYO_CD As Short
        Dim mSAGYO_EDA As Byte
        Dim mSAGYO_NM1 As String
        Dim mSAGYO_NM2 As String
        Dim mSAGYO_NM3 As String
        Dim mSAGYO_NM4 As String
        Dim mSAGYO_NM5 As String
        Dim mSAGYO_NM6 As String
		Dim mSAGYO_NM7 As String
		Dim mUNIT As String
        Dim mKS_SB As Byte
        Dim mKS_YMD As Integer
    End Structure

    Public Structure ST_SAGYOI
        Dim mSAGYO_CD As Short
        Dim mSAGYO_EDA As Byte
        ''' <summary>
        ''' mTUBAN is Byte here but Short in ST_LISTI, so copying a value of 300 from there into
        ''' this field overflows.
        ''' </summary>
        Dim mTUBAN As Byte
        Dim mBUHIN_CD As Short
    End Structure

    ''' <summary>
    ''' WUP001_M 構造体定義
    ''' </summary>
    Public Structure ST_SHAKEN
        Dim mSHAKEN_KBN As Byte
        Dim mSHAKEN_KBNNM As String
        Dim mINI_SHAKEN_YEARS As Byte
        Dim mNOR_SHAKEN_YEARS As Byte
        Dim mTEIKEN_MONTHS As Byte
        Dim mTEIKEN_NM As String
        Dim mSHUBETSU_CD As Byte
        Dim mYOTO_CD As Byte
        Dim mJJ_CD As Byte
        Dim mKS_SB As Byte
        Dim mKS_YMD As Integer
    End Structure

    Public Structure ST_SHAMEI
        ''' <summary>
        ''' The mMAKER_CD and mSHAMEI_CD pair, both Short, also appears in ST_KSGRP and ST_SHIRUI.
        ''' </summary>
        Dim mMAKER_CD As Short
        Dim mSHAMEI_CD As Short
        Dim mSHAMEI_NM As String
        Dim mKS_SB As Byte
        Dim mKS_YMD As Integer
    End Structure

    ''' <summary>
    ''' WUP001_M 構造体定義
    ''' </summary>
    Public Structure ST_SHIRUI
        Dim mKATA_NO As Integer
        Dim mRUI_NO As Short
        Dim mSHIRUI_EDA_NO As Byte
        Dim mKSGROUP_CD As String
        Dim mMAKER_CD As Short
        Dim mSHAMEI_CD As Short
        Dim mKATASHIKI As String
        Dim mKEIJO_CD As Byte
        Dim mGENDOKI As String
        Dim mHAIKIRYO As Short
        Dim mNENRYO_KBN As Byte
        Dim mWEGTAX_KBN As Byte
        Dim mNAGASA As Integer
        Dim mHABA As Integer
        Dim mTAKASA As Integer
        Dim mTEIIN1 As Byte
        Dim mTEIIN2 As Byte
        Dim mMAX_SEKISAI1 As Integer
        Dim mMAX_SEKISAI2 As Integer
        Dim mSHARYO_JURYO As Integer
        Dim mSUM_JURYO1 As Integer
        Dim mSUM_JURYO2 As Integer
        Dim mZEN_MAEJIKU_JU As Integer
        Dim mZEN_ATOJIKU_JU As Integer
        Dim mATO_MAEJIKU_JU As Integer
        Dim mATO_ATOJIKU_JU As Integer
        Dim mBIKO As String
        Dim mKS_SB As Byte
        Dim mKS_YMD As Integer
    End Structure

    ''' <summary>
    ''' WUP001_M 構造体定義
    ''' </summary>
    Public Structure ST_SHOHIYO
        Dim mSHOHIYO_CD As Short
        Dim mSHOHIYO_NM As String
        Dim mKINGAKU As Integer
        Dim mSHZEI_FLG As Byte
        Dim mURIAGE_FLG As Byte
        Dim mKS_SB As Byte
        Dim mKS_YMD As Integer
    End Structure

    ''' <summary>
    ''' WUP001_M 構造体定義
    ''' </summary>
    Public Structure ST_TEBUN
        Dim mTEBUN_CD As Byte
        Dim mTEBUN_NM As String
        Dim mJJ_CD As Byte
        Dim mDAIKO_COMMS As Integer
        Dim mINSHI_GAKU As Integer
        Dim mOTHERS_HIYO As Integer
        Dim mKS_SB As Byte
        Dim mKS_YMD As Integer
    End Structure

#End Region

End Module
