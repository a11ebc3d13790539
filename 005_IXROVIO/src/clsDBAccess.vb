' Wraps a BtLib (Btrieve) data dictionary so that callers can open, read, insert, update and
' delete table records by table name, index and field-name/value pairs. fOpenDB must run first,
' since every other data method gets its BtLib.Record from the Ddf it stores. fOpenRecord and
' fGetData keep the opened Record in a Collection and its Extended reader in a Dictionary under
' the same caller key. fGetDataMove, the default Records property and the Extended property reach
' them later, and fCloseRecord or fCloseRecordAll must release them. The insert, update, delete
' and DataSet methods open and close their own Record within one call. The methods that catch
' BtLib.Exception record it as ErrNo 126, with the table in ErrFile, and return a failure value.
Imports BtLib
Imports IXROVIO.modBTRFile

''' <summary>
''' All open records and error state belong to the instance, so a key opened through one instance
''' can only be moved, read or closed through that same instance.
''' </summary>
Public Class clsDBAccess
    Inherits System.ComponentModel.Component

#Region "変数設定"
    ''' <summary>
    ''' Holds a Ddf built with no path until fOpenDB replaces it; every GetRecord call in this class
    ''' goes through this field.
    ''' </summary>
    Private mDDF As New BtLib.Ddf
    ''' <summary>
    ''' Open Records keyed by the caller's key string. Because it is a VB Collection, both key
    ''' lookups and 1-based index lookups work, and fCloseRecordAll relies on the index form.
    ''' </summary>
    Private mRecord As New Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' Extended readers stored under the same keys as mRecord; fGetData and both fOpenRecord
    ''' overloads add to both collections, and fCloseRecord removes from both.
    ''' </summary>
    Private mExtended As New Dictionary(Of String, BtLib.Extended)
    Private mTranFlg As Boolean = False '// 未実装 2011/10/17
    Private mOpenFlg As Boolean = False
    ''' <summary>
    ''' Error state exposed through the read-only properties. clrErr resets only mErrNo and mErrMsg,
    ''' so mErrFile and mBtriveStatus keep the values from an earlier failing call until another
    ''' failure overwrites them.
    ''' </summary>
    Private mErrNo As Long
    Private mErrMsg As String
    Private mErrFile As String
    Private mBtriveStatus As Long
    ''' <summary>
    ''' Comma-separated field names, with matching comma-separated values in mSetData. The
    ''' one-argument fInsRecord and the four-argument fUpdRecords read them, split them and pair the
    ''' parts by position.
    ''' </summary>
    Private mSetcolumn As String
    Private mSetData As String
#End Region

#Region "プロパティー"
    ''' <summary>
    ''' These values are chosen in fGetDataMove's Select Case; any other value runs no move there
    ''' and returns 0.
    ''' </summary>
    Public Enum MOVE_MODE
        MoveFirst = 1
        MoveNext = 2
        MoveLast = 3
        MoveTo = 4
    End Enum
    '項目名
    Public Const TBL_MSG = "PICSMSG"
    Public Const TBL_USER = "PICSUSER"

    Public ReadOnly Property ErrNo() As Long
        Get
            ErrNo = mErrNo
        End Get
    End Property

    Public ReadOnly Property ErrMsg() As String
        Get
            ErrMsg = mErrMsg
        End Get
    End Property

    Public ReadOnly Property ErrFile() As String
        Get
            ErrFile = mErrFile
        End Get
    End Property

    ''' <summary>
    ''' Declared as String while the field is Long, so the numeric status is converted to text on
    ''' read, e.g. 4 comes back as "4".
    ''' </summary>
    Public ReadOnly Property BtriveStatus() As String
        Get
            BtriveStatus = mBtriveStatus
        End Get
    End Property

    ''' <summary>
    ''' Default property, so Me(key) or obj(key) returns the Record stored by fOpenRecord or
    ''' fGetData. A key that was never added or is already closed makes Collection.Item raise an
    ''' exception.
    ''' </summary>
    Default Public ReadOnly Property Records(ByVal Key As String) As BtLib.Record
        Get
            Return mRecord.Item(Key)
        End Get
    End Property

    ''' <summary>
    ''' Dictionary lookup, so a key that is not present raises KeyNotFoundException.
    ''' </summary>
    Public ReadOnly Property Extended(ByVal Key As String) As BtLib.Extended
        Get
            Return mExtended.Item(Key)
        End Get
    End Property

    Public Property Setcolumn() As String
        Get
            Return mSetcolumn
        End Get
        Set(ByVal value As String)
            mSetcolumn = value
        End Set
    End Property

    Public Property SetData() As String
        Get
            Return mSetData
        End Get
        Set(ByVal value As String)
            mSetData = value
        End Set
    End Property
    '2011/10/25 追加
#End Region

    ''' <summary>
    ''' Only the error number and message are reset; the Ddf stays the pathless default until
    ''' fOpenDB is called.
    ''' </summary>
    Public Sub New()
        Call clrErr()
    End Sub

    ''' <summary>
    ''' Called at the start of most public methods, so ErrNo 0 and an empty ErrMsg after a call mean
    ''' that the call recorded no error of its own.
    ''' </summary>
    Protected Sub clrErr()
        mErrNo = 0
        Me.mErrMsg = ""
    End Sub

    ''' <summary>ファイルオープン関数</summary>
    ''' <param name="pstrDBPath">DBパス</param>
    ''' <returns>結果</returns>
    ''' <remarks></remarks>
    Public Function fOpenDB(ByVal pstrDBPath As String) As Boolean
        ' Any error in the Ddf constructor jumps to L0 and skips Return True, so the function ends
        ' with the False set below and the error copied into ErrNo and ErrMsg.
        On Error GoTo L0
        fOpenDB = False

        clrErr()

        mDDF = New BtLib.Ddf(pstrDBPath)
        Return True
