Option Strict On
Option Explicit On

Module WebPitCommon

    'JPLUS80用共通定数

    'フォームの背景色
    Public Const FRM_BACKCOLOR As Integer = &HFF0045B7

    '普通のオブジェクト前景色 
    Public Const OBJ_FORECOLOR As Integer = &HFFFFFFD1

    'ボタン背景色
    Public Const BTN_BACKCOLOR As Integer = &HFF00338A

    'GrapeCityの水平スクロールの横幅 GrapeCity用エラー回避
    Public Const GRSCROLL_WIDTH As Short = 16

    '入力項目フォーカスON(G=Got)時の背景色
    Public Const INPUT_GFOCUS_BACKCOLOR As Integer = &HFFFFFFD0

    '入力項目フォーカスON(L=lost)時の背景色
    Public Const INPUT_LFOCUS_BACKCOLOR As Integer = &HFFFFFFFF


#Region "Buhin 部品取寄用定数"
    '****************************************************************************************
    '* 部品取寄用定数
    '****************************************************************************************
    Public Const BUHIN_TIRE As Integer = 6999
#End Region


#Region "特殊名称定数"
    '****************************************************************************************
    '* 特殊名称定数
    '****************************************************************************************
    '都道府県名北海道
    Public Const SPECIAL_TDFK_NAME As String = "北海道"
    '都道府県CD 北海道=50
    Public Const SPECIAL_TDFK_CD As Byte = 50
