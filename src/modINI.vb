Imports System.Runtime.InteropServices
Module modINI

    Private Declare Unicode Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringW" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    Private Declare Unicode Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringW" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer


    ''' <summary>
    ''' Creates the file, section or key when they do not exist yet.
    ''' </summary>
    Public Sub writeIni(ByVal iniFileName As String, ByVal Section As String, ByVal ParamName As String, ByVal ParamVal As String)
        Dim lpApplicationName As String
        Dim lpKeyName As String
        Dim lpString As String
        Dim lpFileName As String

        Dim ret As Integer

        lpApplicationName = Section
        lpKeyName = ParamName
        lpString = ParamVal
        lpFileName = iniFileName
        ret = WritePrivateProfileString(lpApplicationName, lpKeyName, lpString, lpFileName)

    End Sub


    Function ReadIni(ByVal IniFileName As String, _
                    ByVal Section As String, _
                    ByVal ParamName As String, _
                    ByVal ParamDefault As String) As String

        Dim ret As Long
        Dim lpApplicationName As String
        Dim lpKeyName As String
        Dim lpDefault As String
        Dim nSize As Integer
        Dim lpFileName As String
        Dim Buffer As String
        Dim ReturnedString As String

        lpApplicationName = Section
        lpKeyName = ParamName
        lpDefault = ParamDefault
        ' At most 1023 characters of a value fit with the closing null; longer values come back
        ' cut short.
        Buffer = Space(1024)
        nSize = Len(Buffer)
        lpFileName = IniFileName
        ' A missing file, section or key gives back ParamDefault.
        ret = GetPrivateProfileString(lpApplicationName, lpKeyName, _
          lpDefault, Buffer, nSize, lpFileName)

        ' ret counts the characters written without the closing null, so Left drops the padding. A
        ' value of TRUE gives ret 4 and returns "TRUE".
        ReturnedString = Left(Buffer, CInt(ret))
        ReadIni = ReturnedString
    End Function

End Module