L0:
        mErrNo = Err.Number
        mErrMsg = Err.Description
    End Function

    ''' <summary>レコード抽出関数</summary>
    ''' <param name="pstrTbl">テーブル名</param>
    ''' <param name="pstrIndex">インデックス番号</param>
    ''' <param name="pstrKey">検索キー</param>
    ''' <returns>オープン結果</returns>
    ''' <remarks></remarks>
    Public Function fOpenRecord(ByVal pstrTbl As String, ByVal pstrIndex As String, ByVal pstrKey As String) As Integer
        Dim intFuncCode As Integer
        Dim rec As New BtLib.Record
        Dim ex As New BtLib.Exception
        ' -1 remains only when a BtLib.Exception is caught; otherwise the status of the GetFirst
        ' read is returned, which is 0 on success.
        fOpenRecord = -1
        Call clrErr()

        Try
            rec = mDDF.GetRecord(pstrTbl)       'rec.Open
            ' The Open status is overwritten by the Read below and never checked on its own.
            intFuncCode = rec.Open
            rec.Index = pstrIndex               'rec.SetSequence 
            Dim extdTmp As BtLib.Extended
            ' The Extended is taken after the index is set and before the first read, and it is
            ' stored next to the Record so fGetDataMove can use it later.
            extdTmp = rec.GetExtended

            intFuncCode = rec.Read(BtLib.Operation.GetFirst)
            If intFuncCode <> 0 Then
                mBtriveStatus = intFuncCode
                mErrFile = pstrTbl
            End If
            ' The Record is registered even when GetFirst returns a nonzero status, so the caller
            ' must still close the key. pstrKey must be new: a duplicate makes Collection.Add
            ' raise an exception that is not a BtLib.Exception, and that exception escapes the
            ' Catch.
            mRecord.Add(rec, pstrKey)
            mExtended.Add(pstrKey, extdTmp)
            fOpenRecord = intFuncCode
        Catch ex

            mErrNo = 126 'Fatal error
            mErrMsg = ex.ToString
            mErrFile = pstrTbl
            mBtriveStatus = ex.BtrieveStatus
            If rec.IsOpen Then rec.Close()
            GoTo L0
        End Try
