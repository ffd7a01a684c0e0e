' Wraps the Win32 ANSI private-profile functions so callers can read and write string values in an
' INI file by section and key. The constants supply the default file name, section name and key
' names that callers pass in. Reads go through a fixed 512-character buffer, while writes pass
' straight through to the API.
Imports System.Runtime.InteropServices
Module INISetting
    'INIファイル定数設定
    Public Const INI_FileName As String = "SetDefault.ini"
    'セクション名
    Public Const INI_CvOp_Section As String = "Option"
    '各種プロパティーキー名
    Public Const INI_PrOp_Prop As String = "Properties"
    Public Const INI_PrOp_Conf As String = "Configuration"
    'ShellExecute
    Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hWnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
    ' The strings that go in are LPStr: a plain ByVal String would be copied back after the call,
    ' which Mono can't do for text that isn't ASCII.
    Public Declare Function GetPrivateProfileString _
        Lib "kernel32" Alias "GetPrivateProfileStringA" _
        (<MarshalAs(UnmanagedType.LPStr)> ByVal lpApplicationName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, _
        <MarshalAs(UnmanagedType.LPStr)> ByVal lpDefault As String, ByVal lpReturnedString As String, _
        ByVal nSize As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer
    ' 書き込み用の関数の宣言
    Public Declare Function WritePrivateProfileString _
        Lib "kernel32.dll" Alias "WritePrivateProfileStringA" _
        (<MarshalAs(UnmanagedType.LPStr)> ByVal lpAppName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, _
        <MarshalAs(UnmanagedType.LPStr)> ByVal lpString As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Returns the key's value, or an empty string when the file, section or key is missing,
    ''' because the default handed to the API is empty. The API fills the null-prefilled buffer and
    ''' ends the text with a null, so at most 511 characters come back.
    ''' </summary>
    Public Function GetIniString(ByVal garSection As String, ByVal garKey As String, ByVal garFileName As String) As String
        Dim returnValue As String
        Dim gRes As New String(vbNullChar, 512)        '文字列作成＆初期化
        Dim garDef As String = ""

        GetPrivateProfileString(garSection, garKey, garDef, gRes, 512, garFileName)
        ' Cuts the buffer at the first null. For a stored value of abc, InStr finds the null at
        ' position 4, so Left keeps 3 characters.
        returnValue = Left(gRes, InStr(gRes, vbNullChar) - 1)
        Return returnValue
    End Function

    ''' <summary>
    ''' Returns the API result unchanged, which is zero when the write fails.
    ''' </summary>
    Public Function WriteValueString(ByVal garSection As String, ByRef garKey As String, ByVal garValue As String, ByVal garFileName As String) As Integer
        Dim returnValue As Integer
        returnValue = WritePrivateProfileString(garSection, garKey, garValue, garFileName)
        Return returnValue
    End Function
End Module
