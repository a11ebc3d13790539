' Wraps a BtLib data dictionary: fOpenDB loads it from a path, and every other operation gets a
' table's record object from it by table name. fOpenRecord keeps opened records and their extended
' objects in two collections under a caller-chosen key; Records and Extended read them back, and
' fCloseRecord or fCloseRecordAll release them. The insert, update and delete methods open their
' own record, write or delete, and close it within one call. Column names and values come either
' as paired arrays or as comma-joined strings in Setcolumn and SetData, and failures are reported
' through ErrNo, ErrMsg, ErrFile and BtriveStatus.
Option Strict Off
Option Explicit On

Imports BtLib

Public Class clsDBAccess

    ''' <summary>
    ''' The dictionary that every table lookup goes through; fOpenDB replaces it.
    ''' </summary>
    Dim mDDF As New BtLib.Ddf
    ''' <summary>
    ''' Records left open by fOpenRecord, keyed by the caller's key. mExtended holds each record's
    ''' extended object under the same key, so entries are added to and removed from both
    ''' collections together.
    ''' </summary>
    Dim mRecord As New Collection
    Dim mExtended As New Collection
    Dim mErrNo As Integer
    Dim mErrMsg As String
    Dim mErrFile As String
    ''' <summary>
    ''' Last nonzero Btrieve status, taken either from an operation's result or from a caught
    ''' exception.
    ''' </summary>
    Dim mBtriveStatus As Integer

    Public ReadOnly Property ErrNo() As Integer
        Get
            Return mErrNo
        End Get
    End Property

    Public ReadOnly Property ErrMsg() As String
        Get
            Return mErrMsg
        End Get
    End Property

    Public ReadOnly Property ErrFile() As String
        Get
            Return mErrFile
        End Get
    End Property


    ''' <summary>
    ''' Returned as text, so a status of 4 reads as "4".
    ''' </summary>
    Public ReadOnly Property BtriveStatus() As String
        Get
            Return mBtriveStatus.ToString
        End Get
    End Property

    '--------------------------------------------------
    '機能　:レコードを返す
    '戻り値:counterがOCの場合、HTTITLEレコードを返す
    '       counterが数字の場合、HTJOBレコードを返す
    '備考  :
    '--------------------------------------------------
    Default Public ReadOnly Property Records(ByVal Key As String) As BtLib.Record
        Get
            ' Uses the key given to fOpenRecord; a key not in the collection makes Collection.Item
            ' throw.
            Records = mRecord.Item(Key)
        End Get
    End Property

    '--------------------------------------------------
    '機能　:エクステンデットを返す
    '戻り値:counterがOCの場合、HTTITLEエクステンデットを返す
    '       counterが数字の場合、HTJOBエクステンデットを返す
    '備考  :
    '--------------------------------------------------
    Public ReadOnly Property Extended(ByVal Key As String) As BtLib.Extended
        Get
            ' Uses the same key as Records and likewise throws for a key that fOpenRecord did not
            ' add.
            Extended = mExtended.Item(Key)
        End Get
    End Property

    ''' <summary>
    ''' Comma-joined column names and values, read only by the fInsRecord overload without arrays
    ''' and by the four-argument fUpdRecords. Both strings are split on commas and paired by
    ''' position, so a value that itself contains a comma shifts every later pair.
    ''' </summary>
    Private mSetcolumn As String
    Private mSetData As String

#Region "プロパティ"

    '-----------------------------------
    'プロパティ名  :Setcolumn
    '機能          :レコード説明 Recordのサブフィールド
    '               レコード名で使用出来る
    '引数          :
    '戻り値        :
    '備考          :
    '-----------------------------------
    Public Property Setcolumn() As String
        Set(ByVal Value As String)
            mSetcolumn = Value
        End Set
        Get
            Setcolumn = mSetcolumn
        End Get
    End Property

    '-----------------------------------
    'プロパティ名  :Setdata
    '機能          :レコード説明 Recordのサブフィールド
    '               レコード名で使用出来る
    '引数          :
    '戻り値        :
    '備考          :
    '-----------------------------------
    Public Property SetData() As String
        Set(ByVal Value As String)
            mSetData = Value
        End Set
        Get
            SetData = mSetData
        End Get
    End Property