L0:
    End Function

    ''' <summary>レコード抽出関数</summary>
    ''' <param name="pstrTbl">テーブル名</param>
    ''' <param name="pstrIndex">インデックス番号</param>
    ''' <param name="pstrKey">検索キー</param>
    ''' <param name="pstrCondKey">KeyCondition</param>
    ''' <param name="pstrCondValue">KeyConditionValue</param>
    ''' <param name="pintMode">BtriveMode</param>
    ''' <returns>オープン結果</returns>
    ''' <remarks></remarks>
    Public Function fOpenRecord(ByVal pstrTbl As String, ByVal pstrIndex As String, ByVal pstrKey As String, ByVal pstrCondKey() As String, _
                                ByVal pstrCondValue() As String, ByVal pintMode As Integer) As Integer
        Dim intFuncCode As Integer                  'Btriveモード
        Dim rec As New BtLib.Record                 'レコードデータ
        Dim ex As New BtLib.Exception               'Exception用
        Dim inti As Integer

        fOpenRecord = -1
        Call clrErr()

        Try

            rec = mDDF.GetRecord(pstrTbl)           ' rec.Open
            intFuncCode = rec.Open()

            rec.Index = pstrIndex                   'rec.SetSequence

            ' Key Condition.
            For inti = 0 To (pstrCondKey.Length - 1)
                rec.Item(pstrCondKey(inti)) = pstrCondValue(inti)
            Next

            Dim extdTmp As BtLib.Extended           'Btriveのデータを扱う定義
            extdTmp = rec.GetExtended

            ' pintMode goes straight to Read as the Btrieve operation, so the caller can ask, for
            ' example, for a GetEqual on the key fields just set, instead of the fixed GetFirst of
            ' the other overload.
            intFuncCode = rec.Read(pintMode)        'rec.Read
            If intFuncCode <> 0 Then
                mBtriveStatus = intFuncCode
                mErrFile = pstrTbl
            End If

            mRecord.Add(rec, pstrKey)               '格納する
            mExtended.Add(pstrKey, extdTmp)         '追加
            fOpenRecord = intFuncCode

        Catch ex

            mErrNo = 126                            'Fatal error
            mErrMsg = ex.ToString
            mErrFile = pstrTbl
            mBtriveStatus = ex.BtrieveStatus
            If rec.IsOpen Then rec.Close()
            GoTo L0
        End Try

L0:
    End Function

    ''' <summary>データ抽出処理</summary>
    ''' <param name="pstrTbl">テーブル名</param>
    ''' <param name="pstrIndex">インデックス番号</param>
    ''' <param name="pstrWhere">SearchCondi</param>
    ''' <param name="pstrKey">オープンしているテーブル数</param>
    ''' <param name="pintMaxRec">補足引数：データ取得最大データ数</param>
    ''' <param name="pintSkipRec">補足引数：開始データ位置（Skip）</param>
    ''' <returns>結果/件数/-1(Fatal error)</returns>
    ''' <remarks></remarks>
    Public Function fGetData(ByVal pstrTbl As String, ByVal pstrIndex As String, ByVal pstrWhere As String, ByVal pstrKey As String, Optional ByVal pintMaxRec As Integer = 32767, Optional ByVal pintSkipRec As Integer = 32767) As Integer
        Dim intFuncCode As Integer                  'Btriveモード
        Dim rec As New BtLib.Record                 'レコードデータ
        Dim extdTmp As New BtLib.Extended           'Btriveのデータを扱う定義
        Dim ex As New BtLib.Exception
        Dim ptrbuf As IntPtr                        '実引数用
        Dim blnRecFlg As Boolean = False
        Dim blnOpenFlg As Boolean = False

        ' Returns the row count from one extended read, 0 when the positioning read returns status
        ' 9, or -1 after a BtLib.Exception.
        fGetData = -1

        Call clrErr()

        Try
            'Recordクラスの取得とテーブルの配列へ追加
            rec = mDDF.GetRecord(pstrTbl)                                    'レコード情報
            ' The Record is registered before it is opened, and blnRecFlg records that step so the
            ' Catch can close it and remove the key; blnOpenFlg does the same for the Extended
            ' entry added further down.
            mRecord.Add(rec, pstrKey)                                             'CollectionにKeyを設定
            blnRecFlg = True

            'Btrive用定義とレコード用エリア初期化
            intFuncCode = rec.Open()                                        'Open

            'インデックス設定/通常DMLデータ定義4の場合、リード前にExtendedクラス作成しただけではエラー
            rec.Index = pstrIndex                                           'Sequence
            extdTmp = rec.GetExtended()
            mExtended.Add(pstrKey, extdTmp)                                       'ExtendedをCollectionに追加
            blnOpenFlg = True

            '条件の検索
            extdTmp.SearchCond = pstrWhere
            ' SearchCond, MaxRecords and SkipRecords are set before fAddField and before any read,
            ' so the GetNextExtended below runs under them.
            extdTmp.MaxRecords = pintMaxRec
            extdTmp.SkipRecords = pintSkipRec

            'フィールドのデータ設定
            Call fAddField(extdTmp, pstrTbl)                           'Fieldsにセット/取得するフィールドを設定

            ' GetFirst on the chosen index gives the extended read its starting position.
            intFuncCode = rec.Read(BtLib.Operation.GetFirst)     'Startの位置作成

            If intFuncCode <> 9 Then
                ' Only one GetNextExtended call is made and its status is not kept. The result is
                ' ResultCount, unlike fGetDataSet, which repeats the call until the status is
                ' nonzero.
                extdTmp.Read(BtLib.Operation.GetNextExtended)               'データ読み込み
                intFuncCode = extdTmp.ResultCount
            Else
                ' On status 9 the Record and Extended stay registered under pstrKey even though 0
                ' is returned, so the caller must still close the key.
                fGetData = 0

                GoTo L0
            End If
            fGetData = intFuncCode
        Catch ex
            mErrNo = 126                                             'Fatal error
            mErrMsg = ex.ToString
            mErrFile = pstrTbl
            mBtriveStatus = ex.BtrieveStatus                           'Btriveステータス

            'Recordを閉じていない場合は、クラス削除
            If blnRecFlg Then
                rec.Close()
                mRecord.Remove(pstrKey)
                rec = Nothing
            End If

            'Extend作成
            If blnOpenFlg Then
                ' The Extended entry is removed as well, so a failed call leaves pstrKey free for
                ' a retry with the same key.
                extdTmp = Nothing
                mExtended.Remove(pstrKey)
            End If

            fGetData = -1

        End Try
