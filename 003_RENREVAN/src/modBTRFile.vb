''' <summary>
''' Table and key names for the Btrieve files. The string value is the name that counts, and some
''' constant names do not match their value.
''' </summary>
Module modBTRFile

    '*****************
    '*   テーブル名
    '*****************
    '   基本マスタ関係
    Public Const G_CONST_TBL_BOXVOL As String = "BOXVOL"
    ''' <summary>
    ''' Every table value in this module is at most eight characters long.
    ''' </summary>
    Public Const G_CONST_TBL_CALENDAR As String = "CALENDAR"
    ''' <summary>
    ''' The table constants run roughly in alphabetical order of their values, but not strictly.
    ''' CROSS comes after CUSTOMER, PACKAJ after PACKAP and PACKCJ after PACKCP, so find a table by
    ''' searching for its name, not by where it should sit.
    ''' </summary>
    Public Const G_CONST_TBL_CALMAKER As String = "CALMAKER"
    Public Const G_CONST_TBL_CALORDER As String = "CALORDER"
    Public Const G_CONST_TBL_CALPART As String = "CALPART"
    Public Const G_CONST_TBL_CASEMTL As String = "CASEMTL"
    Public Const G_CONST_TBL_CENTER As String = "CENTER"
    Public Const G_CONST_TBL_CORP As String = "CORP"
    Public Const G_CONST_TBL_CUSTOMER As String = "CUSTOMER"
    ''' <summary>
    ''' CROSS sits between CUSTOMER and CUSTTYPE, out of alphabetical order. In the key section
    ''' below, CROSSKEY00 likewise comes after CUSTTYPEKEY00.
    ''' </summary>
    Public Const G_CONST_TBL_CROSS As String = "CROSS"
    Public Const G_CONST_TBL_CUSTTYPE As String = "CUSTTYPE"
    ''' <summary>
    ''' The value is spelled DELIVERR, with a doubled R, eight letters in all. Its five keys below,
    ''' DELIVERRKEY00 to DELIVERRKEY04, use the same spelling, so any name built by hand must keep
    ''' both Rs.
    ''' </summary>
    Public Const G_CONST_TBL_DELIVERR As String = "DELIVERR"
    Public Const G_CONST_TBL_GROSSNET As String = "GROSSNET"
    Public Const G_CONST_TBL_HOSOM As String = "HOSOM"
    Public Const G_CONST_TBL_HTCTRL As String = "HTCTRL"
    Public Const G_CONST_TBL_HTTITLE As String = "HTTITLE"
    Public Const G_CONST_TBL_IDCNV As String = "IDCNV"
    Public Const G_CONST_TBL_ITEM As String = "ITEM"
    ''' <summary>
    ''' JUMP has nine key constants, JUMPKEY00 to JUMPKEY08, one of the larger key sets among the
    ''' basic tables.
    ''' </summary>
    Public Const G_CONST_TBL_JUMP As String = "JUMP"
    Public Const G_CONST_TBL_LCTNGR As String = "LCTNGR"
    Public Const G_CONST_TBL_LCTNMC As String = "LCTNMC"
    Public Const G_CONST_TBL_LINKNO As String = "LINKNO"
    Public Const G_CONST_TBL_LN2LN As String = "LN2LN"
    Public Const G_CONST_TBL_LOCATION As String = "LOCATION"
    Public Const G_CONST_TBL_MARKING As String = "MARKING"
    ''' <summary>
    ''' PACKAP, PACKAJ, PACKCP and PACKCJ differ only in their fifth and sixth letters, so a
    ''' one-letter slip picks another table. Their key sets differ as well: PACKAP has five keys,
    ''' PACKAJ six, and PACKCP and PACKCJ eleven each.
    ''' </summary>
    Public Const G_CONST_TBL_PACKAP As String = "PACKAP"
    Public Const G_CONST_TBL_PACKAJ As String = "PACKAJ"
    Public Const G_CONST_TBL_PACKCP As String = "PACKCP"
    Public Const G_CONST_TBL_PACKCJ As String = "PACKCJ"
    ''' <summary>
    ''' PACKPLAN already uses eight characters, so appending 2 would make nine, longer than any
    ''' table value here. The next constant holds PACKPLA2 instead, which is eight characters.
    ''' </summary>
    Public Const G_CONST_TBL_PACKPLAN As String = "PACKPLAN"
    ''' <summary>
    ''' The constant is named PACKPLAN2, but its value is PACKPLA2.
    ''' </summary>
    Public Const G_CONST_TBL_PACKPLAN2 As String = "PACKPLA2"
    Public Const G_CONST_TBL_PARTCTL As String = "PARTCTL"
    Public Const G_CONST_TBL_PARTM As String = "PARTM"
    Public Const G_CONST_TBL_PARTMTL As String = "PARTMTL"
    Public Const G_CONST_TBL_PARTVOL As String = "PARTVOL"
    ''' <summary>
    ''' PICKSEC is seven characters, so its sibling PICKSEC2 can keep the whole base name and still
    ''' be eight characters. Compare PACKPLA2 above, which had to drop a letter.
    ''' </summary>
    Public Const G_CONST_TBL_PICKSEC As String = "PICKSEC"
    Public Const G_CONST_TBL_PICKSEC2 As String = "PICKSEC2"
    Public Const G_CONST_TBL_PICSMSG As String = "PICSMSG"
    Public Const G_CONST_TBL_PICSTYPE As String = "PICSTYPE"
    Public Const G_CONST_TBL_PICSUSER As String = "PICSUSER"
    ''' <summary>
    ''' The nine keys PLANKEY00 to PLANKEY08 are built on this same string. G_CONST_TBL_LAT_PLAN
    ''' holds it too, so changing only one PLAN constant's value would turn one table name into two.
    ''' </summary>
    Public Const G_CONST_TBL_PLAN As String = "PLAN"
    Public Const G_CONST_TBL_PLTLCTN As String = "PLTLCTN"
    ''' <summary>
    ''' PRESETBHK holds the table name LN2RL. The constant name does not appear in its value.
    ''' </summary>
    Public Const G_CONST_TBL_PRESETBHK As String = "LN2RL"
    Public Const G_CONST_TBL_PSERIAL As String = "PSERIAL"
    ''' <summary>
    ''' RL2RL uses the same pattern of two letters, 2, two letters as LN2LN above and the LN2RL
    ''' value held by PRESETBHK. RL2RL has three keys, and LN2LN and LN2RL have one each.
    ''' </summary>
    Public Const G_CONST_TBL_RL2RL As String = "RL2RL"
    Public Const G_CONST_TBL_SECTION As String = "SECTION"
    Public Const G_CONST_TBL_SETCHG As String = "SETCHG"
    ''' <summary>
    ''' SPM, SPMTMP and SPMW share a prefix but are separate tables. SPM and SPMTMP each have five
    ''' keys, 00 to 04, while SPMW has six, up to SPMWKEY05.
    ''' </summary>
    Public Const G_CONST_TBL_SPM As String = "SPM"
    Public Const G_CONST_TBL_SPMTMP As String = "SPMTMP"
    Public Const G_CONST_TBL_SPMW As String = "SPMW"
    Public Const G_CONST_TBL_STATUS As String = "STATUS"
    ''' <summary>
    ''' STOCK has seven keys, STOCKKEY00 to STOCKKEY06, the same number as LOCATION.
    ''' </summary>
    Public Const G_CONST_TBL_STOCK As String = "STOCK"
    Public Const G_CONST_TBL_SUBPART As String = "SUBPART"
    ''' <summary>
    ''' SUBSPM has four keys, 00 to 03, while SUBPART, the table just above, has three.
    ''' </summary>
    Public Const G_CONST_TBL_SUBSPM As String = "SUBSPM"
    Public Const G_CONST_TBL_TANASIZE As String = "TANASIZE"
    Public Const G_CONST_TBL_TANAVOL As String = "TANAVOL"
    Public Const G_CONST_TBL_TRANS As String = "TRANS"
    ''' <summary>
    ''' VANPJ has the most keys of any table in this module: eighteen, VANPJKEY00 to VANPJKEY17.
    ''' Because G_CONST_TBL_LAT_VANPJ holds the same string, those keys go with that constant too.
    ''' </summary>
    Public Const G_CONST_TBL_VANPJ As String = "VANPJ"
    ''' <summary>
    ''' WKNUMBER is the last basic table. It has two keys, WKNUMBERKEY00 and WKNUMBERKEY01.
    ''' </summary>
    Public Const G_CONST_TBL_WKNUMBER As String = "WKNUMBER"
    '   L.A.T関係
    Public Const G_CONST_TBL_LAT_EMPLOYER As String = "EMPLOYER"        'LAT雇用者マスタ
    ''' <summary>
    ''' The LAT tables follow. Some of them share their string with a basic table above.
    ''' </summary>
    Public Const G_CONST_TBL_LAT_ONVESSEL As String = "ONVESSEL"        'LAT船籍マスタ
    ''' <summary>
    ''' From here on, several LAT values are codes of letters and digits instead of words. For every
    ''' LAT constant, the value is the part of the name after G_CONST_TBL_LAT_, so only the trailing
    ''' comment describes the table.
    ''' </summary>
    Public Const G_CONST_TBL_LAT_RE7A0120 As String = "RE7A0120"        'LAT入庫指示TBL
    Public Const G_CONST_TBL_LAT_RE7D1080 As String = "RE7D1080"        'LATオーダー番号TBL
    Public Const G_CONST_TBL_LAT_RF2A0010 As String = "RF2A0010"        'LAT梱包仮TBL
    Public Const G_CONST_TBL_LAT_RF4B0020 As String = "RF4B0020"        'LAT船内100補正TBL
    Public Const G_CONST_TBL_LAT_SHUKALAT As String = "SHUKALAT"        'LAT出庫管理台帳
    ''' <summary>
    ''' STR has three characters, the shortest table value here together with SPM.
    ''' </summary>
    Public Const G_CONST_TBL_LAT_STR As String = "STR"                  'LAT構内転送TBL
    Public Const G_CONST_TBL_LAT_ATM5F001 As String = "ATM5F001"        'LAT部品明細TBL
    ''' <summary>
    ''' ATE7D001 and ATE7D002, on the next line, differ only in the last digit, so a typo in that
    ''' digit names the other table without any error at compile time.
    ''' </summary>
    Public Const G_CONST_TBL_LAT_ATE7D001 As String = "ATE7D001"        'LATAS梱包情報TBL
    Public Const G_CONST_TBL_LAT_ATE7D002 As String = "ATE7D002"        'LATAS梱包部品TBL
    Public Const G_CONST_TBL_LAT_ATF2A005 As String = "ATF2A005"        'LAT拡張100S未完了補正TBL
    Public Const G_CONST_TBL_LAT_SHIPINF As String = "SHIPINF"          'LAT船籍情報ﾏｽﾀｰ（港マスタ)
    Public Const G_CONST_TBL_LAT_CONSIZE As String = "CONSIZE"          'LAT梱包サイズﾏｽﾀｰ
    Public Const G_CONST_TBL_LAT_CONSTAT As String = "CONSTAT"          'LAT梱包ステータスマスタ
    ''' <summary>
    ''' COST has four characters, so it is one of the short LAT values, next to the eight-character
    ''' codes above it.
    ''' </summary>
    Public Const G_CONST_TBL_LAT_COST As String = "COST"                'LAT費目合計金額TBL
    Public Const G_CONST_TBL_LAT_LCTNTBL As String = "LCTNTBL"          'LAT(仮)ロケーション在庫情報TBL
    Public Const G_CONST_TBL_LAT_NISUGATA As String = "NISUGATA"        'LAT荷姿検収TBL
    Public Const G_CONST_TBL_LAT_PLACE As String = "PLACE"              'LAT積込場所マスタ
    Public Const G_CONST_TBL_LAT_PROJECT As String = "PROJECT"          'LAT船名マスタ
    Public Const G_CONST_TBL_LAT_REQUEST As String = "REQUEST"          'LAT預入依頼書
    Public Const G_CONST_TBL_LAT_MOVECY As String = "MOVECY"            'LAT移動サイクル
    Public Const G_CONST_TBL_LAT_INDIRECT As String = "INDIRECT"        '間接費マスタ
    ''' <summary>
    ''' CONTENA is a plain word value, like EMPLOYER and PROJECT. It is not one of the
    ''' letter-and-digit codes.
    ''' </summary>
    Public Const G_CONST_TBL_LAT_CONTENA As String = "CONTENA"          'LATコンテナマスタ
    ''' <summary>
    ''' Same value as G_CONST_TBL_PLAN, so both constants name one table.
    ''' </summary>
    Public Const G_CONST_TBL_LAT_PLAN As String = "PLAN"                'LAT梱包仮TBL
    ''' <summary>
    ''' Same value as G_CONST_TBL_VANPJ, so both constants name one table.
    ''' </summary>
    Public Const G_CONST_TBL_LAT_VANPJ As String = "VANPJ"              '仮バンニングTBL
    ''' <summary>
    ''' SEALNO is the last table constant. The key names follow.
    ''' </summary>
    Public Const G_CONST_TBL_LAT_SEALNO As String = "SEALNO"            'LATシール値機材マスタ

    '*****************
    '*   キー名
    '*****************
    '   基本マスタ関係
    Public Const G_CONST_KEY_BOXVOLKEY00 As String = "BOXVOLKEY00"
    ''' <summary>
    ''' A basic key is the table name, then KEY, then a two-digit index starting at 00. For each
    ''' table the indexes run without gaps.
    ''' </summary>
    Public Const G_CONST_KEY_CALENDARKEY00 As String = "CALENDARKEY00"
    ''' <summary>
    ''' Worked example of the key pattern: CALENDAR plus KEY plus 01 gives CALENDARKEY01, thirteen
    ''' characters. That is the longest a basic key gets when its table name has eight characters.
    ''' </summary>
    Public Const G_CONST_KEY_CALENDARKEY01 As String = "CALENDARKEY01"
    Public Const G_CONST_KEY_CALMAKERKEY00 As String = "CALMAKERKEY00"
    Public Const G_CONST_KEY_CALORDERKEY00 As String = "CALORDERKEY00"
    Public Const G_CONST_KEY_CALORDERKEY01 As String = "CALORDERKEY01"
    Public Const G_CONST_KEY_CALPARTKEY00 As String = "CALPARTKEY00"
    Public Const G_CONST_KEY_CASEMTLKEY00 As String = "CASEMTLKEY00"
    Public Const G_CONST_KEY_CENTERKEY00 As String = "CENTERKEY00"
    Public Const G_CONST_KEY_CORPKEY00 As String = "CORPKEY00"
    Public Const G_CONST_KEY_CUSTOMERKEY00 As String = "CUSTOMERKEY00"
    Public Const G_CONST_KEY_CUSTTYPEKEY00 As String = "CUSTTYPEKEY00"
    Public Const G_CONST_KEY_CROSSKEY00 As String = "CROSSKEY00"
    ''' <summary>
    ''' DELIVERR has five keys, and they run with no gap from 00 to 04.
    ''' </summary>
    Public Const G_CONST_KEY_DELIVERRKEY00 As String = "DELIVERRKEY00"
    Public Const G_CONST_KEY_DELIVERRKEY01 As String = "DELIVERRKEY01"
    Public Const G_CONST_KEY_DELIVERRKEY02 As String = "DELIVERRKEY02"
    Public Const G_CONST_KEY_DELIVERRKEY03 As String = "DELIVERRKEY03"
    Public Const G_CONST_KEY_DELIVERRKEY04 As String = "DELIVERRKEY04"
    Public Const G_CONST_KEY_GROSSNETKEY00 As String = "GROSSNETKEY00"
    Public Const G_CONST_KEY_GROSSNETKEY01 As String = "GROSSNETKEY01"
    Public Const G_CONST_KEY_GROSSNETKEY02 As String = "GROSSNETKEY02"
    Public Const G_CONST_KEY_HOSOMKEY00 As String = "HOSOMKEY00"
    Public Const G_CONST_KEY_HTCTRLKEY00 As String = "HTCTRLKEY00"
    Public Const G_CONST_KEY_HTCTRLKEY01 As String = "HTCTRLKEY01"
    Public Const G_CONST_KEY_HTTITLEKEY00 As String = "HTTITLEKEY00"
    Public Const G_CONST_KEY_IDCNVKEY00 As String = "IDCNVKEY00"
    Public Const G_CONST_KEY_ITEMKEY00 As String = "ITEMKEY00"
    Public Const G_CONST_KEY_ITEMKEY01 As String = "ITEMKEY01"
    ''' <summary>
    ''' The JUMP keys run from 00 to 08. The two-digit index keeps them in order when sorted as
    ''' plain strings.
    ''' </summary>
    Public Const G_CONST_KEY_JUMPKEY00 As String = "JUMPKEY00"
    Public Const G_CONST_KEY_JUMPKEY01 As String = "JUMPKEY01"
    Public Const G_CONST_KEY_JUMPKEY02 As String = "JUMPKEY02"
    Public Const G_CONST_KEY_JUMPKEY03 As String = "JUMPKEY03"
    Public Const G_CONST_KEY_JUMPKEY04 As String = "JUMPKEY04"
    Public Const G_CONST_KEY_JUMPKEY05 As String = "JUMPKEY05"
    Public Const G_CONST_KEY_JUMPKEY06 As String = "JUMPKEY06"
    Public Const G_CONST_KEY_JUMPKEY07 As String = "JUMPKEY07"
    Public Const G_CONST_KEY_JUMPKEY08 As String = "JUMPKEY08"
    Public Const G_CONST_KEY_LCTNGRKEY00 As String = "LCTNGRKEY00"
    Public Const G_CONST_KEY_LCTNMCKEY00 As String = "LCTNMCKEY00"
    Public Const G_CONST_KEY_LINKNOKEY00 As String = "LINKNOKEY00"
    Public Const G_CONST_KEY_LINKNOKEY01 As String = "LINKNOKEY01"
    Public Const G_CONST_KEY_LN2LNKEY00 As String = "LN2LNKEY00"
    ''' <summary>
    ''' LOCATION has seven keys, 00 to 06. No other L table has more than two.
    ''' </summary>
    Public Const G_CONST_KEY_LOCATIONKEY00 As String = "LOCATIONKEY00"
    Public Const G_CONST_KEY_LOCATIONKEY01 As String = "LOCATIONKEY01"
    Public Const G_CONST_KEY_LOCATIONKEY02 As String = "LOCATIONKEY02"
    Public Const G_CONST_KEY_LOCATIONKEY03 As String = "LOCATIONKEY03"
    Public Const G_CONST_KEY_LOCATIONKEY04 As String = "LOCATIONKEY04"
    Public Const G_CONST_KEY_LOCATIONKEY05 As String = "LOCATIONKEY05"
    Public Const G_CONST_KEY_LOCATIONKEY06 As String = "LOCATIONKEY06"
    Public Const G_CONST_KEY_MARKINGKEY00 As String = "MARKINGKEY00"
    ''' <summary>
    ''' PACKAP stops at KEY04, and PACKAJ below goes on to KEY05.
    ''' </summary>
    Public Const G_CONST_KEY_PACKAPKEY00 As String = "PACKAPKEY00"
    Public Const G_CONST_KEY_PACKAPKEY01 As String = "PACKAPKEY01"
    Public Const G_CONST_KEY_PACKAPKEY02 As String = "PACKAPKEY02"
    Public Const G_CONST_KEY_PACKAPKEY03 As String = "PACKAPKEY03"
    Public Const G_CONST_KEY_PACKAPKEY04 As String = "PACKAPKEY04"
    Public Const G_CONST_KEY_PACKAJKEY00 As String = "PACKAJKEY00"
    Public Const G_CONST_KEY_PACKAJKEY01 As String = "PACKAJKEY01"
    Public Const G_CONST_KEY_PACKAJKEY02 As String = "PACKAJKEY02"
    Public Const G_CONST_KEY_PACKAJKEY03 As String = "PACKAJKEY03"
    Public Const G_CONST_KEY_PACKAJKEY04 As String = "PACKAJKEY04"
    ''' <summary>
    ''' KEY05 exists for PACKAJ but not for PACKAP. A single index suffix is not shared by every
    ''' PACK table, so check the list for the table you mean.
    ''' </summary>
    Public Const G_CONST_KEY_PACKAJKEY05 As String = "PACKAJKEY05"
    Public Const G_CONST_KEY_PACKCPKEY00 As String = "PACKCPKEY00"
    Public Const G_CONST_KEY_PACKCPKEY01 As String = "PACKCPKEY01"
    Public Const G_CONST_KEY_PACKCPKEY02 As String = "PACKCPKEY02"
    Public Const G_CONST_KEY_PACKCPKEY03 As String = "PACKCPKEY03"
    Public Const G_CONST_KEY_PACKCPKEY04 As String = "PACKCPKEY04"
    Public Const G_CONST_KEY_PACKCPKEY05 As String = "PACKCPKEY05"
    Public Const G_CONST_KEY_PACKCPKEY06 As String = "PACKCPKEY06"
    Public Const G_CONST_KEY_PACKCPKEY07 As String = "PACKCPKEY07"
    Public Const G_CONST_KEY_PACKCPKEY08 As String = "PACKCPKEY08"
    Public Const G_CONST_KEY_PACKCPKEY09 As String = "PACKCPKEY09"
    ''' <summary>
    ''' After 09 the index goes to 10 and stays two digits wide. PACKCPKEY09 therefore still sorts
    ''' before PACKCPKEY10 as a string.
    ''' </summary>
    Public Const G_CONST_KEY_PACKCPKEY10 As String = "PACKCPKEY10"
    Public Const G_CONST_KEY_PACKCJKEY00 As String = "PACKCJKEY00"
    Public Const G_CONST_KEY_PACKCJKEY01 As String = "PACKCJKEY01"
    Public Const G_CONST_KEY_PACKCJKEY02 As String = "PACKCJKEY02"
    Public Const G_CONST_KEY_PACKCJKEY03 As String = "PACKCJKEY03"
    Public Const G_CONST_KEY_PACKCJKEY04 As String = "PACKCJKEY04"
    Public Const G_CONST_KEY_PACKCJKEY05 As String = "PACKCJKEY05"
    Public Const G_CONST_KEY_PACKCJKEY06 As String = "PACKCJKEY06"
    Public Const G_CONST_KEY_PACKCJKEY07 As String = "PACKCJKEY07"
    Public Const G_CONST_KEY_PACKCJKEY08 As String = "PACKCJKEY08"
    Public Const G_CONST_KEY_PACKCJKEY09 As String = "PACKCJKEY09"
    ''' <summary>
    ''' PACKCJ ends at KEY10, eleven keys in all, the same count as PACKCP and PACKPLAN.
    ''' </summary>
    Public Const G_CONST_KEY_PACKCJKEY10 As String = "PACKCJKEY10"
    ''' <summary>
    ''' These eleven keys spell PACKPLAN in full, following the first PACKPLAN table value above.
    ''' </summary>
    Public Const G_CONST_KEY_PACKPLANKEY00 As String = "PACKPLANKEY00"
    Public Const G_CONST_KEY_PACKPLANKEY01 As String = "PACKPLANKEY01"
    Public Const G_CONST_KEY_PACKPLANKEY02 As String = "PACKPLANKEY02"
    Public Const G_CONST_KEY_PACKPLANKEY03 As String = "PACKPLANKEY03"
    Public Const G_CONST_KEY_PACKPLANKEY04 As String = "PACKPLANKEY04"
    Public Const G_CONST_KEY_PACKPLANKEY05 As String = "PACKPLANKEY05"
    Public Const G_CONST_KEY_PACKPLANKEY06 As String = "PACKPLANKEY06"
    Public Const G_CONST_KEY_PACKPLANKEY07 As String = "PACKPLANKEY07"
    Public Const G_CONST_KEY_PACKPLANKEY08 As String = "PACKPLANKEY08"
    Public Const G_CONST_KEY_PACKPLANKEY09 As String = "PACKPLANKEY09"
    Public Const G_CONST_KEY_PACKPLANKEY10 As String = "PACKPLANKEY10"
    Public Const G_CONST_KEY_PARTCTLKEY00 As String = "PARTCTLKEY00"
    Public Const G_CONST_KEY_PARTMKEY00 As String = "PARTMKEY00"
    Public Const G_CONST_KEY_PARTMTLKEY00 As String = "PARTMTLKEY00"
    Public Const G_CONST_KEY_PARTVOLKEY00 As String = "PARTVOLKEY00"
    Public Const G_CONST_KEY_PARTVOLKEY01 As String = "PARTVOLKEY01"
    Public Const G_CONST_KEY_PICKSECKEY00 As String = "PICKSECKEY00"
    ''' <summary>
    ''' PICKSEC2KEY00 is built on the eight-character PICKSEC2: eight, plus three for KEY, plus two
    ''' digits gives thirteen characters.
    ''' </summary>
    Public Const G_CONST_KEY_PICKSEC2KEY00 As String = "PICKSEC2KEY00"
    Public Const G_CONST_KEY_PICSMSGKEY00 As String = "PICSMSGKEY00"
    Public Const G_CONST_KEY_PICSTYPEKEY00 As String = "PICSTYPEKEY00"
    Public Const G_CONST_KEY_PICSUSERKEY00 As String = "PICSUSERKEY00"
    Public Const G_CONST_KEY_PICSUSERKEY01 As String = "PICSUSERKEY01"
    ''' <summary>
    ''' The PLAN keys run from 00 to 08, nine in all. The same strings serve whichever of the two
    ''' PLAN table constants was used, since both hold PLAN.
    ''' </summary>
    Public Const G_CONST_KEY_PLANKEY00 As String = "PLANKEY00"
    Public Const G_CONST_KEY_PLANKEY01 As String = "PLANKEY01"
    Public Const G_CONST_KEY_PLANKEY02 As String = "PLANKEY02"
    Public Const G_CONST_KEY_PLANKEY03 As String = "PLANKEY03"
    Public Const G_CONST_KEY_PLANKEY04 As String = "PLANKEY04"
    Public Const G_CONST_KEY_PLANKEY05 As String = "PLANKEY05"
    Public Const G_CONST_KEY_PLANKEY06 As String = "PLANKEY06"
    Public Const G_CONST_KEY_PLANKEY07 As String = "PLANKEY07"
    Public Const G_CONST_KEY_PLANKEY08 As String = "PLANKEY08"
    Public Const G_CONST_KEY_PLTLCTNKEY00 As String = "PLTLCTNKEY00"
    ''' <summary>
    ''' This key follows the LN2RL value, not the PRESETBHK constant name.
    ''' </summary>
    Public Const G_CONST_KEY_PRESETBHKKEY00 As String = "LN2RLKEY00"
    Public Const G_CONST_KEY_PSERIALKEY00 As String = "PSERIALKEY00"
    ''' <summary>
    ''' RL2RL has three keys, 00 to 02. The RL2RL table itself is listed after PSERIAL.
    ''' </summary>
    Public Const G_CONST_KEY_RL2RLKEY00 As String = "RL2RLKEY00"
    Public Const G_CONST_KEY_RL2RLKEY01 As String = "RL2RLKEY01"
    Public Const G_CONST_KEY_RL2RLKEY02 As String = "RL2RLKEY02"
    Public Const G_CONST_KEY_SECTIONKEY00 As String = "SECTIONKEY00"
    Public Const G_CONST_KEY_SETCHGKEY00 As String = "SETCHGKEY00"
    ''' <summary>
    ''' Worked example of the shortest basic key: SPM plus KEY plus 00 gives SPMKEY00, eight
    ''' characters.
    ''' </summary>
    Public Const G_CONST_KEY_SPMKEY00 As String = "SPMKEY00"
    Public Const G_CONST_KEY_SPMKEY01 As String = "SPMKEY01"
    Public Const G_CONST_KEY_SPMKEY02 As String = "SPMKEY02"
    Public Const G_CONST_KEY_SPMKEY03 As String = "SPMKEY03"
    Public Const G_CONST_KEY_SPMKEY04 As String = "SPMKEY04"
    Public Const G_CONST_KEY_SPMTMPKEY00 As String = "SPMTMPKEY00"
    Public Const G_CONST_KEY_SPMTMPKEY01 As String = "SPMTMPKEY01"
    Public Const G_CONST_KEY_SPMTMPKEY02 As String = "SPMTMPKEY02"
    Public Const G_CONST_KEY_SPMTMPKEY03 As String = "SPMTMPKEY03"
    Public Const G_CONST_KEY_SPMTMPKEY04 As String = "SPMTMPKEY04"
    ''' <summary>
    ''' SPMW starts its own run at 00. Its indexes do not continue after SPMTMP's.
    ''' </summary>
    Public Const G_CONST_KEY_SPMWKEY00 As String = "SPMWKEY00"
    Public Const G_CONST_KEY_SPMWKEY01 As String = "SPMWKEY01"
    Public Const G_CONST_KEY_SPMWKEY02 As String = "SPMWKEY02"
    Public Const G_CONST_KEY_SPMWKEY03 As String = "SPMWKEY03"
    Public Const G_CONST_KEY_SPMWKEY04 As String = "SPMWKEY04"
    Public Const G_CONST_KEY_SPMWKEY05 As String = "SPMWKEY05"
    Public Const G_CONST_KEY_STATUSKEY00 As String = "STATUSKEY00"
    ''' <summary>
    ''' The STOCK keys run from 00 to 06.
    ''' </summary>
    Public Const G_CONST_KEY_STOCKKEY00 As String = "STOCKKEY00"
    Public Const G_CONST_KEY_STOCKKEY01 As String = "STOCKKEY01"
    Public Const G_CONST_KEY_STOCKKEY02 As String = "STOCKKEY02"
    Public Const G_CONST_KEY_STOCKKEY03 As String = "STOCKKEY03"
    Public Const G_CONST_KEY_STOCKKEY04 As String = "STOCKKEY04"
    Public Const G_CONST_KEY_STOCKKEY05 As String = "STOCKKEY05"
    Public Const G_CONST_KEY_STOCKKEY06 As String = "STOCKKEY06"
    Public Const G_CONST_KEY_SUBPARTKEY00 As String = "SUBPARTKEY00"
    Public Const G_CONST_KEY_SUBPARTKEY01 As String = "SUBPARTKEY01"
    Public Const G_CONST_KEY_SUBPARTKEY02 As String = "SUBPARTKEY02"
    Public Const G_CONST_KEY_SUBSPMKEY00 As String = "SUBSPMKEY00"
    Public Const G_CONST_KEY_SUBSPMKEY01 As String = "SUBSPMKEY01"
    Public Const G_CONST_KEY_SUBSPMKEY02 As String = "SUBSPMKEY02"
    Public Const G_CONST_KEY_SUBSPMKEY03 As String = "SUBSPMKEY03"
    ''' <summary>
    ''' TANASIZEKEY00 works out as eight plus three plus two, thirteen characters, the same length
    ''' as CALENDARKEY00.
    ''' </summary>
    Public Const G_CONST_KEY_TANASIZEKEY00 As String = "TANASIZEKEY00"
    Public Const G_CONST_KEY_TANAVOLKEY00 As String = "TANAVOLKEY00"
    Public Const G_CONST_KEY_TANAVOLKEY01 As String = "TANAVOLKEY01"
    Public Const G_CONST_KEY_TRANSKEY00 As String = "TRANSKEY00"
    Public Const G_CONST_KEY_TRANSKEY01 As String = "TRANSKEY01"
    Public Const G_CONST_KEY_TRANSKEY02 As String = "TRANSKEY02"
    Public Const G_CONST_KEY_TRANSKEY03 As String = "TRANSKEY03"
    Public Const G_CONST_KEY_TRANSKEY04 As String = "TRANSKEY04"
    Public Const G_CONST_KEY_TRANSKEY05 As String = "TRANSKEY05"
    ''' <summary>
    ''' The VANPJ keys start here and run without a gap to VANPJKEY17.
    ''' </summary>
    Public Const G_CONST_KEY_VANPJKEY00 As String = "VANPJKEY00"
    Public Const G_CONST_KEY_VANPJKEY01 As String = "VANPJKEY01"
    Public Const G_CONST_KEY_VANPJKEY02 As String = "VANPJKEY02"
    Public Const G_CONST_KEY_VANPJKEY03 As String = "VANPJKEY03"
    Public Const G_CONST_KEY_VANPJKEY04 As String = "VANPJKEY04"
    Public Const G_CONST_KEY_VANPJKEY05 As String = "VANPJKEY05"
    Public Const G_CONST_KEY_VANPJKEY06 As String = "VANPJKEY06"
    Public Const G_CONST_KEY_VANPJKEY07 As String = "VANPJKEY07"
    Public Const G_CONST_KEY_VANPJKEY08 As String = "VANPJKEY08"
    Public Const G_CONST_KEY_VANPJKEY09 As String = "VANPJKEY09"
    ''' <summary>
    ''' From VANPJKEY10 the index uses both digits. Keys 00 to 17 still sort in index order as
    ''' strings.
    ''' </summary>
    Public Const G_CONST_KEY_VANPJKEY10 As String = "VANPJKEY10"
    Public Const G_CONST_KEY_VANPJKEY11 As String = "VANPJKEY11"
    Public Const G_CONST_KEY_VANPJKEY12 As String = "VANPJKEY12"
    Public Const G_CONST_KEY_VANPJKEY13 As String = "VANPJKEY13"
    Public Const G_CONST_KEY_VANPJKEY14 As String = "VANPJKEY14"
    Public Const G_CONST_KEY_VANPJKEY15 As String = "VANPJKEY15"
    Public Const G_CONST_KEY_VANPJKEY16 As String = "VANPJKEY16"
    Public Const G_CONST_KEY_VANPJKEY17 As String = "VANPJKEY17"
    ''' <summary>
    ''' WKNUMBER's two keys are the last basic keys. After them come the LAT keys, which have no
    ''' table prefix.
    ''' </summary>
    Public Const G_CONST_KEY_WKNUMBERKEY00 As String = "WKNUMBERKEY00"
    Public Const G_CONST_KEY_WKNUMBERKEY01 As String = "WKNUMBERKEY01"
    '   L.A.T関係
    Public Const G_CONST_KEY_LAT_KEY0 As String = "Key0"
    ''' <summary>
    ''' LAT keys have no table prefix, only Key and one digit from 0 to 9, so a key does not
    ''' identify a table by itself.
    ''' </summary>
    Public Const G_CONST_KEY_LAT_KEY1 As String = "Key1"
    ''' <summary>
    ''' The LAT keys are spelled Key in mixed case, while the basic keys use upper-case KEY. Under
    ''' an ordinal string comparison, Key2 and KEY2 are different strings.
    ''' </summary>
    Public Const G_CONST_KEY_LAT_KEY2 As String = "Key2"
    Public Const G_CONST_KEY_LAT_KEY3 As String = "Key3"
    Public Const G_CONST_KEY_LAT_KEY4 As String = "Key4"
    Public Const G_CONST_KEY_LAT_KEY5 As String = "Key5"
    Public Const G_CONST_KEY_LAT_KEY6 As String = "Key6"
    Public Const G_CONST_KEY_LAT_KEY7 As String = "Key7"
    Public Const G_CONST_KEY_LAT_KEY8 As String = "Key8"
    ''' <summary>
    ''' Each of the ten LAT key strings has four characters, against eight to thirteen for the basic
    ''' keys, so the two families do not share one width.
    ''' </summary>
    Public Const G_CONST_KEY_LAT_KEY9 As String = "Key9"

End Module