#End Region


#Region "初期化"
    '------------------------------------------------------------
    'Class_Initialize
    '------------------------------------------------------------
    Sub New()
        Call clrErr()

    End Sub
#End Region

#Region "BTR共通関数　ここから"

    '-----------------------------------
    '機能　 :エラー情報を初期化
    '戻り値 :
    '備考   :
    '-----------------------------------
    Protected Sub clrErr()

        ' Only the number and message are cleared; ErrFile and BtriveStatus keep values from an
        ' earlier call until a new failure overwrites them.
        mErrNo = 0
        mErrMsg = ""

    End Sub

    '-----------------------------------
    '機能　　：DBのオープン
    '戻り値　：成功ならTrue
    '　　　　　失敗ならFalse　エラー情報をセット
    '引数　　：Providerパス（String)
    '備考    :対象FD無くても正常
    '-----------------------------------
    Public Function fOpenDB(ByVal pstrDBPath As String) As Boolean

        ' Stays False when a BtLib exception is caught; any other exception type passes on to the
        ' caller.
        fOpenDB = False

        Try
            Call clrErr()   'エラー情報を初期化

            ' Replaces the dictionary object; records already held in the collections were
            ' obtained from the previous one.
            mDDF = New BtLib.Ddf(pstrDBPath)
            fOpenDB = True
        Catch ex As BtLib.Exception
            ' Reads VB's Err object, which the Catch fills from ex, rather than reading ex
            ' directly.
            mErrNo = Err.Number
            mErrMsg = Err.Description
        End Try
JUMP_fOpenDB:

    End Function

    '-----------------------------------
    'fOpenRecord
    '機能:レコードをオープンする
    '戻り値:DB_STATUSを返す。
    '      エラーならDB_ERROR
    '備考:
    '-----------------------------------
    Public Function fOpenRecord(ByVal pstrTbl As String, ByVal pstrIndex As String, ByVal pstrKey As String) As clsDBStatus.DB_STATUS

        Dim mRecord2 As BtLib.Record
        Dim mIntStatus As Integer
        Dim blnOpen As Boolean = False

        ' This default is replaced only after both collections hold the new entry.
        fOpenRecord = clsDBStatus.DB_STATUS.DB_ERROR

        Call clrErr()   'エラー情報を初期化

        Try
            Dim mExtended2 As BtLib.Extended

            ' blnOpen is set only once Open returns, so if GetRecord or Open throws, nothing is
            ' closed in the Catch.
            mRecord2 = mDDF.GetRecord(pstrTbl)

            ' The status from Open is overwritten by the read, so only the read's status reaches
            ' the result.
            mIntStatus = mRecord2.Open
            blnOpen = True

            mRecord2.Index = pstrIndex
            mExtended2 = mRecord2.GetExtended
            ' Moves to the first record in the chosen index. A nonzero status, such as 9 (EOF in
            ' DB_STATUS), is recorded, but the record is still stored, so the caller must close it
            ' under the same key.
            mIntStatus = mRecord2.Read(BtLib.Operation.GetFirst)

            If mIntStatus <> 0 Then
                mBtriveStatus = mIntStatus
                mErrFile = pstrTbl
            End If

            ' If the key is already in the collection, Add throws an ArgumentException that this
            ' Catch does not handle, so keys must be unique among open records.
            mRecord.Add(mRecord2, pstrKey)
            mExtended.Add(mExtended2, pstrKey)
            ' Enum.Parse turns the numeric status into the enum: 4 becomes NOT_FOUND, and 0
            ' becomes GET_DATA. A number not declared in DB_STATUS still parses, as an unnamed
            ' value rather than DB_ERROR.
            fOpenRecord = clsDBStatus.DB_STATUS.Parse(GetType(clsDBStatus.DB_STATUS), mIntStatus)

        Catch ex As BtLib.Exception
            ' 126 is the fixed error number set by every record method's Catch; the library's own
            ' code goes into BtriveStatus.
            mErrNo = 126
            mErrMsg = ex.Message
            mErrFile = pstrTbl
            mBtriveStatus = ex.BtrieveStatus
            ' Reaching here leaves the result as DB_ERROR with nothing added to either collection,
            ' since Add comes after every BtLib call.
            If blnOpen Then mRecord2.Close()
        End Try