L0:

    End Function

    '*******************************************************************************
    '*  1.機能
    '*    fGetDataMove: シーケンシャルデータの移動
    '*
    '*
    '*
    '*  2.パラメータ说明
    '*    pstrKey  - Record key name
    '*    pMoveMode - 1:MoveFirst 2:MoveNext 3:MoveLast 4:MoveTo
    '*    pintIndex - item number if pRelativeMove is 4.
    '*
    '*
    '*
    '*******************************************************************************
    ''' <summary>シーケンシャルデータの移動処理</summary>
    ''' <param name="pstrKey">レコードキー名</param>
    ''' <param name="pMoveMode">1:MoveFirst, 2:MoveNext, 3:MoveLast, 4:MoveTo)</param>
    ''' <param name="pintIndex">pRelativeMove が 4 の場合に使用</param>
    ''' <returns>
    '''１:次データ有り
    '''０:次のデータが無い
    '''-1:Fatal error
    ''' </returns>
    ''' <remarks></remarks>
    Public Function fGetDataMove(ByVal pstrKey As String, ByVal pMoveMode As MOVE_MODE, Optional ByVal pintIndex As Integer = 1) As Integer
        Dim intFuncCode As Integer                  'Btriveモード
        Dim extdTmp As New BtLib.Extended           'Btriveのデータを扱う定義
        Dim ex As New BtLib.Exception

        ' Starts at 0, so a pMoveMode outside the four enum values runs no move and returns 0.
        fGetDataMove = 0
        Call clrErr()

        Try

            ' The Extended must already be stored under pstrKey by fOpenRecord or fGetData. A
            ' missing key raises KeyNotFoundException, which is not a BtLib.Exception and is not
            ' caught here.
            Select Case pMoveMode
                Case MOVE_MODE.MoveFirst
                    intFuncCode = mExtended.Item(pstrKey).MoveFirst
                Case MOVE_MODE.MoveNext
                    intFuncCode = mExtended.Item(pstrKey).MoveNext
                Case MOVE_MODE.MoveLast
                    intFuncCode = mExtended.Item(pstrKey).MoveLast
                Case MOVE_MODE.MoveTo
                    intFuncCode = mExtended.Item(pstrKey).MoveTo(pintIndex)
            End Select

            ' The move result is held as an Integer and compared with Boolean values, which VB
            ' converts to -1 for True and 0 for False. A result of -1 maps to 1, 0 maps to 0, and
            ' any other value maps to -1.
            If intFuncCode = True Then
                intFuncCode = 1
            ElseIf intFuncCode = False Then
                intFuncCode = 0
            Else
                intFuncCode = -1
            End If

            fGetDataMove = intFuncCode

        Catch ex
            ' Only ErrNo and ErrMsg are set here; ErrFile and BtriveStatus keep their earlier
            ' values.
            fGetDataMove = -1
            mErrNo = 126                                             'Fatal error
            mErrMsg = ex.ToString

        End Try

    End Function

    '*******************************************************************************
    '*  1.機能
    '*    fInsRecord: レコードの追加
    '*
    '*
    '*
    '*  2.パラメータ说明
    '*    pcol - 追加する項目
    '*    pdata - 追加する情報
    '*    pstrTbl - 処理対象テーブル
    '*
    '*
    '*
    '*******************************************************************************
    ''' <summary>データ挿入処理</summary>
    ''' <param name="pstrTbl">テーブル名</param>
    ''' <returns>実行結果</returns>
    ''' <remarks></remarks>
    Public Function fInsRecord(ByVal pstrTbl As String) As Integer
        Dim intFuncCode As Integer                  'Btriveモード
        Dim rec As New BtLib.Record                 'レコードデータ
        Dim ex As BtLib.Exception                   'Exception用
        Dim intNum As Integer
        Dim strCol() As String
        Dim strData() As String

        fInsRecord = -1
        Call clrErr()

        Try
            ' Setcolumn and SetData must be set before the call, and their comma-separated parts
            ' are paired by position. For example, "CODE,NAME" with "A01,X" fills CODE with A01
            ' and NAME with X. No value may contain a comma, and SetData needs at least as many
            ' parts as Setcolumn.
            strCol = Me.Setcolumn.Split(",")        ' 項目名
            strData = Me.SetData.Split(",")        'データ

            rec = mDDF.GetRecord(pstrTbl)           'bof.Record
            ' This Record is opened for this call only and is never added to mRecord; the success,
            ' write-failure and Catch paths each close it.
            intFuncCode = rec.Open()                'bof.Open

            'bof.Item(項目名) = データ
            For intNum = 0 To (strCol.Length - 1)
                rec.Item(strCol(intNum)) = strData(intNum)
            Next

            intFuncCode = rec.Write(BtLib.Operation.Insert)               'bof.Write

            ' Any nonzero Insert status counts as failure: the status goes to BtriveStatus and -1
            ' is returned.
            If intFuncCode Then                     '新規追加
                rec.Close()                         '追加失敗時にクッリー
                rec = Nothing
                fInsRecord = -1                     '内部データ	-1
                mBtriveStatus = intFuncCode
                mErrFile = pstrTbl
                Exit Function                       'Function終了
            End If

            rec.Close()
            rec = Nothing

            ' Reached only when Insert returned 0, so a successful insert returns 0.
            fInsRecord = intFuncCode                'Insertの戻り値返し

        Catch ex
            mErrNo = 126                            'Fatal error
            mErrMsg = ex.ToString
            mErrFile = pstrTbl
            mBtriveStatus = ex.BtrieveStatus
            rec.Close()
            rec = Nothing
            GoTo L0
        End Try
L0:

    End Function

    ''' <summary>
    ''' Performs the same insert as the one-argument overload, but names and values come from
    ''' parallel arrays instead of Setcolumn and SetData, so values may contain commas.
    ''' </summary>
    Public Function fInsRecord(ByVal pstrTbl As String, ByVal pstrCondKey() As String, ByVal pstrCondValue() As String) As Integer
        Dim intFuncCode As Integer                  'Btriveモード
        Dim rec As New BtLib.Record                 'レコードデータ
        Dim ex As BtLib.Exception                   'Exception用
        Dim inti As Integer                         'カウンタ

        fInsRecord = -1
        Call clrErr()

        Try
            rec = mDDF.GetRecord(pstrTbl)           ' rec.Open
            intFuncCode = rec.Open()


            '' Key Condition.
            For inti = 0 To (pstrCondKey.Length - 1)
                rec.Item(pstrCondKey(inti)) = pstrCondValue(inti)
            Next

            intFuncCode = rec.Write(BtLib.Operation.Insert)               'rec.Write

            If intFuncCode Then                     '新規追加
                rec.Close()                         '追加失敗時にクッリー
                rec = Nothing
                fInsRecord = -1                     '内部データ	-1
                mBtriveStatus = intFuncCode
                mErrFile = pstrTbl
                Exit Function
            End If

            rec.Close()
            rec = Nothing

            fInsRecord = intFuncCode

        Catch ex
            mErrNo = 126                            'Fatal error
            mErrMsg = ex.ToString
            mErrFile = pstrTbl
            mBtriveStatus = ex.BtrieveStatus
            rec.Close()
            rec = Nothing
            GoTo L0
        End Try
