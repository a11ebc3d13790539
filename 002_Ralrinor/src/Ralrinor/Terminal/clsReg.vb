' Reads and writes key values in INI-style files. Writing and the older reader call the Windows CE
' profile-string API in coredll.dll, while fGetIniValue scans the file line by line itself. The
' class keeps no state, so each call works only from the file path, section and key it is given.
Imports System
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices

Namespace Ralrinor.Terminal
Public Class clsReg
    Inherits System.ComponentModel.Component


    ' iniファイルを読むためのAPI 
    Private Declare Auto Function GetPrivateProfileString Lib "coredll.dll" _
            (ByVal lpApplicationName As String, _
             ByVal lpKeyName As String, _
             ByVal lpDefault As String, _
             ByVal lpReturnedString As StringBuilder, _
             ByVal nSize As UInt32, _
             ByVal lpFileName As String) As UInt32

    Private Declare Auto Function WritePrivateProfileString Lib "coredll.dll" _
        (ByVal lpApplicationName As String, _
         ByVal lpKeyName As String, _
         ByVal lpString As String, ByVal lpFilename As String) As UInt32


    'INIファイル読み込み
    Public Function fGetIniValueOLD(ByVal pProFile As String, ByVal pSection As String, ByVal pKey As String) As String
        ' The API truncates values longer than this buffer.
        Dim objSB As New StringBuilder(256)
        Dim Ret As UInt32

        Ret = GetPrivateProfileString(pSection, pKey, "", objSB, Convert.ToUInt32(objSB.Capacity), pProFile)

        ' The default "" is copied when the section or key is absent, so an empty buffer covers
        ' both a missing key and an empty value.
        If objSB.Length = 0 Then   'KEYが無い場合
            Return ""
        Else
            Return objSB.ToString   'キーを返す
        End If

    End Function


    'INIファイル読み込み
    Public Function fGetIniValue(ByVal pProFile As String, ByVal pSection As String, ByVal pKey As String) As String
        Dim objSR As StreamReader
        Dim s As String
        Dim st As String()
        Dim idx As Integer
        Dim flg As Boolean

        objSR = New StreamReader(pProFile)
        Dim strSectionTest As String = pSection
        ' Stays "" so a file without the section or key yields an empty string.
        Dim new_fGetIniValue As String = ""
        idx = 0
        flg = False
        Try
            '行終端に達していなかったらtrue
            Do
                s = objSR.ReadLine
                ' VB treats Nothing as equal to String.Empty, so blank lines and the Nothing
                ' returned at end of file both skip the body.
                If s <> String.Empty Then
                    ' Each section header line sets or clears the flag, depending on whether it
                    ' names the requested section.
                    If s.Trim().StartsWith("[") Then
                        ' With pSection "Port", both "[Port]" and a bare "Port" turn the flag on,
                        ' and any other header turns it off.
                        flg = (s.Trim() = "[" & pSection & "]") OrElse (s.Trim() = pSection)
                    End If

                    ' The line is split at the first "=" only, so a value may itself contain "=".
                    st = s.Split(New Char() {"="c}, 2)
                    If st.Length = 2 Then
                        ' The key must match exactly, with no trimming, so "Baud =9600" does not
                        ' match "Baud". The first match inside the section wins.
                        If st(0) = pKey And flg Then
                            fGetIniValue = st(1)
                            objSR.Close()
                            Exit Function
                        End If
                    End If
                End If
            Loop While Not s Is Nothing
            objSR.Close()
            fGetIniValue = new_fGetIniValue
        Catch ex As Exception
            ' A read error inside the loop gives "", the same result as a missing key.
            fGetIniValue = ""
        End Try

    End Function
    'INIファイル書き込み
    Public Function fPutIniValue(ByVal pProFile As String, ByVal pSection As String, ByVal pKey As String, ByVal pBuf As String) As Boolean
        Dim Ret As UInt32
        Ret = WritePrivateProfileString(pSection, pKey, pBuf, pProFile) '対象ファイルにレコードを書上げ
        ' The API returns zero on failure, so any nonzero result maps to True.
        Return (Ret <> 0)
    End Function


End Class
End Namespace