Jump_fOpenRecord:

    End Function

    '機能:レコードをオープンする
    '戻り値:DB_STATUSを返す。
    '      エラーならDB_ERROR
    '備考:条件付き
    '-----------------------------------
    Public Function fOpenRecord(ByVal pstrTbl As String, ByVal pstrIndex As String, ByVal pstrKey As String, ByVal pstrCondKey() As String, ByVal pstrCondValue() As String, ByVal pintMode As BtLib.Operation) As clsDBStatus.DB_STATUS

        Dim mRecord2 As BtLib.Record
        Dim mIntStatus As Integer
        Dim blnOpen As Boolean = False
        Dim I As Integer

        fOpenRecord = clsDBStatus.DB_STATUS.DB_ERROR

        Call clrErr()   'エラー情報を初期化

        Try
            mRecord2 = mDDF.GetRecord(pstrTbl)
            mIntStatus = mRecord2.Open
            blnOpen = True

            mRecord2.Index = pstrIndex
            ' Key fields are filled before the read, so pintMode (for example Operation.GetEqual)
            ' positions relative to these values. The two arrays are paired by index; a shorter
            ' value array throws IndexOutOfRangeException, which this Catch does not handle.
            For I = 0 To pstrCondKey.Length - 1
                mRecord2(pstrCondKey(I)) = pstrCondValue(I)
            Next

            Dim mExtended2 As BtLib.Extended

            mExtended2 = mRecord2.GetExtended
            mIntStatus = mRecord2.Read(pintMode)

            If mIntStatus <> 0 Then
                mBtriveStatus = mIntStatus
                mErrFile = pstrTbl
            End If

            mRecord.Add(mRecord2, pstrKey)
            mExtended.Add(mExtended2, pstrKey)
            fOpenRecord = clsDBStatus.DB_STATUS.Parse(GetType(clsDBStatus.DB_STATUS), mIntStatus)

        Catch ex As BtLib.Exception
            mErrNo = 126
            mErrMsg = ex.Message
            mErrFile = pstrTbl
            mBtriveStatus = ex.BtrieveStatus
            If blnOpen Then mRecord2.Close()
        End Try

Jump_fOpenRecord:

    End Function


    '--------------------------------------------------
    '機能：レコードのインサート
    '戻り値：DB_STATUSを返す。
    '      エラーならDB_ERROR
    '備考:
    '--------------------------------------------------
    Public Function fInsRecord(ByVal pstrTbl As String) As clsDBStatus.DB_STATUS

        ' This local mRecord hides the class collection, so the method neither reads nor changes
        ' records opened by fOpenRecord.
        Dim mRecord As BtLib.Record
        Dim mIntStatus As Integer
        Dim I As Integer
        Dim iClmn() As String
        Dim iData() As String

        fInsRecord = clsDBStatus.DB_STATUS.DB_ERROR

        Call clrErr()   'エラー情報を初期化

        Try
            ' Setcolumn and SetData must both be set first. For example, "CODE,NAME" with "01,ABC"
            ' writes CODE=01 and NAME=ABC. Extra values are ignored, and fewer values than columns
            ' throw outside this Catch.
            iClmn = Setcolumn.Split(",")
            iData = SetData.Split(",")

            mRecord = mDDF.GetRecord(pstrTbl)
            mIntStatus = mRecord.Open

            For I = 0 To iClmn.Length - 1
                mRecord(iClmn(I)) = iData(I)
            Next

            mIntStatus = mRecord.Write(Operation.Insert)

            ' A nonzero insert status returns DB_ERROR rather than the status itself; the raw
            ' value is kept only in BtriveStatus.
            If mIntStatus <> 0 Then
                mRecord.Close()
                mRecord = Nothing
                mBtriveStatus = mIntStatus
                mErrFile = pstrTbl
                Exit Function
            End If

            mRecord.Close()
            mRecord = Nothing

            ' Reached only with status 0, so the result is GET_DATA.
            fInsRecord = clsDBStatus.DB_STATUS.Parse(GetType(clsDBStatus.DB_STATUS), mIntStatus)

        Catch ex As BtLib.Exception
            mErrNo = 126
            mErrMsg = ex.Message
            mErrFile = pstrTbl
            mBtriveStatus = ex.BtrieveStatus
            mRecord.Close()
            mRecord = Nothing
        End Try

