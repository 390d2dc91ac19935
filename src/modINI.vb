' Wraps the kernel32 profile-string functions to write and read key values in INI files, and
' SelriLin loads its settings through ReadIni.
Imports System.Runtime.InteropServices
Module modINI

    Private Declare Unicode Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringW" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    Private Declare Unicode Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringW" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer


    Public Sub writeIni(ByVal iniFileName As String, ByVal Section As String, ByVal ParamName As String, ByVal ParamVal As String)
        WritePrivateProfileString(Section, ParamName, ParamVal, iniFileName)

    End Sub


    Function ReadIni(ByVal IniFileName As String, _
                    ByVal Section As String, _
                    ByVal ParamName As String, _
                    ByVal ParamDefault As String) As String

        Dim ret As Integer
        Dim Buffer As String

        ' The API writes the value into this 1024-character buffer and returns the number of
        ' characters copied, not counting the terminating null, so longer values are cut off.
        Buffer = Space(1024)
        ret = GetPrivateProfileString(Section, ParamName, _
          ParamDefault, Buffer, Len(Buffer), IniFileName)

        ' Keeps only the copied characters. For example, "TRUE" gives ret 4, while a missing key
        ' with an empty default gives ret 0 and an empty string.
        ReadIni = Left(Buffer, ret)
    End Function

End Module