L0:
    End Function

    '*******************************************************************************
    '*  1.機能
    '*    fUpdRecords: レコードの更新
    '*
    '*
    '*
    '*  2.パラメータ说明
    '*    pstrTbl - 処理対象テーブル
    '*    pstrIndex - Index名
    '*    UpdKeyClmn -対象データキーの項目
    '*    UpdKeyData -対象データキーの情報
    '*    UpdSetClmn -設定する項目
    '*    UpdSetData -設定する情報
    '*
    '*******************************************************************************
    Public Function fUpdRecords(ByVal pstrTbl As String, ByVal pstrIndex As String, ByVal UpdKeyClmn() As String, _
       ByVal UpdKeyData() As String) As Integer
        Dim intFuncCode As Integer
        Dim rec As New BtLib.Record
        Dim inti As Integer = 0
        Dim intRtc As Integer = 0
        Dim strCol() As String
        Dim strData() As String
        ' Returns 0 after a successful update, -2 when Update returns status 80, 84 or 85, and -1
        ' for any other nonzero Update status or a BtLib.Exception.
        fUpdRecords = -1
        Call clrErr()

        Try
            ' The new values come from Setcolumn and SetData, split and paired by position as in
            ' fInsRecord, while the key fields come from the UpdKeyClmn and UpdKeyData arrays.
            strCol = Me.Setcolumn.Split(",")
            strData = Me.SetData.Split(",")

            rec = mDDF.GetRecord(pstrTbl)                          'rec.Open
            intFuncCode = rec.Open()                               'rec.Open

            rec.Index = pstrIndex
            'Key Condition.
            For inti = 0 To (UpdKeyClmn.Length - 1)
                ' The key fields are filled before GetEqual on pstrIndex positions the Record on
                ' the row to change; e.g. UpdKeyClmn {"CODE"} with UpdKeyData {"A01"} finds the
                ' row whose CODE is A01.
                rec.Item(UpdKeyClmn(inti)) = UpdKeyData(inti)
            Next

            intRtc = rec.Read(BtLib.Operation.GetEqual)
            ' When GetEqual returns 9 or 4 nothing is written, and the status from rec.Open is returned
            ' instead. A missing record therefore gives no failure code by itself.
            If intRtc <> 9 AndAlso intRtc <> 4 Then          ' Is record found?
                For inti = 0 To (strCol.Length - 1)
                    rec.Item(strCol(inti)) = strData(inti)
                Next
                intFuncCode = rec.Write(BtLib.Operation.Update)                          'Update
                ' BtriveStatus gets the raw Update status before it is mapped, so callers can
                ' still see which of 80, 84 or 85 produced -2.
                mBtriveStatus = intFuncCode
                If intFuncCode = 80 Or intFuncCode = 84 Or intFuncCode = 85 Then
                    intFuncCode = -2
                    mErrFile = pstrTbl
                ElseIf intFuncCode Then                           'Nonzero return.
                    intFuncCode = -1
                    mErrFile = pstrTbl
                End If
            End If

            rec.Close()
            rec = Nothing

            fUpdRecords = intFuncCode
        Catch ex As BtLib.Exception
            mErrNo = 126                           'Fatal error
            mErrMsg = ex.ToString
            mErrFile = pstrTbl
            mBtriveStatus = ex.BtrieveStatus
            rec.Close()
            rec = Nothing
            GoTo L0
        End Try