Jump_fInsRecord:

    End Function

    ''' <summary>
    ''' Does the same insert as the overload above, but columns and values come as paired arrays
    ''' instead of Setcolumn and SetData.
    ''' </summary>
    Public Function fInsRecord(ByVal pstrTbl As String, ByVal pstrCondKey() As String, ByVal pstrCondValue() As String) As clsDBStatus.DB_STATUS

        Dim mRecord As BtLib.Record
        Dim mIntStatus As Integer
        Dim I As Integer

        fInsRecord = clsDBStatus.DB_STATUS.DB_ERROR

        Call clrErr()   'エラー情報を初期化

        Try
            mRecord = mDDF.GetRecord(pstrTbl)
            mIntStatus = mRecord.Open

            For I = 0 To pstrCondKey.Length - 1
                mRecord(pstrCondKey(I)) = pstrCondValue(I)
            Next

            mIntStatus = mRecord.Write(Operation.Insert)

            If mIntStatus <> 0 Then
                mRecord.Close()
                mRecord = Nothing
                mBtriveStatus = mIntStatus
                mErrFile = pstrTbl
                Exit Function
            End If

            mRecord.Close()
            mRecord = Nothing

            fInsRecord = clsDBStatus.DB_STATUS.Parse(GetType(clsDBStatus.DB_STATUS), mIntStatus)

        Catch ex As BtLib.Exception
            mErrNo = 126
            mErrMsg = ex.Message
            mErrFile = pstrTbl
            mBtriveStatus = ex.BtrieveStatus
            mRecord.Close()
            mRecord = Nothing
        End Try

