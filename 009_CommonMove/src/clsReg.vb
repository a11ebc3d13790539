' Reads and writes values in INI files through the Win32 GetPrivateProfileString and
' WritePrivateProfileString functions imported from kernel32. Each public method takes the file
' path, section and key, and passes them straight to the matching API call. The class keeps no
' state, so calls can be made in any order.
Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' レジストリのデータを読み書きする
''' </summary>
Public Class clsReg

#Region "レジストリデータの取得"
    <DllImport("kernel32", CharSet:=CharSet.Auto, SetLastError:=True)> _
        Private Shared Function GetPrivateProfileString(ByVal lpApplicationName As String, _
         ByVal lpKeyName As String, ByVal lpDefault As String, _
         ByVal lpReturnedString As System.Text.StringBuilder, _
         ByVal nSize As UInt32, ByVal lpFileName As String) As UInt32
    End Function

    ''' <summary>
    ''' iniファイルの値を取得する
    ''' </summary>
    ''' <param name="pProFile">iniファイルのパス</param>
    ''' <param name="pSection">セクション名</param>
    ''' <param name="pKey">キー名</param>
    Public Function fGetIniValue(ByVal pProFile As String, ByVal pSection As String, ByVal pKey As String) As String
        ' A 256-character buffer caps how much of a value can be read, because its capacity is
        ' passed as nSize. The API truncates longer values to fit, leaving room for the
        ' terminating null.
        Dim sbValue As New StringBuilder(256)
        Dim NullPos As UInt32
        'iniから文字列を取得する
        NullPos = GetPrivateProfileString(pSection, pKey, "", sbValue, Convert.ToUInt32(sbValue.Capacity), pProFile)

        ' When the section or key is missing, the API copies the empty default, so the buffer
        ' stays empty and "" is returned.
        If sbValue.Length = 0 Then
            Return ""
        Else
            Return sbValue.ToString()
        End If
    End Function
#End Region

#Region "レジストリの書き込み"
    <DllImport("kernel32", CharSet:=CharSet.Auto, SetLastError:=True)> _
        Private Shared Function WritePrivateProfileString(ByVal lpApplicationName As String, _
        ByVal lpKeyName As String, ByVal lpString As String, _
        ByVal lpFileName As String) As UInt32
    End Function
    Public Function fPutIniValue(ByVal pProFile As String, ByVal pSection As String, ByVal pKey As String, ByVal pBuf As String) As Boolean
        Dim ret As UInt32
        ret = WritePrivateProfileString(pSection, pKey, pBuf, pProFile)
        ' WritePrivateProfileString returns zero on failure, so any nonzero result is reported as
        ' True.
        Return ret <> 0UI
    End Function
#End Region

End Class