L0:
    End Function

    ''' <summary>
    ''' Follows the same flow as the four-argument overload, except that the new values come from
    ''' the UpdSetClmn and UpdSetData arrays, paired by position, instead of from Setcolumn and
    ''' SetData.
    ''' </summary>
    Public Function fUpdRecords(ByVal pstrTbl As String, ByVal pstrIndex As String, ByVal UpdKeyClmn() As String, _
       ByVal UpdKeyData() As String, ByVal UpdSetClmn() As String, ByVal UpdSetData() As String) As Integer
        Dim intFuncCode As Integer
        Dim rec As New BtLib.Record
        Dim inti As Integer = 0
        Dim intRtc As Integer = 0
        fUpdRecords = -1
        Call clrErr()

        Try
            rec = mDDF.GetRecord(pstrTbl)                          'rec.Open
            intFuncCode = rec.Open()                               'rec.Open

            rec.Index = pstrIndex
            'Key Condition.
            For inti = 0 To (UpdKeyClmn.Length - 1)
                rec.Item(UpdKeyClmn(inti)) = UpdKeyData(inti)
            Next

            intRtc = rec.Read(BtLib.Operation.GetEqual)
            ' When GetEqual returns 9 or 4 nothing is written, and the rec.Open status is returned.
            If intRtc <> 9 AndAlso intRtc <> 4 Then          ' Is record found?
                For inti = 0 To (UpdSetClmn.Length - 1)
                    rec.Item(UpdSetClmn(inti)) = UpdSetData(inti)
                Next
                intFuncCode = rec.Write(BtLib.Operation.Update)                          'Update
                mBtriveStatus = intFuncCode
                If intFuncCode = 80 Or intFuncCode = 84 Or intFuncCode = 85 Then
                    intFuncCode = -2
                    mErrFile = pstrTbl
                ElseIf intFuncCode Then                           'Nonzero return.
                    intFuncCode = -1
                    mErrFile = pstrTbl
                End If
            End If

            rec.Close()
            rec = Nothing

            fUpdRecords = intFuncCode
        Catch ex As BtLib.Exception
            mErrNo = 126                           'Fatal error
            mErrMsg = ex.ToString
            mErrFile = pstrTbl
            mBtriveStatus = ex.BtrieveStatus
            rec.Close()
            rec = Nothing
            GoTo L0
        End Try
L0:
    End Function

    ''' <summary>
    ''' Wraps the single key field and its value into one-element arrays and delegates to the
    ''' four-argument overload, so Setcolumn and SetData must already hold the values to write.
    ''' </summary>
    Public Function fUpdRecords(ByVal pstrTbl As String, ByVal pstrIndex As String, ByVal UpdKeyClmn As String, _
                                ByVal UpdKeyData As String) As Integer

        Dim strValue As String
        Dim strKeyValue As String

        Dim strCol() As String
        '' 項目名カラム
        Dim strData() As String
        'データ

        strValue = UpdKeyClmn

        strKeyValue = UpdKeyData

        ReDim strCol(0)
        ReDim strData(0)

        strCol(0) = strValue

        strData(0) = strKeyValue


        fUpdRecords = fUpdRecords(pstrTbl, pstrIndex, strCol, strData)

    End Function

    ''' <summary>
    ''' Deletes the row found by GetEqual on the given key fields, returning 0 when the final status
    ''' is 0 and -1 for any nonzero status or a BtLib.Exception.
    ''' </summary>
    Public Function fDleRecords(ByVal pstrTbl As String, ByVal pstrIndex As String, ByVal UpdKeyClmn() As String, _
       ByVal UpdKeyData() As String) As Integer

        Dim intFuncCode As Integer                  'Btriveモード
        Dim rec As New BtLib.Record                 'レコードデータ
        Dim inti As Integer = 0
        Dim intRtc As Integer = 0
        fDleRecords = -1
        Call clrErr()

        Try
            rec = mDDF.GetRecord(pstrTbl)           ' rec.Open
            intFuncCode = rec.Open()

            rec.Index = pstrIndex
            '' Key Condition.
            For inti = 0 To (UpdKeyClmn.Length - 1)
                rec.Item(UpdKeyClmn(inti)) = UpdKeyData(inti)
            Next

            intRtc = rec.Read(BtLib.Operation.GetEqual)
            If intRtc <> 9 AndAlso intRtc <> 4 Then                    ' Is record found?
                intFuncCode = rec.Delete()                                   'delete
            End If

            ' When GetEqual returns 4 or 9 no delete runs, so the status checked here is the one
            ' from Open; a missing row with a successful Open therefore returns 0, just as a
            ' deleted row does.
            mBtriveStatus = intFuncCode                           'Btriveのレタンコード
            If intFuncCode Then                                   'Nonzero return.
                intFuncCode = -1
                ' Unlike the other methods, a status failure here also sets ErrNo, to -1 rather
                ' than 126, while BtriveStatus keeps the raw status.
                mErrNo = intFuncCode
                mErrFile = pstrTbl
            End If

            rec.Close()
            rec = Nothing

            fDleRecords = intFuncCode

        Catch ex As BtLib.Exception
            mErrNo = 126                                          'Fatal error
            mErrMsg = ex.ToString
            mErrFile = pstrTbl
            mBtriveStatus = ex.BtrieveStatus
            rec.Close()
            rec = Nothing
            GoTo L0
        End Try
L0:
    End Function

    '*******************************************************************************
    '*  1.機能
    '*    fCloseRecord: 既に設定しているrecordの閉じる
    '*    KDPAシステムを終了の時に実行
    '*
    '*
    '*
    '*  2.パラメータ说明
    '*    pstrKey - Xmlの一つ項目
    '*
    '*******************************************************************************
    Public Function fCloseRecord(ByVal pstrKey As String) As Boolean
        ' The result is never set to True, so callers must check ErrNo to detect a failed close.
        fCloseRecord = False                        'クッりー結果
        Call clrErr()                               'Clear errNo and errMsg

        Try
            ' Goes through the default Records property, so an unknown key raises from
            ' Collection.Item; that exception is not a BtLib.Exception and leaves this method
            ' uncaught.
            Me(pstrKey).Close()                    '指定collectionを閉じる
            ' Both entries are removed under the same key; if Close throws, neither is removed and
            ' the key stays registered.
            mExtended.Remove(pstrKey)               '追加
            mRecord.Remove(pstrKey)


        Catch ex As BtLib.Exception

            mErrNo = 126 'Fatal error
            mErrMsg = ex.ToString
            GoTo L0
        End Try
L0:
    End Function

    '*******************************************************************************
    '*  1.機能
    '*    fCloseRecordAll: 既に設定しているRecordをすべて閉じる
    '*    KDPAシステムを終了の時に実行
    '*
    '*
    '*
    '*  2.パラメータ说明
    '*    pstrKey - Xmlの一つ項目
    '*
    '*******************************************************************************
    Public Function fCloseRecordAll(Optional ByVal pstrKey As String = "") As Boolean
        Dim intcnt As Integer = 0                   'counter
        Dim strDelKey As String = ""

        fCloseRecordAll = False                     'クッりー結果
        Call clrErr()                               'Clear errNo and errMsg

        Try
            If mExtended.Count >= 1 Then
                ' The Extended readers are dropped without any close call of their own; only the
                ' Records are closed below.
                mExtended.Clear()                   'キーを削除
            End If


            If mRecord.Count >= 1 Then              'キー数取得
                ' Collection indexes start at 1, so walking from Count down to 1 removes the last
                ' item each time without shifting the items still to visit; e.g. with three
                ' records it closes 3, then 2, then 1.
                intcnt = mRecord.Count
                Do While intcnt >= 1
                    ' If a Close raises a BtLib.Exception the loop stops, leaving the
                    ' lower-numbered Records in the collection while the Extended dictionary is
                    ' already empty.
                    CType(mRecord(intcnt), BtLib.Record).Close()
                    mRecord.Remove(intcnt)          'キーを削除
                    intcnt = intcnt - 1
                Loop
            End If


        Catch ex As BtLib.Exception

            mErrNo = 126 'Fatal error
            mErrMsg = ex.ToString
            GoTo L0
        End Try
L0:
    End Function

    ''' <summary>
    ''' Reads the rows matching pstrWhere on pstrIndex into pds with repeated extended reads, then
    ''' closes the Record; the Record is never registered under a key.
    ''' </summary>
    Public Function fGetDataSet(ByVal pstrTbl As String, ByVal pstrIndex As String, ByVal pstrWhere As String, _
                                ByVal pintMaxRec As Integer, ByRef pds As DataSet) As Integer
        Dim intFuncCode As Integer                  'Btriveモード
        Dim rec As New BtLib.Record                 'レコードデータ
        Dim extd As New BtLib.Extended
        Dim ptrbuf As IntPtr

        fGetDataSet = -1
        Call clrErr()

        Try
            '#   Open database and table files.
            rec = mDDF.GetRecord(pstrTbl)
            intFuncCode = rec.Open

            '#   Define an index to read sequentially.
            rec.Index = pstrIndex


            '#   Add filds to the record structure explicitly hereafter.
            extd = rec.GetExtended

            '#   Define the condition to read the data.
            extd.SearchCond = pstrWhere
            ' Unlike fGetData, no SkipRecords is set here.
            extd.MaxRecords = pintMaxRec


            '#　　フィールドの追加
            Call fAddField(extd, pstrTbl)                           'Fieldsにセット/取得するフィールドを設定


            intFuncCode = rec.Read(BtLib.Operation.GetFirst)     'Startの位置作成


            ' On status 9 the record is closed and the return value stays -1. An empty result here
            ' therefore reads as -1, while fGetData returns 0 in the same case.
            If intFuncCode <> 9 Then                                'Error check.

                ' GetNextExtended is repeated until it returns a nonzero status. The count returned
                ' is ResultCount as it stands after the last call.
                Do
                    intFuncCode = extd.Read(BtLib.Operation.GetNextExtended) 'Read a record.

                    ' Fill runs only for a batch that returned rows. For example, if the first
                    ' read returns 100 rows with status 0 and the second returns 40 with a nonzero
                    ' status, Fill runs twice, the loop ends, and 40 is returned rather than 140.
                    If extd.ResultCount > 0 Then                      'Successful.
                        extd.Fill(pds)
                    End If
                Loop While intFuncCode = 0

                ' Both branches return ResultCount itself, so a last batch of 0 rows returns 0
                ' even when earlier batches filled pds.
                If extd.ResultCount = 0 Then
                    intFuncCode = 0
                Else
                    intFuncCode = extd.ResultCount
                End If

            Else

                rec.Close()
                rec = Nothing
                GoTo L0
            End If

            rec.Close()
            rec = Nothing

            fGetDataSet = intFuncCode

        Catch ex As BtLib.Exception
            mErrNo = 126                                             'Fatal error
            mErrMsg = ex.ToString
            mErrFile = pstrTbl
            mBtriveStatus = ex.BtrieveStatus
            If rec.IsOpen Then rec.Close()
            GoTo L0

        End Try
L0:
    End Function

    ''' <summary>
    ''' Writes the Added rows (pstrFlg 0) or the Modified rows (any other value) of the pds table
    ''' named pstrTbl into the Btrieve table inside one transaction.
    ''' </summary>
    Public Function fSetDataSet(ByVal pstrTbl As String, ByVal pstrIndex As String,
                             ByRef pds As DataSet, ByVal pstrFlg As Integer, Optional ByVal pstrKeyCnt As Integer = 1) As Integer
        Dim ds As DataSet
        Dim ex As BtLib.Exception
        Dim intCntRow As Integer
        Dim intCntCol As Integer
        Dim intFuncCode As Short
        Dim inti As Integer
        Dim dsTmp As DataSet
        Dim rec As New BtLib.Record                 'レコードデータ
        Dim intKeyCol As Integer

        Dim table As DataTable
        Dim blnTran As Boolean = False

        ds = pds
        fSetDataSet = -1

        Call clrErr()

        Try
            If pstrFlg = 0 Then                                   'Insert(新規データ対象)
                dsTmp = ds.GetChanges(DataRowState.Added)

                ' GetChanges returns Nothing when no row has the requested state, so the function
                ' returns 0 without opening the table.
                If IsNothing(dsTmp) Then
                    fSetDataSet = 0
                    Exit Function
                End If
            Else               'Update(更新データ対象)
                dsTmp = ds.GetChanges(DataRowState.Modified)           '２．２	更新対象データ取得

                If IsNothing(dsTmp) Then
                    fSetDataSet = 0
                    Exit Function
                End If
            End If

            rec = mDDF.GetRecord(pstrTbl)                          'rec.Open
            inti = rec.Open()                                      'rec.Open

            rec.Index = pstrIndex

            ' -------------1.BOF-----------------

            BtLib.Transaction.Begin()
            blnTran = True

            ' The DataTable in pds must carry the name pstrTbl, and its column names must match
            ' the Btrieve field names, since each cell is assigned to the field named by its
            ' column.
            table = dsTmp.Tables(pstrTbl)
            If pstrFlg = 0 Then                                  'Insert(新規データ対象)
                For intCntRow = 0 To table.Rows.Count - 1

                    'Add key field.
                    rec.Item(table.Columns(0).ColumnName.ToString()) = table.Rows(intCntRow)(0).ToString
                    intFuncCode = rec.Read(BtLib.Operation.GetEqual)    ' rec.Read.

                    For intCntCol = 0 To table.Columns.Count - 1
                        ' Each cell is written as its ToString text, so a DBNull cell becomes an
                        ' empty string.
                        rec.Item(table.Columns(intCntCol).ColumnName.ToString()) = table.Rows(intCntRow)(intCntCol).ToString
                    Next
                    intFuncCode = rec.Write(BtLib.Operation.Insert)                        ' bof.Write 新規追加(Insert
                    ' The first nonzero Write ends the loop and leaves intFuncCode nonzero, so the
                    ' transaction below is aborted.
                    If intFuncCode <> 0 Then Exit For

                Next intCntRow
            Else                                                    '更新データ対象
                For intCntRow = 0 To table.Rows.Count - 1

                    'Add key field.
                    For intKeyCol = 0 To pstrKeyCnt - 1
                        rec.Item(table.Columns(intKeyCol).ColumnName.ToString()) = table.Rows(intCntRow)(intKeyCol).ToString
                    Next
                    intFuncCode = rec.Read(BtLib.Operation.GetEqual)    ' rec.Read.

                    For intCntCol = 0 To table.Columns.Count - 1
                        rec.Item(table.Columns(intCntCol).ColumnName.ToString()) = table.Rows(intCntRow)(intCntCol).ToString

                    Next
                    intFuncCode = rec.Write(BtLib.Operation.Update)                        ' bof.Write 更新
                    If intFuncCode <> 0 Then Exit For

                Next intCntRow

            End If

            ' All row writes fall between Transaction.Begin and Transaction.End. A nonzero Write
            ' status aborts the transaction and returns -1 with the status in BtriveStatus.
            ' Otherwise the return value is 0 whenever no BtLib.Exception is raised, and per-row
            ' Read statuses do not change it.
            If intFuncCode <> 0 Then
                BtLib.Transaction.Abort()
                blnTran = False
                rec.Close()
                rec = Nothing
                mBtriveStatus = intFuncCode
                mErrFile = pstrTbl
                Exit Function
            End If
            BtLib.Transaction.End()
            blnTran = False

            ' The DataSet's row states are not changed here, so calling again with the same pds
            ' submits the same rows again.
            rec.Close()
            rec = Nothing

            fSetDataSet = 0

        Catch ex

            mErrNo = 126                                             'Fatal error
            mErrMsg = ex.ToString
            mErrFile = pstrTbl
            mBtriveStatus = ex.BtrieveStatus
            ' blnTran is True only between Begin and End or Abort, so the Catch aborts only a
            ' transaction this call started.
            If blnTran Then BtLib.Transaction.Abort()
            If rec.IsOpen Then rec.Close()

        End Try
L0:
    End Function
    '*******************************************************************************
    '*  1.機能
    '*    test
    '*
    '*
    '*
    '*  2.パラメータ说明
    '*
    '*
    '*
    '*******************************************************************************
    Public Sub testStop()
        Dim intFuncCode As Integer = 0              'Btriveモード
        Dim ptrbuf As IntPtr                        '実引数用
        Const Datalen As Integer = 335
        Const Keylen As Integer = 128
        Dim keypos As Short
        Dim status As Short
        Dim KeyBuffer(Keylen) As Byte
        Dim DataBuffer(Datalen - 1) As Byte
        Dim PosBlock(128) As Byte

        ' Issues a raw Stop operation through BtLib.Native.BtrCall with locally sized key, data
        ' and position buffers. The returned status is stored in status but not examined, and no
        ' Record or Ddf of this instance takes part.
        status = BtLib.Native.BtrCall(BtLib.Operation.[Stop], KeyBuffer, DataBuffer, keypos, PosBlock, 0, 0)

    End Sub

End Class