Jump_fInsRecord:

    End Function

    '--------------------------------------------------
    '機能：1つのキーから複数レコードのアップデート
    '         一括 -- 1
    '戻り値：DB_STATUSを返す。
    '      エラーならDB_ERROR
    '引数:　pstrTbl  -- [I/ ]String  テーブル名
    '　　　 pstrIndex  -- [I/ ]String  インデックス名
    '　　　 UpdKeyClmn --[I/ ]String() アップデートするレコードの条件キー名 
    '　　　 UpdKeyData --[I/ ]String() アップデートするレコードの条件キー値 
    '備考:
    '--------------------------------------------------
    Public Function fUpdRecords(ByVal pstrTbl As String, _
                                ByVal pstrIndex As String, _
                                ByVal UpdKeyClmn() As String, _
                                ByVal UpdKeyData() As String) As clsDBStatus.DB_STATUS

        Dim mRecord As BtLib.Record
        Dim mIntStatus As Integer
        Dim mIntStatusLast As Short
        Dim I, J As Integer

        Dim iClmn() As String
        Dim iData() As String

        fUpdRecords = clsDBStatus.DB_STATUS.DB_ERROR

        Call clrErr()   'エラー情報を初期化

        Try
            ' Setcolumn and SetData give the fields to change, while UpdKeyClmn and UpdKeyData
            ' only locate the record.
            iClmn = Setcolumn.Split(",")
            iData = SetData.Split(",")

            mRecord = mDDF.GetRecord(pstrTbl)
            mIntStatus = mRecord.Open

            ' GetEqual matches on this index's key, so UpdKeyClmn has to name that index's key
            ' fields.
            mRecord.Index = pstrIndex

            For I = 0 To UpdKeyClmn.Length - 1
                mRecord(UpdKeyClmn(I)) = UpdKeyData(I)
            Next

            '入力したキーを読み込む
            mIntStatusLast = mRecord.Read(Operation.GetEqual)

            ' Status 9 or 4 (not found) skips the write; the result then comes from the Open status
            ' still held in mIntStatus.
            If mIntStatusLast <> 9 AndAlso mIntStatusLast <> 4 Then

                For J = 0 To iClmn.Length - 1
                    mRecord(iClmn(J)) = iData(J)
                Next

                'レコード更新
                mIntStatus = mRecord.Write(Operation.Update)
                ' BtriveStatus keeps the raw update status, while the return value is reduced to
                ' -1 (DB_ERROR) for any nonzero status.
                mBtriveStatus = mIntStatus

                ' 80, 84 and 85 take the same path as any other nonzero status. For example,
                ' status 80 leaves BtriveStatus at 80, sets ErrFile, and returns DB_ERROR.
                If mIntStatus = 80 OrElse mIntStatus = 84 OrElse mIntStatus = 85 Then
                    mIntStatus = -1
                    mErrFile = pstrTbl
                Else
                    If mIntStatus <> 0 Then
                        mIntStatus = -1
                        mErrFile = pstrTbl
                    End If
                End If
            End If

            mRecord.Close()
            mRecord = Nothing
            ' When the read found no record, the update is skipped and a successful Open gives
            ' status 0, so the result is GET_DATA and does not tell a skipped update from a done
            ' one.
            fUpdRecords = clsDBStatus.DB_STATUS.Parse(GetType(clsDBStatus.DB_STATUS), mIntStatus)

        Catch ex As BtLib.Exception
            mErrNo = 126
            mErrMsg = ex.Message
            mErrFile = pstrTbl
            mBtriveStatus = ex.BtrieveStatus
            mRecord.Close()
            mRecord = Nothing
        End Try

Jump_fUpdRecords:

    End Function


    '--------------------------------------------------
    '機能：1つのキーから複数レコードをアップデート
    '        一対多
    '戻り値：DB_STATUSを返す。
    '      エラーならDB_ERROR
    '引数:　pstrTbl     -- [I/ ]String  テーブル名
    '　　　 pstrIndex   -- [I/ ]String  インデックス名
    '　　　 UpdKeyClmn  --[I/ ]String() アップデートするレコードの条件キー名
    '　　　 UpdKeyData  --[I/ ]String() アップデートするレコードの条件キー値   
    '　　　　UpdSetClmn --[I/ ]String() アップデートする項目キー
    '　　　 UpdSetData --[I/ ]String() アップデートする項目値   
    '備考:
    '--------------------------------------------------
    Public Function fUpdRecords(ByVal pstrTbl As String, _
                              ByVal pstrIndex As String, _
                              ByVal UpdKeyClmn() As String, _
                              ByVal UpdKeyData() As String, _
                              ByVal UpdSetClmn() As String, _
                              ByVal UpdSetData() As String) As clsDBStatus.DB_STATUS

        ' Follows the same flow as the four-argument overload, but the fields to change come from
        ' UpdSetClmn and UpdSetData instead of Setcolumn and SetData.
        Dim mRecord As BtLib.Record
        Dim mIntStatus As Integer
        Dim mIntStatusLast As Short
        Dim I, J As Integer

        fUpdRecords = clsDBStatus.DB_STATUS.DB_ERROR

        Call clrErr()   'エラー情報を初期化

        Try
            mRecord = mDDF.GetRecord(pstrTbl)
            mIntStatus = mRecord.Open

            mRecord.Index = pstrIndex

            For I = 0 To UpdKeyClmn.Length - 1
                mRecord(UpdKeyClmn(I)) = UpdKeyData(I)
            Next

            '入力したキーを読み込む
            mIntStatusLast = mRecord.Read(Operation.GetEqual)

            ' As in the other overload, a read status of 9 or 4 skips the write, and the result
            ' then comes from the Open status.
            If mIntStatusLast <> 9 AndAlso mIntStatusLast <> 4 Then

                For J = 0 To UpdSetClmn.Length - 1
                    mRecord(UpdSetClmn(J)) = UpdSetData(J)
                Next

                'レコード更新
                mIntStatus = mRecord.Write(Operation.Update)
                mBtriveStatus = mIntStatus

                If mIntStatus = 80 OrElse mIntStatus = 84 OrElse mIntStatus = 85 Then
                    mIntStatus = -1
                    mErrFile = pstrTbl
                Else
                    If mIntStatus <> 0 Then
                        mIntStatus = -1
                        mErrFile = pstrTbl
                    End If
                End If
            End If

            mRecord.Close()
            mRecord = Nothing
            fUpdRecords = clsDBStatus.DB_STATUS.Parse(GetType(clsDBStatus.DB_STATUS), mIntStatus)

        Catch ex As BtLib.Exception
            mErrNo = 126
            mErrMsg = ex.Message
            mErrFile = pstrTbl
            mBtriveStatus = ex.BtrieveStatus
            mRecord.Close()
            mRecord = Nothing
        End Try

