Option Strict Off
Option Explicit On
Imports BtLib
''' <summary>
''' Names every record table and its lookup keys, and registers each table's field names on a BtLib
''' Extended object. Both the table constants and the key constants are plain strings, so a typo in
''' one only shows up when nothing matches it.
''' </summary>
Module modBTRFile
    ''' <summary>
    ''' Each value is the stored table name, and fAddField matches on the value, not on the
    ''' constant's name. Renaming a constant changes nothing at run time; changing its value changes
    ''' which Case below a caller reaches.
    ''' </summary>
    Public Const G_CONST_TBL_CALENDAR As String = "CALENDAR"
    ''' <summary>
    ''' CENTER has one key constant, CENTERKEY00. Its Case in fAddField registers three names,
    ''' CenterCode, CenterCodeName and Filler.
    ''' </summary>
    Public Const G_CONST_TBL_CENTER As String = "CENTER"
    Public Const G_CONST_TBL_CORP As String = "CORP"
    Public Const G_CONST_TBL_CUSTOMER As String = "CUSTOMER"
    Public Const G_CONST_TBL_CROSS As String = "CROSS"
    ''' <summary>
    ''' fAddField has no Case for CUSTTYPE. Passing this value leaves pEx unchanged and still
    ''' returns True, even though CUSTTYPEKEY00 is declared below.
    ''' </summary>
    Public Const G_CONST_TBL_CUSTTYPE As String = "CUSTTYPE"
    Public Const G_CONST_TBL_DELIVERR As String = "DELIVERR"
    ''' <summary>
    ''' GROSSNET has two key constants, index 00 and 01, and no Case in fAddField. A call with this
    ''' value adds no fields and returns True.
    ''' </summary>
    Public Const G_CONST_TBL_GROSSNET As String = "GROSSNET"
    Public Const G_CONST_TBL_HOSOM As String = "HOSOM"
    Public Const G_CONST_TBL_HTCTRL As String = "HTCTRL"
    Public Const G_CONST_TBL_HTTITLE As String = "HTTITLE"
    Public Const G_CONST_TBL_IDCNV As String = "IDCNV"
    ''' <summary>
    ''' ITEM has a key constant but no Case in fAddField, so a call with this value registers
    ''' nothing and returns True.
    ''' </summary>
    Public Const G_CONST_TBL_ITEM As String = "ITEM"
    Public Const G_CONST_TBL_JUMP As String = "JUMP"
    ''' <summary>
    ''' LCTNGR and LCTNMC share the LCTN prefix and differ only in their last two letters. Each has
    ''' its own Case: LCTNGR registers 9 names and LCTNMC registers 8.
    ''' </summary>
    Public Const G_CONST_TBL_LCTNGR As String = "LCTNGR"
    Public Const G_CONST_TBL_LCTNMC As String = "LCTNMC"
    ''' <summary>
    ''' LN2LN, LN2RL (held by G_CONST_TBL_PRESETBHK) and RL2RL differ only in two letters, and all
    ''' three have Cases with different lists. Passing the wrong one still matches a Case, but it
    ''' registers the other table's names.
    ''' </summary>
    Public Const G_CONST_TBL_LN2LN As String = "LN2LN"
    Public Const G_CONST_TBL_LOCATION As String = "LOCATION"
    ''' <summary>
    ''' PACKAP, PACKAJ, PACKCP and PACKCJ have 7, 7, 8 and 10 key constants. None of them has a Case
    ''' in fAddField, so each of them adds no fields.
    ''' </summary>
    Public Const G_CONST_TBL_PACKAP As String = "PACKAP"
    Public Const G_CONST_TBL_PACKAJ As String = "PACKAJ"
    Public Const G_CONST_TBL_PACKCP As String = "PACKCP"
    Public Const G_CONST_TBL_PACKCJ As String = "PACKCJ"
    ''' <summary>
    ''' PACKPLAN has ten key constants, 00 through 09. Its Case in fAddField holds the function's
    ''' longest field list.
    ''' </summary>
    Public Const G_CONST_TBL_PACKPLAN As String = "PACKPLAN"
    ''' <summary>
    ''' The value is cut to PACKPLA2 to stay within eight characters, so searching the code for
    ''' "PACKPLAN2" finds only this constant's name, never the stored table name.
    ''' </summary>
    Public Const G_CONST_TBL_PACKPLAN2 As String = "PACKPLA2"
    ''' <summary>
    ''' PARTCTL has one key constant. Its Case in fAddField runs from PicsType to Filler with no
    ''' numbered Filler fields.
    ''' </summary>
    Public Const G_CONST_TBL_PARTCTL As String = "PARTCTL"
    Public Const G_CONST_TBL_PARTM As String = "PARTM"
    Public Const G_CONST_TBL_PARTMTL As String = "PARTMTL"
    Public Const G_CONST_TBL_PARTVOL As String = "PARTVOL"
    Public Const G_CONST_TBL_PICKSEC As String = "PICKSEC"
    ''' <summary>
    ''' PICKSEC2 is a table name of its own, not a second key of PICKSEC. PICKSEC has a 7-field Case
    ''' in fAddField, while PICKSEC2 has none and registers nothing.
    ''' </summary>
    Public Const G_CONST_TBL_PICKSEC2 As String = "PICKSEC2"
    Public Const G_CONST_TBL_PICSMSG As String = "PICSMSG"
    ''' <summary>
    ''' The PICSTYPE Case registers four names: PicsType, Permit, Name and Filler.
    ''' </summary>
    Public Const G_CONST_TBL_PICSTYPE As String = "PICSTYPE"
    Public Const G_CONST_TBL_PICSUSER As String = "PICSUSER"
    ''' <summary>
    ''' PLAN has nine key constants, 00 through 08, and a 43-field Case in fAddField.
    ''' </summary>
    Public Const G_CONST_TBL_PLAN As String = "PLAN"
    ''' <summary>
    ''' PLTLCTN has a key constant, PLTLCTNKEY00, but no Case in fAddField. A call with it returns
    ''' True with pEx untouched.
    ''' </summary>
    Public Const G_CONST_TBL_PLTLCTN As String = "PLTLCTN"
    ''' <summary>
    ''' This constant is named PRESETBHK but holds LN2RL. Anything that works from stored names,
    ''' such as its key constant or the Case in fAddField, goes by LN2RL.
    ''' </summary>
    Public Const G_CONST_TBL_PRESETBHK As String = "LN2RL"
    ''' <summary>
    ''' PSERIAL has one key constant. Its Case ends with a single Filler rather than a Filler1 and
    ''' Filler2 pair.
    ''' </summary>
    Public Const G_CONST_TBL_PSERIAL As String = "PSERIAL"
    Public Const G_CONST_TBL_RL2RL As String = "RL2RL"
    Public Const G_CONST_TBL_SECTION As String = "SECTION"
    ''' <summary>
    ''' SPM, SPMTMP and SPMW all start with SPM, but only SPM has a Case in fAddField. A call with
    ''' SPMTMP or SPMW registers nothing and returns True.
    ''' </summary>
    Public Const G_CONST_TBL_SPM As String = "SPM"
    Public Const G_CONST_TBL_SPMTMP As String = "SPMTMP"
    Public Const G_CONST_TBL_SPMW As String = "SPMW"
    Public Const G_CONST_TBL_STATUS As String = "STATUS"
    Public Const G_CONST_TBL_STOCK As String = "STOCK"
    ''' <summary>
    ''' SUBPART and SUBSPM have three and four key constants. Neither has a Case in fAddField.
    ''' </summary>
    Public Const G_CONST_TBL_SUBPART As String = "SUBPART"
    Public Const G_CONST_TBL_SUBSPM As String = "SUBSPM"
    ''' <summary>
    ''' TANASIZE and TANAVOL both have Cases in fAddField. TANASIZE registers 6 names and TANAVOL
    ''' registers 7.
    ''' </summary>
    Public Const G_CONST_TBL_TANASIZE As String = "TANASIZE"
    Public Const G_CONST_TBL_TANAVOL As String = "TANAVOL"
    ''' <summary>
    ''' TRANS has six key constants, 00 through 05, and no Case in fAddField.
    ''' </summary>
    Public Const G_CONST_TBL_TRANS As String = "TRANS"
    ''' <summary>
    ''' VANPJ has the most key constants in this module, thirteen from 00 to 12. It has no Case in
    ''' fAddField, so a call with it adds no fields.
    ''' </summary>
    Public Const G_CONST_TBL_VANPJ As String = "VANPJ"
    ''' <summary>
    ''' WKNUMBER has two key constants and a 22-field Case in fAddField.
    ''' </summary>
    Public Const G_CONST_TBL_WKNUMBER As String = "WKNUMBER"

    ''' <summary>
    ''' Each key value is the stored table name, then "KEY", then a two-digit index starting at 00.
    ''' For example, CALENDAR gives CALENDARKEY00 and CALENDARKEY01. A new key for a table should
    ''' take the next index in its run.
    ''' </summary>
    Public Const G_CONST_KEY_CALENDARKEY00 As String = "CALENDARKEY00"
    ''' <summary>
    ''' This is the second CALENDAR key, so its index is 01. A third key would be CALENDARKEY02.
    ''' </summary>
    Public Const G_CONST_KEY_CALENDARKEY01 As String = "CALENDARKEY01"
    Public Const G_CONST_KEY_CENTERKEY00 As String = "CENTERKEY00"
    Public Const G_CONST_KEY_CORPKEY00 As String = "CORPKEY00"
    Public Const G_CONST_KEY_CUSTOMERKEY00 As String = "CUSTOMERKEY00"
    Public Const G_CONST_KEY_CUSTTYPEKEY00 As String = "CUSTTYPEKEY00"
    Public Const G_CONST_KEY_CROSSKEY00 As String = "CROSSKEY00"
    Public Const G_CONST_KEY_DELIVERRKEY00 As String = "DELIVERRKEY00"
    ''' <summary>
    ''' DELIVERR runs from index 00 to 04, five keys in all, so the next would be DELIVERRKEY05.
    ''' </summary>
    Public Const G_CONST_KEY_DELIVERRKEY01 As String = "DELIVERRKEY01"
    Public Const G_CONST_KEY_DELIVERRKEY02 As String = "DELIVERRKEY02"
    Public Const G_CONST_KEY_DELIVERRKEY03 As String = "DELIVERRKEY03"
    Public Const G_CONST_KEY_DELIVERRKEY04 As String = "DELIVERRKEY04"
    Public Const G_CONST_KEY_GROSSNETKEY00 As String = "GROSSNETKEY00"
    ''' <summary>
    ''' GROSSNET has keys 00 and 01 here even though fAddField registers no fields for it.
    ''' </summary>
    Public Const G_CONST_KEY_GROSSNETKEY01 As String = "GROSSNETKEY01"
    Public Const G_CONST_KEY_HOSOMKEY00 As String = "HOSOMKEY00"
    Public Const G_CONST_KEY_HTCTRLKEY00 As String = "HTCTRLKEY00"
    ''' <summary>
    ''' HTCTRL has two keys, 00 and 01. Its Case in fAddField registers 13 names.
    ''' </summary>
    Public Const G_CONST_KEY_HTCTRLKEY01 As String = "HTCTRLKEY01"
    Public Const G_CONST_KEY_HTTITLEKEY00 As String = "HTTITLEKEY00"
    Public Const G_CONST_KEY_IDCNVKEY00 As String = "IDCNVKEY00"
    Public Const G_CONST_KEY_ITEMKEY00 As String = "ITEMKEY00"
    ''' <summary>
    ''' JUMP runs from 00 to 06, seven keys, so the next would be JUMPKEY07.
    ''' </summary>
    Public Const G_CONST_KEY_JUMPKEY00 As String = "JUMPKEY00"
    Public Const G_CONST_KEY_JUMPKEY01 As String = "JUMPKEY01"
    Public Const G_CONST_KEY_JUMPKEY02 As String = "JUMPKEY02"
    Public Const G_CONST_KEY_JUMPKEY03 As String = "JUMPKEY03"
    Public Const G_CONST_KEY_JUMPKEY04 As String = "JUMPKEY04"
    Public Const G_CONST_KEY_JUMPKEY05 As String = "JUMPKEY05"
    Public Const G_CONST_KEY_JUMPKEY06 As String = "JUMPKEY06"
    Public Const G_CONST_KEY_LCTNGRKEY00 As String = "LCTNGRKEY00"
    Public Const G_CONST_KEY_LCTNMCKEY00 As String = "LCTNMCKEY00"
    Public Const G_CONST_KEY_LN2LNKEY00 As String = "LN2LNKEY00"
    ''' <summary>
    ''' LOCATION has seven keys, 00 through 06, the same count as JUMP, STOCK, PACKAP and PACKAJ.
    ''' </summary>
    Public Const G_CONST_KEY_LOCATIONKEY00 As String = "LOCATIONKEY00"
    Public Const G_CONST_KEY_LOCATIONKEY01 As String = "LOCATIONKEY01"
    Public Const G_CONST_KEY_LOCATIONKEY02 As String = "LOCATIONKEY02"
    Public Const G_CONST_KEY_LOCATIONKEY03 As String = "LOCATIONKEY03"
    Public Const G_CONST_KEY_LOCATIONKEY04 As String = "LOCATIONKEY04"
    Public Const G_CONST_KEY_LOCATIONKEY05 As String = "LOCATIONKEY05"
    Public Const G_CONST_KEY_LOCATIONKEY06 As String = "LOCATIONKEY06"
    ''' <summary>
    ''' PACKAP and PACKAJ each run from 00 to 06. A key added to either takes index 07.
    ''' </summary>
    Public Const G_CONST_KEY_PACKAPKEY00 As String = "PACKAPKEY00"
    Public Const G_CONST_KEY_PACKAPKEY01 As String = "PACKAPKEY01"
    Public Const G_CONST_KEY_PACKAPKEY02 As String = "PACKAPKEY02"
    Public Const G_CONST_KEY_PACKAPKEY03 As String = "PACKAPKEY03"
    Public Const G_CONST_KEY_PACKAPKEY04 As String = "PACKAPKEY04"
    Public Const G_CONST_KEY_PACKAPKEY05 As String = "PACKAPKEY05"
    Public Const G_CONST_KEY_PACKAPKEY06 As String = "PACKAPKEY06"
    Public Const G_CONST_KEY_PACKAJKEY00 As String = "PACKAJKEY00"
    Public Const G_CONST_KEY_PACKAJKEY01 As String = "PACKAJKEY01"
    Public Const G_CONST_KEY_PACKAJKEY02 As String = "PACKAJKEY02"
    Public Const G_CONST_KEY_PACKAJKEY03 As String = "PACKAJKEY03"
    Public Const G_CONST_KEY_PACKAJKEY04 As String = "PACKAJKEY04"
    Public Const G_CONST_KEY_PACKAJKEY05 As String = "PACKAJKEY05"
    Public Const G_CONST_KEY_PACKAJKEY06 As String = "PACKAJKEY06"
    ''' <summary>
    ''' PACKCP runs from 00 to 07, eight keys, one more than PACKAP and PACKAJ.
    ''' </summary>
    Public Const G_CONST_KEY_PACKCPKEY00 As String = "PACKCPKEY00"
    Public Const G_CONST_KEY_PACKCPKEY01 As String = "PACKCPKEY01"
    Public Const G_CONST_KEY_PACKCPKEY02 As String = "PACKCPKEY02"
    Public Const G_CONST_KEY_PACKCPKEY03 As String = "PACKCPKEY03"
    Public Const G_CONST_KEY_PACKCPKEY04 As String = "PACKCPKEY04"
    Public Const G_CONST_KEY_PACKCPKEY05 As String = "PACKCPKEY05"
    Public Const G_CONST_KEY_PACKCPKEY06 As String = "PACKCPKEY06"
    Public Const G_CONST_KEY_PACKCPKEY07 As String = "PACKCPKEY07"
    ''' <summary>
    ''' PACKCJ runs from 00 to 09. Under the two-digit rule, a further key would be PACKCJKEY10.
    ''' </summary>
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
    ''' These keys start with PACKPLAN, the full stored name. No key constant here starts with the
    ''' PACKPLAN2 table's stored name, PACKPLA2.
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
    Public Const G_CONST_KEY_PARTCTLKEY00 As String = "PARTCTLKEY00"
    Public Const G_CONST_KEY_PARTMKEY00 As String = "PARTMKEY00"
    Public Const G_CONST_KEY_PARTMTLKEY00 As String = "PARTMTLKEY00"
    ''' <summary>
    ''' PARTVOL has keys 00 and 01. Its Case in fAddField registers 21 names.
    ''' </summary>
    Public Const G_CONST_KEY_PARTVOLKEY00 As String = "PARTVOLKEY00"
    Public Const G_CONST_KEY_PARTVOLKEY01 As String = "PARTVOLKEY01"
    Public Const G_CONST_KEY_PICKSECKEY00 As String = "PICKSECKEY00"
    ''' <summary>
    ''' The 2 in PICKSEC2KEY00 belongs to the table name PICKSEC2. The index is the trailing 00, so
    ''' this key does not belong to PICKSEC.
    ''' </summary>
    Public Const G_CONST_KEY_PICKSEC2KEY00 As String = "PICKSEC2KEY00"
    Public Const G_CONST_KEY_PICSMSGKEY00 As String = "PICSMSGKEY00"
    Public Const G_CONST_KEY_PICSTYPEKEY00 As String = "PICSTYPEKEY00"
    Public Const G_CONST_KEY_PICSUSERKEY00 As String = "PICSUSERKEY00"
    ''' <summary>
    ''' PICSUSER has keys 00 and 01. Its Case in fAddField registers 15 names.
    ''' </summary>
    Public Const G_CONST_KEY_PICSUSERKEY01 As String = "PICSUSERKEY01"
    ''' <summary>
    ''' PLAN runs from 00 to 08, nine keys, so a new PLAN key would be PLANKEY09.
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
    ''' <summary>
    ''' PLTLCTNKEY00 exists even though fAddField has no PLTLCTN Case.
    ''' </summary>
    Public Const G_CONST_KEY_PLTLCTNKEY00 As String = "PLTLCTNKEY00"
    ''' <summary>
    ''' This key is built from the stored table name LN2RL, not from the constant name, so it reads
    ''' LN2RLKEY00 even though the constant says PRESETBHK.
    ''' </summary>
    Public Const G_CONST_KEY_PRESETBHKKEY00 As String = "LN2RLKEY00"
    ''' <summary>
    ''' PSERIAL has one key here, index 00.
    ''' </summary>
    Public Const G_CONST_KEY_PSERIALKEY00 As String = "PSERIALKEY00"
    ''' <summary>
    ''' RL2RL has keys 00 through 02, three in all. LN2LN and LN2RL have one each.
    ''' </summary>
    Public Const G_CONST_KEY_RL2RLKEY00 As String = "RL2RLKEY00"
    Public Const G_CONST_KEY_RL2RLKEY01 As String = "RL2RLKEY01"
    Public Const G_CONST_KEY_RL2RLKEY02 As String = "RL2RLKEY02"
    Public Const G_CONST_KEY_SECTIONKEY00 As String = "SECTIONKEY00"
    ''' <summary>
    ''' SPM runs from 00 to 04, five keys. SPMTMP below has the same five indexes.
    ''' </summary>
    Public Const G_CONST_KEY_SPMKEY00 As String = "SPMKEY00"
    Public Const G_CONST_KEY_SPMKEY01 As String = "SPMKEY01"
    Public Const G_CONST_KEY_SPMKEY02 As String = "SPMKEY02"
    Public Const G_CONST_KEY_SPMKEY03 As String = "SPMKEY03"
    Public Const G_CONST_KEY_SPMKEY04 As String = "SPMKEY04"
    ''' <summary>
    ''' Every key in this module starts with the whole stored table name followed by KEY. The text
    ''' before KEY in SPMTMPKEY00 is therefore SPMTMP, not SPM.
    ''' </summary>
    Public Const G_CONST_KEY_SPMTMPKEY00 As String = "SPMTMPKEY00"
    Public Const G_CONST_KEY_SPMTMPKEY01 As String = "SPMTMPKEY01"
    Public Const G_CONST_KEY_SPMTMPKEY02 As String = "SPMTMPKEY02"
    Public Const G_CONST_KEY_SPMTMPKEY03 As String = "SPMTMPKEY03"
    Public Const G_CONST_KEY_SPMTMPKEY04 As String = "SPMTMPKEY04"
    ''' <summary>
    ''' SPMW runs from 00 to 05, six keys, one more than SPM and SPMTMP.
    ''' </summary>
    Public Const G_CONST_KEY_SPMWKEY00 As String = "SPMWKEY00"
    Public Const G_CONST_KEY_SPMWKEY01 As String = "SPMWKEY01"
    Public Const G_CONST_KEY_SPMWKEY02 As String = "SPMWKEY02"
    Public Const G_CONST_KEY_SPMWKEY03 As String = "SPMWKEY03"
    Public Const G_CONST_KEY_SPMWKEY04 As String = "SPMWKEY04"
    Public Const G_CONST_KEY_SPMWKEY05 As String = "SPMWKEY05"
    ''' <summary>
    ''' STATUS has a single key. Its Case in fAddField registers 4 names.
    ''' </summary>
    Public Const G_CONST_KEY_STATUSKEY00 As String = "STATUSKEY00"
    ''' <summary>
    ''' STOCK runs from 00 to 06, seven keys. Its Case in fAddField registers 19 names.
    ''' </summary>
    Public Const G_CONST_KEY_STOCKKEY00 As String = "STOCKKEY00"
    Public Const G_CONST_KEY_STOCKKEY01 As String = "STOCKKEY01"
    Public Const G_CONST_KEY_STOCKKEY02 As String = "STOCKKEY02"
    Public Const G_CONST_KEY_STOCKKEY03 As String = "STOCKKEY03"
    Public Const G_CONST_KEY_STOCKKEY04 As String = "STOCKKEY04"
    Public Const G_CONST_KEY_STOCKKEY05 As String = "STOCKKEY05"
    Public Const G_CONST_KEY_STOCKKEY06 As String = "STOCKKEY06"
    ''' <summary>
    ''' SUBPART has three keys, 00 to 02, and no Case in fAddField.
    ''' </summary>
    Public Const G_CONST_KEY_SUBPARTKEY00 As String = "SUBPARTKEY00"
    Public Const G_CONST_KEY_SUBPARTKEY01 As String = "SUBPARTKEY01"
    Public Const G_CONST_KEY_SUBPARTKEY02 As String = "SUBPARTKEY02"
    ''' <summary>
    ''' SUBSPM has four keys, 00 to 03, and no Case in fAddField.
    ''' </summary>
    Public Const G_CONST_KEY_SUBSPMKEY00 As String = "SUBSPMKEY00"
    Public Const G_CONST_KEY_SUBSPMKEY01 As String = "SUBSPMKEY01"
    Public Const G_CONST_KEY_SUBSPMKEY02 As String = "SUBSPMKEY02"
    Public Const G_CONST_KEY_SUBSPMKEY03 As String = "SUBSPMKEY03"
    ''' <summary>
    ''' TANASIZE has one key. TANAVOL below has two.
    ''' </summary>
    Public Const G_CONST_KEY_TANASIZEKEY00 As String = "TANASIZEKEY00"
    Public Const G_CONST_KEY_TANAVOLKEY00 As String = "TANAVOLKEY00"
    Public Const G_CONST_KEY_TANAVOLKEY01 As String = "TANAVOLKEY01"
    ''' <summary>
    ''' TRANS runs from 00 to 05, six keys.
    ''' </summary>
    Public Const G_CONST_KEY_TRANSKEY00 As String = "TRANSKEY00"
    Public Const G_CONST_KEY_TRANSKEY01 As String = "TRANSKEY01"
    Public Const G_CONST_KEY_TRANSKEY02 As String = "TRANSKEY02"
    Public Const G_CONST_KEY_TRANSKEY03 As String = "TRANSKEY03"
    Public Const G_CONST_KEY_TRANSKEY04 As String = "TRANSKEY04"
    Public Const G_CONST_KEY_TRANSKEY05 As String = "TRANSKEY05"
    ''' <summary>
    ''' VANPJ runs from 00 to 12, thirteen keys in all.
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
    ''' The index stays at two digits past nine, so the eleventh VANPJ key is VANPJKEY10.
    ''' </summary>
    Public Const G_CONST_KEY_VANPJKEY10 As String = "VANPJKEY10"
    ''' <summary>
    ''' VANPJKEY11 and VANPJKEY12 continue the run after VANPJKEY10. The next key would be
    ''' VANPJKEY13.
    ''' </summary>
    Public Const G_CONST_KEY_VANPJKEY11 As String = "VANPJKEY11"
    Public Const G_CONST_KEY_VANPJKEY12 As String = "VANPJKEY12"
    ''' <summary>
    ''' WKNUMBER has keys 00 and 01, the last key constants in this module.
    ''' </summary>
    Public Const G_CONST_KEY_WKNUMBERKEY00 As String = "WKNUMBERKEY00"
    Public Const G_CONST_KEY_WKNUMBERKEY01 As String = "WKNUMBERKEY01"

    ''' <summary>
    ''' Registers the field names of the table named by pTbl on pEx, in the order the AddField calls
    ''' run. Returns True once the matching Case has finished. Returns False only when an exception
    ''' escapes one of the calls; the exception is logged and not rethrown.
    ''' </summary>
    Public Function fAddField(ByRef pEx As Extended, ByVal pTbl As String) As Boolean

        ' Passed to sErrLog so the log entry names this function. Keep it equal to the function
        ' name if the function is renamed.
        Const csSUB As String = "fAddField"

        ' Set before the Try so that every exit through the Catch returns False. Only the
        ' assignment after End Select turns the result to True.
        fAddField = False
        ' One Try covers the whole registration. A throw partway through a Case stops the
        ' remaining AddField calls for that table.
        Try
            ' Every call in the block goes to the same pEx, so the fields of the chosen table
            ' build up on that one object in call order.
            With pEx
                ' Only one Case runs per call, and there is no Case Else. To add a table, add a
                ' Case here with its field names in record order; declaring a constant above adds
                ' no fields on its own.
                Select Case pTbl
                    ' RL2RL registers 4 fields, the last of them Filler.
                    Case G_CONST_TBL_RL2RL
                        ' Bhk is followed by ChgBhk. LN2LN below uses the same pattern with
                        ' PackLine and ChgPackLine.
                        .AddField("Bhk")
                        .AddField("ChgBhk")
                        .AddField("CenterCode")
                        .AddField("Filler")
                    ' LN2LN registers 5 fields. CalFlag sits between CenterCode and Filler.
                    Case G_CONST_TBL_LN2LN
                        ' LN2LN starts with the same two-name pattern as RL2RL, a value and its
                        ' Chg partner, but on PackLine instead of Bhk.
                        .AddField("PackLine")
                        .AddField("ChgPackLine")
                        .AddField("CenterCode")
                        .AddField("CalFlag")
                        .AddField("Filler")
                    ' This Case matches the stored name LN2RL, because that is the value of
                    ' G_CONST_TBL_PRESETBHK. It registers 3 fields: PackLine, PreBhk and Filler.
                    Case G_CONST_TBL_PRESETBHK
                        ' LN2RL begins with PackLine, like LN2LN, but has no CenterCode field.
                        .AddField("PackLine")
                        .AddField("PreBhk")
                        .AddField("Filler")
                    ' IDCNV registers 3 fields.
                    Case G_CONST_TBL_IDCNV
                        ' IDCNV registers Znc, as JUMP does. SPM and LCTNMC register PartZnc
                        ' instead, so the two names are not interchangeable.
                        .AddField("Code")
                        .AddField("Znc")
                        .AddField("Filler")
                    ' PICSTYPE registers 4 fields. The Call form and the bare form are mixed
                    ' within this Case.
                    Case G_CONST_TBL_PICSTYPE
                        ' The Call keyword makes no difference in Visual Basic. Both the Call form
                        ' and the bare form used elsewhere discard any value AddField returns, so
                        ' a refused name is only noticed here if AddField throws.
                        Call .AddField("PicsType")
                        Call .AddField("Permit")
                        Call .AddField("Name")
                        .AddField("Filler")
                    ' CUSTOMER registers 23 fields. This table spells the customer id CstmId;
                    ' other tables use Cstmid or CstmID. Every name is passed exactly as written,
                    ' so copy a spelling from the same table rather than from another one.
                    Case G_CONST_TBL_CUSTOMER
                        .AddField("CstmId")
                        .AddField("CstmCode")
                        .AddField("CstmAccount")
                        .AddField("CstmName")
                        .AddField("CstmSName")
                        .AddField("CstmChgName")
                        .AddField("CldrCode")
                        .AddField("PostCode")
                        .AddField("CstmAdrs1")
                        .AddField("CstmAdrs2")
                        .AddField("CstmAdrs3")
                        .AddField("Tel")
                        ' MobilPhon and CurnCode are passed as spelled. Changing the spelling here
                        ' changes the name registered on pEx.
                        .AddField("MobilPhon")
                        .AddField("Fax")
                        .AddField("Mail")
                        .AddField("CurnCode")
                        ' CUSTOMER ends with three date and employee pairs, Create, Upd and Del,
                        ' then Filler. PARTM and HOSOM spell the same pairs as
                        ' UpdateDate/UpdateEmp and DeleteDate/DeleteEmp.
                        .AddField("CreateDate")
                        .AddField("CreateEmp")
                        .AddField("UpdDate")
                        .AddField("UpdEmp")
                        .AddField("DelDate")
                        .AddField("DelEmp")
                        .AddField("Filler")
                    ' CENTER registers 3 fields. The first two use Call and the last uses the bare
                    ' form.
                    Case G_CONST_TBL_CENTER
                        Call .AddField("CenterCode")
                        Call .AddField("CenterCodeName")
                        .AddField("Filler")
                    ' TANAVOL registers 7 fields.
                    Case G_CONST_TBL_TANAVOL
                        ' TANAVOL shares PicsType and TanaType with LOCATION and LCTNGR, and
                        ' registers Qty as its fourth name.
                        .AddField("PicsType")
                        .AddField("TanaType")
                        .AddField("CaseType")
                        .AddField("Qty")
                        .AddField("CreateDate")
                        .AddField("CreateEmp")
                        .AddField("Filler")
                    ' CALENDAR registers 6 fields.
                    Case G_CONST_TBL_CALENDAR
                        ' CALENDAR registers the bare name Date, which PACKPLAN and PARTCTL also
                        ' use, alongside Shift, Week and WorkID.
                        .AddField("CalendarCode")
                        .AddField("Date")
                        .AddField("Shift")
                        .AddField("Week")
                        .AddField("WorkID")
                        .AddField("Filler")
                    ' CORP registers 11 fields.
                    Case G_CONST_TBL_CORP
                        ' CORP spells UserAdress1 to UserAdress3 with a single d. CUSTOMER uses
                        ' CstmAdrs1 to CstmAdrs3 for its own address lines.
                        .AddField("PicsUser")
                        .AddField("PicsUserName")
                        .AddField("PostCode")
                        .AddField("UserAdress1")
                        .AddField("UserAdress2")
                        .AddField("UserAdress3")
                        .AddField("Tel")
                        .AddField("Response")
                        .AddField("SoftwareTel")
                        .AddField("SoftwarePerson")
                        .AddField("Filler")
                    ' SPM registers 35 fields. Filler1 sits in the middle of the record and
                    ' Filler2 at the end, so a new field has to go at its real position in the
                    ' record, not simply before the last line.
                    Case G_CONST_TBL_SPM
                        ' SPM opens with YYYYMMDD, Kukuri, PicsType, CstmId, CstmCode and
                        ' CenterCode. PLAN opens with the same six names in the same order.
                        .AddField("YYYYMMDD")
                        .AddField("Kukuri")
                        .AddField("PicsType")
                        .AddField("CstmId")
                        .AddField("CstmCode")
                        .AddField("CenterCode")
                        .AddField("Bhk")
                        .AddField("KasoBhk")
                        ' Spelled Kojino here and in PLAN. PACKPLAN registers KojiNo with a
                        ' capital N.
                        .AddField("Kojino")
                        .AddField("Msc")
                        .AddField("Pnt")
                        .AddField("Trm")
                        .AddField("Gr")
                        .AddField("SetDaisu")
                        .AddField("Line")
                        ' SPM registers Line then KasoLine, but PLAN registers KasoLine then Line.
                        ' A shared block can't be copied between the two lists without reordering
                        ' it.
                        .AddField("KasoLine")
                        .AddField("PartNo")
                        ' SPM orders these as PartNo, PartID, PartCL, while LCTNMC orders them
                        ' PartNo, PartCL, PartID.
                        .AddField("PartID")
                        .AddField("PartCL")
                        .AddField("PartZnc")
                        .AddField("Inz")
                        .AddField("CartonFrom")
                        .AddField("CartonTo")
                        .AddField("CartonTume")
                        .AddField("CartonType")
                        .AddField("HosoYou")
                        .AddField("HosoTan")
                        ' Filler1 keeps its place between HosoTan and HosoZai. Moving it would
                        ' shift every name registered after it.
                        .AddField("Filler1")
                        .AddField("HosoZai")
                        .AddField("Nisugata")
                        .AddField("Shuno")
                        .AddField("Location")
                        ' SPM registers PmakerCode. PARTCTL registers PMaker, a different name.
                        .AddField("PmakerCode")
                        .AddField("PartName")
                        .AddField("Filler2")
                    ' PLAN registers 43 fields. YYYYMMDD and YYYYMMDDS are two separate fields,
                    ' registered fifth and eighth counting from YYYYMMDD as the first.
                    Case G_CONST_TBL_PLAN
                        .AddField("YYYYMMDD")
                        .AddField("Kukuri")
                        .AddField("PicsType")
                        .AddField("CstmId")
                        .AddField("CstmCode")
                        .AddField("CenterCode")
                        .AddField("Kojino")
                        ' YYYYMMDDS comes right after Kojino, as PLAN's eighth name. SECTION
                        ' registers YYYYMMDD and YYYYMMDDS back to back as its 4th and 5th names.
                        .AddField("YYYYMMDDS")
                        .AddField("Kojo")
                        .AddField("KojoSuf")
                        .AddField("BunKojo")
                        .AddField("KasoLine")
                        .AddField("Line")
                        ' OffDate and OffTime also appear in SECTION and PARTCTL, always with the
                        ' date name first.
                        .AddField("OffDate")
                        .AddField("OffTime")
                        .AddField("Msc")
                        .AddField("Pnt")
                        .AddField("Trm")
                        .AddField("Lot")
                        .AddField("Gr")
                        .AddField("Seq")
                        .AddField("SetDaisu")
                        .AddField("PackSeq")
                        ' The Kiwaku triple and the Makura triple after it both follow the order
                        ' Bhk, Code, ID.
                        .AddField("KiwakuBhk")
                        .AddField("KiwakuCode")
                        .AddField("KiwakuID")
                        .AddField("MakuraBhk")
                        .AddField("MakuraCode")
                        .AddField("MakuraID")
                        .AddField("Base")
                        .AddField("McKasoL")
                        .AddField("OilKB")
                        .AddField("BekkonKB")
                        .AddField("Flag")
                        ' The four J fields go start date, start time, end date, end time. Each
                        ' date comes before its time.
                        .AddField("DateStartJ")
                        .AddField("TimeStartJ")
                        .AddField("DateEndJ")
                        .AddField("TimeEndJ")
                        .AddField("Rldate")
                        .AddField("ExpoDate")
                        .AddField("ExpoTime")
                        ' CalFlag is the last name before Filler here. In LN2LN it also sits just
                        ' before Filler.
                        .AddField("CalFlag")
                        .AddField("Filler")
                    ' LCTNMC registers 8 fields.
                    Case G_CONST_TBL_LCTNMC
                        ' LCTNMC uses Call on every line, including Filler. Its order PartNo,
                        ' PartCL, PartID differs from SPM's PartNo, PartID, PartCL.
                        Call .AddField("Product")
                        Call .AddField("Bhk")
                        Call .AddField("PartNo")
                        Call .AddField("PartCL")
                        Call .AddField("PartID")
                        Call .AddField("PartZnc")
                        Call .AddField("Location")
                        Call .AddField("Filler")
                    ' JUMP registers 32 fields, from Flag through Filler.
                    Case G_CONST_TBL_JUMP
                        Call .AddField("Flag")
                        Call .AddField("KD1")
                        Call .AddField("S6030")
                        Call .AddField("PartNo")
                        Call .AddField("PartCL")
                        Call .AddField("Znc")
                        Call .AddField("Tejun")
                        Call .AddField("Maker")
                        Call .AddField("Nohinno")
                        Call .AddField("NonyuDateS")
                        Call .AddField("DateJikoku")
                        Call .AddField("NonyuQty")
                        ' Bhk2 is a separate name registered right after Bhk. No other Case here
                        ' registers it.
                        Call .AddField("Bhk")
                        Call .AddField("Bhk2")
                        Call .AddField("Nisugata")
                        Call .AddField("Shuno")
                        Call .AddField("NonyuBox")
                        Call .AddField("Location")
                        Call .AddField("NonyuQtyJ")
                        Call .AddField("StationNo")
                        Call .AddField("Worker")
                        ' NonyuDateS, NonyuDateJ and NonyuTimeJ are three distinct names.
                        ' NonyuDateS is registered ten places earlier, tenth in this Case.
                        Call .AddField("NonyuDateJ")
                        Call .AddField("NonyuTimeJ")
                        Call .AddField("SerialFrom")
                        Call .AddField("SerialTo")
                        Call .AddField("DensoFlag")
                        Call .AddField("DensoDate")
                        Call .AddField("DensoTime")
                        Call .AddField("DeleteDate")
                        Call .AddField("KanriKB")
                        Call .AddField("NonyuLot")
                        Call .AddField("Filler")
                    ' PACKPLAN registers 127 fields, the longest list in this function. Inserting
                    ' or removing one line moves every later name one place in the registration
                    ' order.
                    Case G_CONST_TBL_PACKPLAN
                        ' PACKPLAN starts with Status, as STATUS's second name does, then
                        ' PicsType. Cstmid is spelled with a lower-case id here.
                        Call .AddField("Status")
                        Call .AddField("PicsType")
                        Call .AddField("Cstmid")
                        Call .AddField("CstmCode")
                        Call .AddField("CenterCode")
                        Call .AddField("Bhk")
                        Call .AddField("Product")
                        Call .AddField("WkSumDate")
                        Call .AddField("KojiNo")
                        Call .AddField("DistPana")
                        Call .AddField("JobNo")
                        Call .AddField("ScheduleNo")
                        Call .AddField("ShipQty")
                        Call .AddField("AdviceNo")
                        Call .AddField("MaloxOrderNo")
                        Call .AddField("DistOndo")
                        Call .AddField("PSPOCstmCode")
                        Call .AddField("OrderType")
                        Call .AddField("LabelKB")
                        ' CenterCode, Bhk, SectionID and SectionCode are registered three times in
                        ' this Case, with the suffixes Pal, Ctn and Hoso. Each group keeps that
                        ' same four-name order.
                        Call .AddField("CenterCodePal")
                        Call .AddField("BhkPal")
                        Call .AddField("SectionIDPal")
                        Call .AddField("SectionCodePal")
                        Call .AddField("Date")
                        Call .AddField("OffDateTime")
                        Call .AddField("PackSeq")
                        Call .AddField("Line")
                        Call .AddField("Alratra")
                        Call .AddField("CaseNo")
                        Call .AddField("SetDaisu")
                        Call .AddField("UnitKB")
                        Call .AddField("UnitloadNo")
                        Call .AddField("CaseID")
                        Call .AddField("UnitType")
                        Call .AddField("UnitLot")
                        Call .AddField("Tume")
                        Call .AddField("PalDate")
                        Call .AddField("PalTime")
                        Call .AddField("PalEmp")
                        Call .AddField("VanDate")
                        Call .AddField("VanTime")
                        Call .AddField("VanEmp")
                        Call .AddField("VanPlan")
                        Call .AddField("UnitUL")
                        Call .AddField("UnitULKukuri")
                        ' YYYYMMDDSHHMM is one field name and is registered as a single entry.
                        Call .AddField("YYYYMMDDSHHMM")
                        ' The Ctn group repeats the Pal group's four names in the same order, this
                        ' time with the Ctn suffix.
                        Call .AddField("CenterCodeCtn")
                        Call .AddField("BhkCtn")
                        Call .AddField("SectionIDCtn")
                        Call .AddField("SectionCodeCtn")
                        Call .AddField("CartonFrom")
                        Call .AddField("CartonTo")
                        Call .AddField("CartonNo")
                        ' ModuleNo1 and ModuleNo2 are eleven places apart, with ModuleNo2
                        ' following PartTag.
                        Call .AddField("ModuleNo1")
                        Call .AddField("CartonType")
                        Call .AddField("CartonTume")
                        ' ModulNET and ModulGROSS drop the final e, unlike ModuleNo1, ModuleUL and
                        ' ModuleKukuri. Each is registered exactly as spelled.
                        Call .AddField("ModulNET")
                        Call .AddField("ModulGROSS")
                        Call .AddField("PickDate")
                        Call .AddField("PickTime")
                        Call .AddField("PickEmp")
                        Call .AddField("DistLocation")
                        Call .AddField("DistMaker")
                        Call .AddField("PartTag")
                        Call .AddField("ModuleNo2")
                        Call .AddField("SupplyKB")
                        Call .AddField("ModuleUL")
                        Call .AddField("ModuleKukuri")
                        ' The Hoso group is the third copy of the CenterCode, Bhk, SectionID,
                        ' SectionCode block.
                        Call .AddField("CenterCodeHoso")
                        Call .AddField("BhkHoso")
                        Call .AddField("SectionIDHoso")
                        Call .AddField("SectionCodeHoso")
                        Call .AddField("ItemID")
                        Call .AddField("ItemCode")
                        Call .AddField("PartID")
                        Call .AddField("DisplayItem")
                        ' ItemCode1 to ItemCode3 each come right before DisplayItem1 to
                        ' DisplayItem3, following the unnumbered ItemCode and DisplayItem above.
                        Call .AddField("ItemCode1")
                        Call .AddField("DisplayItem1")
                        Call .AddField("ItemCode2")
                        Call .AddField("DisplayItem2")
                        Call .AddField("ItemCode3")
                        Call .AddField("DisplayItem3")
                        Call .AddField("PartName")
                        Call .AddField("Inz")
                        Call .AddField("HosoYou")
                        Call .AddField("HosoTan")
                        Call .AddField("HosoZai")
                        Call .AddField("CaseType")
                        Call .AddField("HinmokuID")
                        Call .AddField("LF")
                        Call .AddField("LabelLctn")
                        Call .AddField("StockLctn")
                        Call .AddField("PickLctn1")
                        Call .AddField("PickLctn2")
                        Call .AddField("TempSerial")
                        Call .AddField("SerialNo")
                        Call .AddField("SerialID")
                        Call .AddField("WorkNo")
                        ' SerialOndo, SfromOndo and SToOndo differ in case as well as letters:
                        ' SToOndo has a capital T and O.
                        Call .AddField("SerialOndo")
                        Call .AddField("SfromOndo")
                        Call .AddField("SToOndo")
                        Call .AddField("EcnJcs")
                        Call .AddField("SuffixPana")
                        Call .AddField("InitialKB")
                        Call .AddField("Mix")
                        Call .AddField("MixKB")
                        Call .AddField("MakerFord")
                        Call .AddField("StockDate")
                        Call .AddField("StockTime")
                        Call .AddField("StockEmp")
                        Call .AddField("RL")
                        Call .AddField("HazardKB")
                        Call .AddField("MarkingKB")
                        Call .AddField("PlantName")
                        Call .AddField("PlantCode")
                        Call .AddField("NonInspectCode")
                        Call .AddField("InspectCode")
                        Call .AddField("BunkatuJ")
                        Call .AddField("PrintDate")
                        Call .AddField("PrintTime")
                        Call .AddField("Worker")
                        ' MasterWeight, SampleWeight, CountWeight and QcAdd appear in this order
                        ' here and again in PARTCTL.
                        Call .AddField("MasterWeight")
                        Call .AddField("SampleWeight")
                        Call .AddField("CountWeight")
                        Call .AddField("QcAdd")
                        Call .AddField("WrapEmp")
                        Call .AddField("Filler")
                    ' LOCATION registers 29 fields. Filler1 is the 15th and Filler2 the last.
                    Case G_CONST_TBL_LOCATION
                        ' LOCATION registers GrLocation, PairLocation and Location one after
                        ' another as its 6th to 8th names.
                        Call .AddField("Product")
                        Call .AddField("Cstmid")
                        Call .AddField("CstmCode")
                        Call .AddField("CenterCode")
                        Call .AddField("Bhk")
                        Call .AddField("GrLocation")
                        Call .AddField("PairLocation")
                        Call .AddField("Location")
                        Call .AddField("AkiKB")
                        ' LF is LOCATION's 10th name. In LCTNGR it is the 5th, right after
                        ' Filler1.
                        Call .AddField("LF")
                        Call .AddField("LocationName")
                        Call .AddField("TanaType")
                        Call .AddField("HokanType")
                        Call .AddField("PicsType")
                        Call .AddField("Filler1")
                        Call .AddField("ItemID")
                        Call .AddField("ItemCode")
                        Call .AddField("DispItemCode")
                        Call .AddField("Qty")
                        Call .AddField("StockDate")
                        Call .AddField("StockEmp")
                        Call .AddField("PickDate")
                        Call .AddField("PickEmp")
                        Call .AddField("MaxWeight")
                        Call .AddField("TanaFromDate")
                        Call .AddField("TanaToDate")
                        Call .AddField("PriLoca")
                        Call .AddField("UsedKB")
                        Call .AddField("Filler2")
                    ' STOCK registers 19 fields. Filler1 is the 9th, between SerialID and Itemid.
                    Case G_CONST_TBL_STOCK
                        ' STOCK opens with PicsType, Cstmid, CstmCode, CenterCode and Bhk.
                        ' PSERIAL, PARTVOL and WKNUMBER contain the same five names.
                        Call .AddField("PicsType")
                        Call .AddField("Cstmid")
                        Call .AddField("CstmCode")
                        Call .AddField("CenterCode")
                        Call .AddField("Bhk")
                        Call .AddField("Location")
                        Call .AddField("SerialNo")
                        Call .AddField("SerialID")
                        Call .AddField("Filler1")
                        ' Spelled Itemid here. PARTMTL, PSERIAL and PACKPLAN use ItemID instead.
                        Call .AddField("Itemid")
                        Call .AddField("ItemCode")
                        Call .AddField("DispItemCode")
                        Call .AddField("Qty")
                        Call .AddField("ItemWeight")
                        Call .AddField("ZaikoStatus")
                        Call .AddField("StockDate")
                        Call .AddField("StockTime")
                        Call .AddField("StockEmp")
                        Call .AddField("Filler2")
                    ' LCTNGR registers 9 fields. Filler1 is the 4th and Filler2 the 9th.
                    Case G_CONST_TBL_LCTNGR
                        ' LCTNGR registers CenterCode, Bhk and GrLocation, the same three names
                        ' LOCATION registers as its 4th to 6th.
                        Call .AddField("CenterCode")
                        Call .AddField("Bhk")
                        Call .AddField("GrLocation")
                        Call .AddField("Filler1")
                        Call .AddField("LF")
                        Call .AddField("TanaType")
                        Call .AddField("CreateDate")
                        Call .AddField("HinmokuID")
                        Call .AddField("Filler2")
                    ' TANASIZE registers 6 fields. Its single-letter names L, W and H are
                    ' registered exactly as written.
                    Case G_CONST_TBL_TANASIZE
                        ' TANASIZE registers Type and the single letters L, W and H. PARTM uses
                        ' SizeL, SizeW and SizeH instead.
                        Call .AddField("Type")
                        Call .AddField("L")
                        Call .AddField("W")
                        Call .AddField("H")
                        Call .AddField("CreateDate")
                        .AddField("Filler")
                    ' PARTMTL registers 23 fields. HYou, HTan and HZai are distinct names, not the
                    ' HosoYou, HosoTan and HosoZai used by SPM, PACKPLAN and DELIVERR.
                    Case G_CONST_TBL_PARTMTL
                        ' PARTMTL opens with YYYYMMDD and PicsType, then the customer pair. Unlike
                        ' STOCK, it spells ItemID with a capital ID.
                        Call .AddField("YYYYMMDD")
                        Call .AddField("PicsType")
                        Call .AddField("Cstmid")
                        Call .AddField("CstmCode")
                        Call .AddField("Bhk")
                        Call .AddField("ItemID")
                        Call .AddField("ItemCode")
                        Call .AddField("HYou")
                        Call .AddField("HTan")
                        Call .AddField("HZai")
                        Call .AddField("SpecNo")
                        Call .AddField("Seq")
                        ' The five Zai names run ZaiID, ZaiCode, ZaiName, ZaiQty, ZaiTan, after
                        ' SpecNo and Seq.
                        Call .AddField("ZaiID")
                        Call .AddField("ZaiCode")
                        Call .AddField("ZaiName")
                        Call .AddField("ZaiQty")
                        Call .AddField("ZaiTan")
                        Call .AddField("MPrintKB")
                        Call .AddField("CreateDate")
                        Call .AddField("CreateEmp")
                        Call .AddField("UpdateDate")
                        Call .AddField("UpdateEmp")
                        .AddField("Filler")
                    ' PARTM registers 30 fields, with Filler1 5th and Filler last.
                    Case G_CONST_TBL_PARTM
                        ' PARTM and HOSOM register the same first eight names in the same order,
                        ' PicsType through DispItemCode, with Filler1 fifth in both.
                        Call .AddField("PicsType")
                        Call .AddField("Cstmid")
                        Call .AddField("CstmCode")
                        Call .AddField("Bhk")
                        Call .AddField("Filler1")
                        Call .AddField("Itemid")
                        Call .AddField("ItemCode")
                        Call .AddField("DispItemCode")
                        Call .AddField("HosokiKB")
                        Call .AddField("LabelKB")
                        Call .AddField("NisugataType")
                        Call .AddField("Shuno")
                        ' HosokiMax is registered before HosokiMin.
                        Call .AddField("HosokiMax")
                        Call .AddField("HosokiMin")
                        Call .AddField("Weight")
                        Call .AddField("SizeL")
                        Call .AddField("SizeW")
                        Call .AddField("SizeH")
                        Call .AddField("QcAdd")
                        Call .AddField("PartName")
                        Call .AddField("Counting")
                        Call .AddField("CreateDate")
                        Call .AddField("CreateEmp")
                        Call .AddField("UpdateDate")
                        Call .AddField("UpdateEmp")
                        Call .AddField("DeleteDate")
                        Call .AddField("DeleteEmp")
                        Call .AddField("KanriKB")
                        Call .AddField("MtlKB")
                        .AddField("Filler")
                    ' HOSOM registers 19 fields, with Filler1 5th and Filler2 last.
                    Case G_CONST_TBL_HOSOM
                        Call .AddField("PicsType")
                        Call .AddField("Cstmid")
                        Call .AddField("CstmCode")
                        Call .AddField("Bhk")
                        Call .AddField("Filler1")
                        Call .AddField("Itemid")
                        Call .AddField("ItemCode")
                        Call .AddField("DispItemCode")
                        ' HOSOM registers HosoTani and Bunkatu, names that no other Case in this
                        ' function uses.
                        Call .AddField("HosoTani")
                        Call .AddField("Bunkatu")
                        Call .AddField("HosoZai")
                        Call .AddField("KanzanZai")
                        Call .AddField("CreateDate")
                        Call .AddField("CreateEmp")
                        Call .AddField("UpdateDate")
                        Call .AddField("UpdateEmp")
                        Call .AddField("DeleteDate")
                        Call .AddField("DeleteEmp")
                        Call .AddField("Filler2")
                    ' STATUS registers 4 fields.
                    Case G_CONST_TBL_STATUS
                        ' STATUS registers Status between PicsType and StatusName.
                        Call .AddField("PicsType")
                        Call .AddField("Status")
                        Call .AddField("StatusName")
                        .AddField("Filler")
                    ' PICSUSER registers 15 fields.
                    Case G_CONST_TBL_PICSUSER
                        Call .AddField("EmplCode")
                        Call .AddField("System")
                        Call .AddField("EmplName")
                        Call .AddField("Sex")
                        Call .AddField("Birthday")
                        Call .AddField("SectID")
                        Call .AddField("SectCode")
                        ' PassWord is passed with a capital W, exactly as the registered name.
                        Call .AddField("PassWord")
                        Call .AddField("Access")
                        Call .AddField("Position")
                        Call .AddField("EntrDate")
                        Call .AddField("QuitDate")
                        Call .AddField("InstDate")
                        Call .AddField("UpdtDate")
                        Call .AddField("Filler")
                    ' WKNUMBER registers 22 fields. Filler1 is the 8th, between Bhk and ItemID.
                    Case G_CONST_TBL_WKNUMBER
                        ' WKNUMBER starts with WorkNo. PACKPLAN also registers WorkNo, but much
                        ' further down its list.
                        Call .AddField("WorkNo")
                        Call .AddField("PicsType")
                        Call .AddField("CenterCode")
                        Call .AddField("YYYYMMDD")
                        Call .AddField("Cstmid")
                        Call .AddField("CstmCode")
                        Call .AddField("Bhk")
                        Call .AddField("Filler1")
                        Call .AddField("ItemID")
                        Call .AddField("ItemCode")
                        Call .AddField("DispItemCode")
                        Call .AddField("SerialFrom")
                        Call .AddField("SerialTo")
                        Call .AddField("Maker")
                        Call .AddField("Nohinno")
                        Call .AddField("NonyuQty")
                        Call .AddField("ZaikoQty")
                        Call .AddField("PartName")
                        Call .AddField("PrintDate")
                        Call .AddField("PrintTime")
                        Call .AddField("PrintEmp")
                        Call .AddField("Filler2")
                    ' PSERIAL registers 9 fields.
                    Case G_CONST_TBL_PSERIAL
                        ' PSERIAL registers ItemID with a capital ID, and it has no
                        ' CenterCode-free gap: CenterCode comes fourth.
                        Call .AddField("PicsType")
                        Call .AddField("Cstmid")
                        Call .AddField("CstmCode")
                        Call .AddField("CenterCode")
                        Call .AddField("Bhk")
                        Call .AddField("ItemID")
                        Call .AddField("ItemCode")
                        Call .AddField("SerialNo")
                        .AddField("Filler")
                    ' CROSS registers 15 fields. Filler1 is the 8th, after DispItemCode1.
                    Case G_CONST_TBL_CROSS
                        ' CROSS spells CstmID with a capital ID. Edit1 and DispItemCode1 follow
                        ' ItemID and ItemCode, and Edit2 and DispItemCode2 follow ChgID and
                        ' ChgCode.
                        Call .AddField("PicsType")
                        Call .AddField("CstmID")
                        Call .AddField("CstmCode")
                        Call .AddField("ItemID")
                        Call .AddField("ItemCode")
                        Call .AddField("Edit1")
                        Call .AddField("DispItemCode1")
                        Call .AddField("Filler1")
                        Call .AddField("ChgID")
                        Call .AddField("ChgCode")
                        Call .AddField("Edit2")
                        Call .AddField("DispItemCode2")
                        Call .AddField("CreateDate")
                        Call .AddField("CreateEmp")
                        Call .AddField("Filler2")
                    ' DELIVERR registers 41 fields, with Filler1 10th and Filler last.
                    Case G_CONST_TBL_DELIVERR
                        ' DELIVERR spells CstmID with a capital ID, like CROSS. Nohinno here
                        ' differs from PARTCTL's NohinNo.
                        Call .AddField("ReportDate")
                        Call .AddField("ReportTime")
                        Call .AddField("Nohinno")
                        Call .AddField("MakerCode")
                        Call .AddField("PicsType")
                        Call .AddField("CstmID")
                        Call .AddField("CstmCode")
                        Call .AddField("CenterCode")
                        Call .AddField("Bhk")
                        Call .AddField("Filler1")
                        Call .AddField("ItemID")
                        Call .AddField("ItemCode")
                        Call .AddField("DispItemCode")
                        Call .AddField("NohinDate")
                        Call .AddField("NohinTime")
                        ' NohinQtyP and NohinQtyJ are two separate names that differ only in their
                        ' final letter.
                        Call .AddField("NohinQtyP")
                        Call .AddField("NohinQtyJ")
                        Call .AddField("PartLabelNo")
                        Call .AddField("Tume")
                        Call .AddField("SerialNo")
                        Call .AddField("SerialID")
                        Call .AddField("ShipPlanDate")
                        Call .AddField("PackSeq")
                        Call .AddField("PlanLocation")
                        Call .AddField("Alratra")
                        Call .AddField("CaseNo")
                        Call .AddField("CartonNo")
                        Call .AddField("CartonType")
                        Call .AddField("HosoYou")
                        Call .AddField("HosoTan")
                        Call .AddField("HosoZai")
                        Call .AddField("Memo")
                        Call .AddField("OfficeStat")
                        Call .AddField("PlantStat")
                        Call .AddField("StartEmp")
                        Call .AddField("EndEmp")
                        Call .AddField("RcvDate")
                        Call .AddField("RcvTime")
                        Call .AddField("EndDate")
                        Call .AddField("EndTime")
                        .AddField("Filler")
                    ' PARTVOL registers 21 fields. Filler1 is the 6th and Filler2 the last.
                    Case G_CONST_TBL_PARTVOL
                        Call .AddField("PicsType")
                        Call .AddField("Cstmid")
                        Call .AddField("CstmCode")
                        Call .AddField("CenterCode")
                        Call .AddField("Bhk")
                        Call .AddField("Filler1")
                        Call .AddField("Itemid")
                        Call .AddField("ItemCode")
                        Call .AddField("DispItemCode")
                        Call .AddField("YYYYMM")
                        ' The quantity names come in three groups, N, P and J. Each group runs
                        ' DQty, NQty, QtyTotal, and Zan follows the last group.
                        Call .AddField("NDQty")
                        Call .AddField("NNQty")
                        Call .AddField("NQtyTotal")
                        Call .AddField("PDQty")
                        Call .AddField("PNQty")
                        Call .AddField("PQtyTotal")
                        Call .AddField("JDQty")
                        Call .AddField("JNQty")
                        Call .AddField("JQtyTotal")
                        Call .AddField("Zan")
                        .AddField("Filler2")
                    ' SECTION registers 28 fields.
                    Case G_CONST_TBL_SECTION
                        Call .AddField("CenterCode")
                        Call .AddField("SectionID")
                        Call .AddField("Section")
                        Call .AddField("YYYYMMDD")
                        Call .AddField("YYYYMMDDS")
                        Call .AddField("Seq")
                        Call .AddField("Hinmoku")
                        Call .AddField("Hinmei")
                        Call .AddField("CartonFrom")
                        Call .AddField("CartonTo")
                        Call .AddField("Itemid")
                        Call .AddField("ItemCode")
                        ' Lot1 to Lot3 are three separate names registered in numeric order before
                        ' MaxPickQ.
                        Call .AddField("Lot1")
                        Call .AddField("Lot2")
                        Call .AddField("Lot3")
                        Call .AddField("MaxPickQ")
                        Call .AddField("Bhk")
                        Call .AddField("Dansa")
                        Call .AddField("Access")
                        Call .AddField("Login")
                        Call .AddField("HtNo")
                        Call .AddField("User")
                        Call .AddField("OffDate")
                        Call .AddField("OffTime")
                        Call .AddField("Name")
                        Call .AddField("LF")
                        Call .AddField("Line")
                        .AddField("Filler")
                    ' PICKSEC registers 7 fields.
                    Case G_CONST_TBL_PICKSEC
                        ' PICKSEC registers StartLoca before EndLoca, then SectionID and
                        ' SectionCode.
                        Call .AddField("CenterCode")
                        Call .AddField("StartLoca")
                        Call .AddField("EndLoca")
                        Call .AddField("SectionID")
                        Call .AddField("SectionCode")
                        Call .AddField("CreateDate")
                        Call .AddField("Filler")
                    ' PICSMSG registers 8 fields.
                    Case G_CONST_TBL_PICSMSG
                        ' PICSMSG registers SystemCode, MsgID and MsgNo before the Msg text
                        ' itself.
                        Call .AddField("SystemCode")
                        Call .AddField("MsgID")
                        Call .AddField("MsgNo")
                        Call .AddField("Msg")
                        Call .AddField("Button")
                        Call .AddField("Icon")
                        Call .AddField("OtoNo")
                        Call .AddField("Filler")
                    ' PARTCTL registers 45 fields, from PicsType through Filler.
                    Case G_CONST_TBL_PARTCTL
                        ' PARTCTL opens with PicsType, Cstmid, CstmCode and Bhk, the same first
                        ' four names as PARTM and HOSOM, but it has no Filler1.
                        Call .AddField("PicsType")
                        Call .AddField("Cstmid")
                        Call .AddField("CstmCode")
                        Call .AddField("Bhk")
                        Call .AddField("ItemID")
                        Call .AddField("ItemCode")
                        Call .AddField("Access")
                        Call .AddField("Login")
                        Call .AddField("Line")
                        Call .AddField("Date")
                        Call .AddField("Seq")
                        Call .AddField("OffDate")
                        Call .AddField("OffTime")
                        Call .AddField("Product")
                        Call .AddField("Alratra")
                        Call .AddField("CaseNo")
                        Call .AddField("SetDaisu")
                        Call .AddField("CartonFrom")
                        Call .AddField("CartonTo")
                        Call .AddField("CartonTume")
                        Call .AddField("CartonType")
                        Call .AddField("PartName")
                        Call .AddField("Inz")
                        Call .AddField("BunkatuJ")
                        Call .AddField("Tume")
                        Call .AddField("Location")
                        ' NohinNo here has a capital N. JUMP, WKNUMBER and DELIVERR register
                        ' Nohinno.
                        Call .AddField("NohinNo")
                        Call .AddField("PMaker")
                        Call .AddField("AccessDate")
                        Call .AddField("AccessTime")
                        Call .AddField("Worker")
                        Call .AddField("SerialNo")
                        Call .AddField("SerialFrom")
                        Call .AddField("SerialTo")
                        Call .AddField("SagyoKB")
                        Call .AddField("OilKB")
                        Call .AddField("MasterWeight")
                        Call .AddField("SampleWeight")
                        Call .AddField("CountWeight")
                        Call .AddField("QcAdd")
                        Call .AddField("KanriKB")
                        Call .AddField("MtlKB")
                        Call .AddField("LabelKB")
                        Call .AddField("Shuno")
                        .AddField("Filler")
                    ' HTCTRL registers 13 fields.
                    Case G_CONST_TBL_HTCTRL
                        ' HTCTRL registers S6030, which JUMP also registers as its third name.
                        Call .AddField("HTNumber")
                        Call .AddField("HTIP")
                        Call .AddField("Country")
                        Call .AddField("SectionID")
                        Call .AddField("Section")
                        Call .AddField("Cstmid")
                        Call .AddField("CstmCode")
                        Call .AddField("ExeName")
                        Call .AddField("EmplCode")
                        Call .AddField("SearchKey")
                        Call .AddField("PackType")
                        Call .AddField("S6030")
                        Call .AddField("Filler")
                    ' HTTITLE registers 8 fields.
                    Case G_CONST_TBL_HTTITLE
                        ' HTTITLE, the last Case, registers Country first, as HTCTRL does as its
                        ' third name.
                        Call .AddField("Country")
                        Call .AddField("PrgID")
                        Call .AddField("Title")
                        Call .AddField("Access")
                        Call .AddField("Version")
                        Call .AddField("SetDate")
                        Call .AddField("LanCount")
                        Call .AddField("Filler")
                End Select
            End With

            ' Reached after the matching Case finishes without a throw, and also when no Case
            ' matched at all.
            fAddField = True

        Catch ex As Exception
            ' The exception stops here and is not rethrown, so a caller sees only False. Fields
            ' that were registered before the failing call stay on pEx, because nothing here
            ' removes them.
            sErrLog(gAppName, csSUB, ex.Message)
        End Try
    End Function

End Module
