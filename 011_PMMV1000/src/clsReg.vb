Option Strict Off
Option Explicit On 
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices

Public Class clsReg

    Inherits System.ComponentModel.Component

    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileString" (<MarshalAs(UnmanagedType.LPTStr)> ByVal lpApplicationName As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpDefault As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpReturnedString As StringBuilder, ByVal nSize As UInteger, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpFileName As String) As UInteger
    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileString" (<MarshalAs(UnmanagedType.LPTStr)> ByVal lpApplicationName As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpString As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpFileName As String) As UInteger
    ' ----------------------------------------------------------------------------
    '* Function name: fGetIniValueOLD()
    '*      Purpose : INI Value
    '*       Inputs : char * - INI 파일명
    '*                char * - Section 명
    '*                char * - Key 명
    '* ----------------------------------------------------------------------------
    Public Function fGetIniValueOLD(ByVal pProFile As String, ByVal pSection As String, ByVal pKey As String) As String
        Dim r As UInteger
        Dim lszBuf As New StringBuilder(256)
        Dim ProFile As String

        ProFile = pProFile
        ' The buffer capacity of 256 is passed as the size, so longer values come back cut
        ' short; a missing section or key yields the empty default.
        r = GetPrivateProfileString(pSection, pKey, "", lszBuf, Convert.ToUInt32(lszBuf.Capacity), ProFile)
        If lszBuf.Length = 0 Then
            Return ""
        End If

        Return lszBuf.ToString()

    End Function

    Public Function fGetIniValue(ByVal pProFile As String, ByVal pSection As String, ByVal pKey As String) As String

        Dim lstrTmp As String
        Dim lszKey As String
        Dim lintLen As Integer
        Dim lblnFlg As Boolean
        Dim pscName As String
        ' The reader opens before Try, so a missing or unreadable file throws to the caller
        ' instead of returning an empty string.
        Dim srIni As System.IO.StreamReader = New StreamReader(pProFile)
        Dim Param() As String


        pscName = pSection


        lszKey = ""
        lintLen = 0
        lblnFlg = False

        Try

            Do

                lstrTmp = srIni.ReadLine()
                ' At end of file ReadLine returns Nothing, which VB treats as equal to an
                ' empty string, so Continue Do jumps to the loop test and the loop ends there.
                If lstrTmp = String.Empty Then
                    Continue Do
                End If

                ' Each section header line sets the flag only when it names the wanted
                ' section, so keys are matched only inside that section.
                If lstrTmp.TrimStart().StartsWith("[") Then
                    lblnFlg = (lstrTmp.Trim() = "[" & pSection & "]" OrElse lstrTmp.Trim() = pSection)
                End If

                Param = lstrTmp.Split("=".ToCharArray(), 2)
                ' Lines with no '=' are skipped; the value is everything after the first '='. The
                ' key comparison is exact and case-sensitive, with no trimming of spaces.
                If Param.Length <> 2 Then
                    Continue Do
                End If
                If Param(0) = pKey And lblnFlg = True Then
                    srIni.Close()
                    Return Param(1)
                End If
            Loop While lstrTmp IsNot Nothing

            srIni.Close()
            ' Reached only when no matching key was found; lszKey is still empty here.
            Return lszKey
        Catch ex As Exception

            Return ""

        End Try


    End Function

    ' ----------------------------------------------------------------------------
    '* Function name: fPutIniValue()
    '*      Purpose : INI Value를 대입한다.
    '*       Inputs : char * - INI 파일명
    '*                char * - Section 명
    '*                char * - key 명
    '*                char * - 대입 value
    '* ----------------------------------------------------------------------------
    Public Function fPutIniValue(ByVal pProFile As String, ByVal pSection As String, ByVal pKey As String, ByVal pBuf As String) As Boolean

        Dim r As UInteger
        Dim ProFile As String

        ProFile = pProFile
        r = WritePrivateProfileString(pSection, pKey, pBuf, ProFile)

        Return (r <> 0)

    End Function
End Class
