Imports SolidWorks.Interop.sldworks
Module Ckit

    ' No file names the DLL's entry that returns the licence; it is named after the other three.
    Private Declare Function sReturnLicense Lib "btm64si.dll" Alias "sReturnLicense" _
        (ByVal szProgramID As String) As Boolean

    ' The SolidWorks that ConnectToSW connects to, for the form and BeforeCheck.
    Public swApplication As SldWorks
    ' 1 when this add-in added the licence menus, 0 when another add-in already had.
    Public g_AddinMenuSW As Integer

    Public Sub Lkcheck()
        If sShowCountDownDialog(PROGRAM_ID, FLAG_TRIAL) = False Then
            MsgBox("ライセンスの残日数を表示できません。", vbExclamation, "ＣＡＤ便利ツール")
        End If
    End Sub

    Public Sub Henkyaku()
        If sReturnLicense(PROGRAM_ID) = False Then
            MsgBox("ライセンスの返却ができませんでした。", vbExclamation, "ＣＡＤ便利ツール")
        End If
    End Sub

End Module
