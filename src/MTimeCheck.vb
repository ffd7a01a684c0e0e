' Decides whether the add-in may run by calling an external license library and keeping timestamps
' under a per-user registry key named from PROGRAM_ID. Value 01 holds the time of the latest
' LicCheck call and is rewritten in the Finally block on every exit. Value 02 holds one of two
' near-identical markers for the last outcome: the one written on failure, or the one written once
' both library checks pass. Value 03 holds when the countdown dialog was last shown, and
' NeedShowCountDown reads it so the dialog appears at most once per calendar day.
Imports Microsoft.Win32
Module MTimeCheck
    
    Friend Declare Function sShowCountDownDialog Lib "btm64si.dll" Alias "sShowCountDownDialog" _
        (ByVal szProgramID As String, ByVal sMode As string) As Boolean

    Private Declare Function swRegularLicenseCheck2 Lib "btm64si.dll" Alias "swRegularLicenseCheck2" _
        (ByVal szProgramID As String) As Boolean

    Private Declare Function sEnviromentInitialize Lib "btm64si.dll" Alias "sEnviromentInitialize" _
            (ByVal szProgramID As String,ByVal szTrialOnly As String, ByVal szTarget As String , ByVal szUseDay As String) As Boolean

    Public Readonly DefautDate As  Date = "2010/03/01"

    Public Const PROGRAM_ID As String = "BTKIT0010100SWCK2010"
    Public Const FLAG_TRIAL As  String = "0"
    Public Const SW_TERGET_VERSION As String = "SW2023/SW2024/SW2025"
    Public Const TRIAL_DURATION As  String = "30"

    ''' <summary>
    ''' Returns True only when environment initialization and the regular license check both succeed
    ''' and, on a day the dialog is due, the dialog call also returns True. Any exception records
    ''' the failure marker and yields False.
    ''' </summary>
    Public Function LicCheck(isBootSequence As Boolean) As Boolean
        Try
            Dim Registryquery As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CKIT\" & PROGRAM_ID, True)
            Dim CounterStr As String
            Dim LastCheckDate As String
            Dim lastRunDate As String
            If Registryquery Is Nothing Then
                Registryquery = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\CKIT\" & PROGRAM_ID)
                Registryquery.SetValue("01", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))
                Registryquery.SetValue("02", "Collection Kit")
                Registryquery.SetValue("03", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))
                ' A freshly created key has no dialog date yet, so the 2010 default makes
                ' NeedShowCountDown return True on this first run.
                LastCheckDate = DefautDate
            Else
                CounterStr = Registryquery.GetValue("01", DefautDate)
                lastRunDate = Registryquery.GetValue("02", "Colection Kit")
                LastCheckDate = registryquery.GetValue("03", DefautDate)
                ' 前回計数日と現在時刻との差分を出す
                Dim tmpLastDateTime As Date = CType(CounterStr, Date)
                Dim tmpTimeSpan As System.TimeSpan = CDate(Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss")) - tmpLastDateTime
                ' In boot mode, a failure marker from a call 0 to 30 seconds earlier ends the
                ' check without calling the library. For example, a call at 10:00:10 after a
                ' failed one at 10:00:00 gives 10 seconds and returns False. Because Finally
                ' rewrites value 01, each such early return starts the 30-second window again.
                If (isBootSequence = True AndAlso lastRunDate = "Colection Kit" AndAlso tmpTimeSpan.TotalSeconds >= 0 ) _
                    And tmpTimeSpan.TotalSeconds <= 30 Then
                    Return False
                End If
            End If
            'CountDownDialogを隠す
            If Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\BTINFOX\" & PROGRAM_ID, True) Is Nothing Then
                Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\BTINFOX\" & PROGRAM_ID).SetValue("SupressCountDownMessage", "1")
            End If
            Dim ret As Boolean = sEnviromentInitialize(PROGRAM_ID, FLAG_TRIAL , SW_TERGET_VERSION  , TRIAL_DURATION )
            If ret = False Then
                Registryquery.SetValue("02", "Colection Kit")
                Return False
            End If
            ret = swRegularLicenseCheck2(PROGRAM_ID)
            If ret = False Then
                Registryquery.SetValue("02", "Colection Kit")
                Return False
            End If
            My.Computer.FileSystem.CreateDirectory("c:\Pririmex_SWUtility")

            ' The success marker is stored before the dialog decision, so a day without the dialog
            ' still records a passing check.
            Registryquery.SetValue("02", "Collection Kit")
            If NeedShowCountDown(LastCheckDate) = False Then
                Return True
            End If
            Registryquery.SetValue("03", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))
            ret = sShowCountDownDialog(PROGRAM_ID,FLAG_TRIAL )

            Return ret
        Catch
            Dim Registryquery As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CKIT\" & PROGRAM_ID, True)
            If Registryquery IsNot Nothing Then
                Registryquery.SetValue("02", "Colection Kit")
            End If
            Return False
        Finally
            Dim Registryquery As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CKIT\" & PROGRAM_ID, True)
            If Registryquery IsNot Nothing Then
                Registryquery.SetValue("01", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))
            End If
        End Try

    End Function

    ''' <summary>
    ''' Measures from midnight of the last dialog date, so Days is above zero on any later calendar
    ''' day. Shown yesterday at 23:00 and checked today at 08:00 gives 32 hours, Days 1, and True;
    ''' shown and checked on the same day gives Days 0 and False.
    ''' </summary>
    Private Function NeedShowCountDown(lastCheckdate As Date) As Boolean
        Dim currentDate As Date = CType((Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss")) , Date)
        If (currentDate - lastCheckdate.Date).Days > 0 Then
            Return True
        End If
        Return False
    End Function

End Module