#End Region

    Public Enum LEASEKBN As Byte
        'リース中ではない
        NOTLEASE = 0
        MENTLEASE = 1 'メンテリース
        FINALEASE = 2 'ファイナンスリース
    End Enum

    Public Enum DENPYO_KBN As Byte
        SHAKEN = 1 '車検伝票
        TEIKEN = 2 '定期伝票
        IPPAN = 3 '一般伝票
        BANKIN = 4 '板金作業伝票
        OTHERS = 5 'その他の画面
        ''' <summary>
        ''' The values are not in declaration order. NYUKIN (21) lies numerically below BUPPAN (31).
        ''' </summary>
        BUPPAN = 31 '部品部部品販売伝票
        NYUKIN = 21 '入金伝票
    End Enum

    ''' <summary>
    ''' 予約用　3/18追加
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum DMSHU As Byte
        ''' <summary>
        ''' Each value is a separate bit (1, 2, 4, 8, 16), so kinds can be OR-ed into one Byte
        ''' without colliding. For example, SHAKEN Or NENGA = 5. A new kind must take the next
        ''' unused bit (32, 64 or 128), because Byte holds no more.
        ''' </summary>
        SHAKEN = 1     '車検
        TEIKEN = 2     '定期点検
        NENGA = 4      '年賀状
        SHOTYU = 8     '初注コメント
        BUHINKOKAN = 16 '部品交換時期
    End Enum

    Public Enum KKYKBN As Byte
        KOJIN = 0
        HOJIN = 1

        GYOSHA = 2
        KUMIAIIN = 3
        LEASE = 4
        HOKEN = 5

    End Enum

    Public Enum KYKNM_PRN_FLG As Byte
        PRINT_FALSE = 0
        PRINT_TRUE = 1
    End Enum

    Public Enum PRINT_FLG As Byte

        '印刷しないを0に、印刷ありを1にした。
        PRINT_NASHI = 0
        PRINT_ARI = 1
        NEXT_REPEAT = 2 '繰り返し印刷
        REPEAT_END = 3  '繰り返し印刷
    End Enum

    Public Enum PAPER_SIZE As Byte
        ''' <summary>
        ''' Numbering starts at 1, so 0 matches no size.
        ''' </summary>
        A4_TATE = 1 'A4縦
        A4_YOKO = 2 'A4横
        A3_TATE = 3 'A3縦
        A3_YOKO = 4  'A3横
        A5_TATE = 5  'A5縦
        A5_YOKO = 6  'A5横
    End Enum

    Public Enum PRINT_FRM As Byte
        YOKO_NORMAL = 0
        TATE_NORMAL = 1
        YOKO_KINTO = 2
        TATE_KINTO = 3
        YOKO_CENTER = 4
        TATE_MIDDLE = 5
        LINE_PRINT = 6     '領収証印刷時用に追加（行幅も行高さも暫定値）
        LINE_KUKEI = 7
    End Enum

    Public Enum MEISAI_KBN As Byte
        SHOHIYO = 0
        SAGYO = 1
        BUHIN = 2
        BANKIN = 3
        AZUKARI = 4
        NEBIKI_S = 5
        MENSEKI = 6
        SETSAGYO = 7
        '支払 複合対応 ~
        GENKIN = 10
        ''' <summary>
        ''' The payment kinds start at 10, leaving 8 and 9 unused between them and the line kinds.
        ''' </summary>
        KOGITTE = 11
        TEGATA = 12
        HURIKOMI = 13
        NEBIKI_N = 14
        SOUSAI = 15
        ZANSHIYOU = 16

    End Enum

    Public Enum HASU_PROC As Byte
        ''' <summary>
        ''' The values are 0, 1 and 2 by position, and 0 (KIRISUTE) is also the default of an unset
        ''' field.
        ''' </summary>
        KIRISUTE
        KIRIAGE
        SHISHAGONYU
    End Enum

    Public Enum HASU_KETA As Byte
        ''' <summary>
        ''' YEN=0, TENYEN=1, HUNDREDYEN=2 by position.
        ''' </summary>
        YEN
        TENYEN
        HUNDREDYEN
    End Enum

    Public Enum SHZEI_KBN As Byte
        NASHI
        ARI
    End Enum

    Public Enum KAISHUH As Byte
        TOGETSU
        YOKUGETSU
        YOKUYOKUGETSU
    End Enum

    Public Enum KEIKBN As Byte
        IPPAN
        GYOSHA_Keiyu '業者系列
        KUMIAIIN_Keiyu '組合員系列
    End Enum

    Public Enum SEIKBN As Byte
        MEISAI = 1
        GOKEI = 2
    End Enum

    Public Enum MEIKBN As Byte
        ''' <summary>
        ''' The rest count up from here, RIKUUN=2 through JBSHONKYO=16. New members belong at the
        ''' end, or every later stored value shifts.
        ''' </summary>
        MAKER = 1           'メーカー
        RIKUUN              '陸運
        TDFK                '都道府県
        KEIJO               '計上条件
        SHOKUGYO            '職業
        SHUBETSU            '種別
        YOTO                '用途
        NENRYO              '燃料
        JJ                  '次次
        TDSG                '他事
        SETSAGYO            '折作業
        WEGTAX              'WEGTax
        JBSHOKEN            '自筆証券
        HAGAKI              '葉書
        JBSRYAKU            '自筆証券略名短縮
        JBSHONKYO           '自筆証券本業者共通名設定
    End Enum


    Public Enum SHOHIYOCD As Short
        ''' <summary>
        ''' The following members count on from here: JBSHOKEN=2, INSHI=3, DAIKOTE=4, FREE=5.
        ''' Inserting a member shifts every later code.
        ''' </summary>
        WEGTAX = 1
        JBSHOKEN
        INSHI
        DAIKOTE
        FREE
        ''' <summary>
        ''' This is set apart from the counted run, so adding members after FREE cannot reach it
        ''' unless about a thousand are added.
        ''' </summary>
        JBSHOKEN_DAIKOTE = 1000
    End Enum

    Public Enum SHOHIYOCD_TOP1 As Byte
        ''' <summary>
        ''' SEIBI, JIBAI and SHAHA take 0, 1 and 2 by position, so the order must stay.
        ''' </summary>
        SEIBI ' = 0 番号になる！！
        JIBAI
        SHAHA
    End Enum

    Public Enum KEYPTN_WIP001 As Byte
        'D　伝票Ｋ 
        'S　車両Ｋ
        'K　車輌所有者
        'N　無し(新規)
        NoData = 0
        Denpyo = 1
        Sharyo = 2
        Shiyosha = 3
    End Enum

    Public Enum EXECMODE As Byte
        Regist = 0
        Refer = 1
    End Enum

    Public Enum FONT_NM As Byte

        ''' <summary>
        ''' Starts at 1, so 0 matches no font, and the later members are 2 to 4.
        ''' </summary>
        MS_MINCHO = 1         'ＭＳ　明朝
        MS_P_MINCHO         'ＭＳ　Ｐ明朝
        MS_GOTHIC           'ＭＳ　ゴシック
        MS_P_GOTHIC         'ＭＳ　Ｐゴシック
    End Enum

    Public Enum LEASEMEISAIKBN As Byte
        ''' <summary>
        ''' リース開始日
        ''' </summary>
        ''' <remarks></remarks>
        STARTYMD = 0

        ''' <summary>
        ''' リース終了日
        ''' </summary>
        ''' <remarks></remarks>
        ENDYMD = 1

        ''' <summary>
        ''' 車検予定日
        ''' </summary>
        ''' <remarks></remarks>
        SCHTENKEN = 2

        ''' <summary>
        ''' 定期
        ''' </summary>
        ''' <remarks></remarks>
        TEIKEN = 10

        ''' <summary>
        ''' 車検
        ''' </summary>
        ''' <remarks></remarks>
        SHAKEN = 11

        ''' <summary>
        ''' 一般
        ''' </summary>
        ''' <remarks></remarks>
        IPPAN = 12
        ''' <summary>
        ''' 消費用(WEGTAX・自筆証券・印紙・代行手数料)
        ''' </summary>
        ''' <remarks></remarks>
        SHOHIYO = 20

        ''' <summary>
        ''' 部品代
        ''' </summary>
        ''' <remarks></remarks>
        BUHIN = 30
    End Enum

End Module