Jump_fUpdRecords:

    End Function

    '--------------------------------------------------
    '機能：１レコードアップデート
    ''        一対一
    '戻り値：DB_STATUSを返す。
    '      エラーならDB_ERROR
    '引数:　pstrTbl     -- [I/ ]String  テーブル名
    '　　　 pstrIndex   -- [I/ ]String  インデックス名
    '　　　 UpdKeyClmn  --[I/ ]String  アップデートするレコードの条件キー名
    '　　　 UpdKeyData  --[I/ ]String  アップデートするレコードの条件キー値   
    '備考:
    '--------------------------------------------------
    Public Function fUpdRecords(ByVal pstrTbl As String, _
                              ByVal pstrIndex As String, _
                              ByVal UpdKeyClmn As String, _
                              ByVal UpdKeyData As String) As clsDBStatus.DB_STATUS

        ' Wraps the single key column and value in one-element arrays and passes them to the
        ' four-argument overload, so the fields to change still come from Setcolumn and SetData.
        Dim mIntStatusCon(0) As String
        Dim mIntStatusCon2(0) As String

        mIntStatusCon(0) = UpdKeyClmn
        mIntStatusCon2(0) = UpdKeyData

        Return fUpdRecords(pstrTbl, pstrIndex, mIntStatusCon, mIntStatusCon2)

    End Function

    '--------------------------------------------------
    '機能:レコードをデリート
    '戻り値:DB_STATUSを返す。
    '     エラーならDB_ERROR
    '引数:　pstrTbl     -- [I/ ]String  テーブル名
    '　　　 pstrIndex   -- [I/ ]String  インデックス名
    '　　　 UpdKeyClmn  --[I/ ]String()  デリートするレコードの条件キー名 
    '　　　 UpdKeyData  --[I/ ]String()  デリートするレコードの条件キー値
    '備考:同じテーブルで違うインデックスを開いてある場合に有効
    '--------------------------------------------------
    Public Function fDleRecords(ByVal pstrTbl As String, _
                               ByVal pstrIndex As String, _
                               ByVal UpdKeyClmn() As String, _
                               ByVal UpdKeyData() As String) As clsDBStatus.DB_STATUS

        ' This local record is a separate handle on the table, independent of any entry in the
        ' class collections.
        Dim mRecord As BtLib.Record
        Dim mIntStatus As Integer
        Dim mIntStatusLast As Short
        Dim I As Integer

        fDleRecords = clsDBStatus.DB_STATUS.DB_ERROR

        Call clrErr()   'エラー情報を初期化

        Try
            mRecord = mDDF.GetRecord(pstrTbl)
            mIntStatus = mRecord.Open

            mRecord.Index = pstrIndex

            For I = 0 To UpdKeyClmn.Length - 1
                mRecord(UpdKeyClmn(I)) = UpdKeyData(I)
            Next

            '入力したキーを読み込む
            mIntStatusLast = mRecord.Read(Operation.GetEqual)

            'レコードを削除する
            If mIntStatusLast <> 9 AndAlso mIntStatusLast <> 4 Then mIntStatus = mRecord.Delete
            ' If the read returned 9 or 4, mIntStatus still holds the Open status and nothing is
            ' deleted.
            mBtriveStatus = mIntStatus

            ' Unlike the update methods, a failed delete also puts the raw status into ErrNo. For
            ' example, delete status 80 gives ErrNo 80, BtriveStatus 80 and DB_ERROR.
            If mIntStatus <> 0 Then
                mErrNo = mIntStatus
                mIntStatus = -1
                mErrFile = pstrTbl
            End If

            mRecord.Close()
            mRecord = Nothing
            ' A successful delete reaches here with status 0 and returns GET_DATA.
            fDleRecords = clsDBStatus.DB_STATUS.Parse(GetType(clsDBStatus.DB_STATUS), mIntStatus)

        Catch ex As BtLib.Exception
            mErrNo = 126
            mErrMsg = ex.Message
            mErrFile = pstrTbl
            mBtriveStatus = ex.BtrieveStatus
            mRecord.Close()
            mRecord = Nothing
        End Try

Jump_fDleRecords:

    End Function

    '-----------------------------------
    '機能：HTJOBレコードをクローズ
    '　　　レコードインデックス保持をエクステンデット→レコードに変更
    '　　　エラーでもRemove
    '戻り値：成功ならTrue　失敗ならエラー情報をセットしてFalse
    '引数:　pstrKey － [I/ ]String  レコードコレクションキー（IDC）
    '備考：
    '-----------------------------------
    Public Function fCloseRecord(ByVal pstrKey As String) As Boolean

        fCloseRecord = False

        Call clrErr()   'エラー情報をクリア

        Try
            'HTJOBのクローズ
            Records(pstrKey).Close()
            ' Both collections lose the key only after Close succeeds; a BtLib failure on Close
            ' keeps the entry and returns False.
            mExtended.Remove(pstrKey)
            mRecord.Remove(pstrKey)

            fCloseRecord = True

        Catch ex As BtLib.Exception
            mErrNo = 126
            mErrMsg = ex.Message
        End Try

    End Function

    '-----------------------------------
    '機能：コレクションクリア
    '戻り値：成功ならTrue　失敗ならエラー情報をセットしてFalse
    '備考：VBAソース
    '-----------------------------------
    Public Function fCloseRecordAll(Optional ByVal pstrKey As String = "") As Boolean

        Dim mIntCount As Integer
        Dim Ua As String

        fCloseRecordAll = False

        Call clrErr()   'エラー情報をクリア

        Try
            '全データのクローズ処理
            If mExtended.Count >= 1 Then
                ' Removes by position from the end so the remaining positions stay valid; VB
                ' Collection positions start at 1.
                For mIntCount = mExtended.Count To 1 Step -1
                    mExtended.Remove(mIntCount)
                Next
            End If

            If mRecord.Count >= 1 Then
                For mIntCount = mRecord.Count To 1 Step -1
                    ' Extended objects are removed without any close call, and each record is
                    ' closed before it is removed. If a Close throws, the loop stops and returns
                    ' False, leaving the remaining records open and still in the collection.
                    CType(mRecord(mIntCount), BtLib.Record).Close()
                    mRecord.Remove(mIntCount)
                Next
            End If

            fCloseRecordAll = True

        Catch ex As BtLib.Exception
            mErrNo = 126
            mErrMsg = ex.Message
        End Try

    End Function

#End Region

End Class
