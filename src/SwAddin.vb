' Implements a SolidWorks add-in exposed to COM. The shared registration functions write or delete
' the registry keys that list the add-in and load it at startup. ConnectToSW rejects unsupported
' host revisions, runs the license check in boot mode, then adds menu items whose callback names
' resolve to the public methods of this class. Those callbacks repeat the license check and
' resolve lightweight drawing views before opening the layer form. DisconnectFromSW removes the
' drawing menu item and releases the host object.
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports SolidWorksTools
Imports SolidWorksTools.File
Imports Microsoft.Win32

<Guid("8B49E7B5-22FB-4545-A9EF-7A05FCC73572"), ComVisible(True)>
<SwAddin(
Description:="GarroRia description",
Title:="GarroRia",
LoadAtStartup:=True
)>
Public Class SwAddin
    Implements SolidWorks.Interop.swpublished.SwAddin
    Public Const TOOLNAME As String = "構成部品レイヤ振分ツール"
#Region "Local Variables"
    ''' <summary>
    ''' Set only in ConnectToSW, shared through Ckit.swApplication for the other callbacks, and
    ''' released and cleared in DisconnectFromSW.
    ''' </summary>
    Dim WithEvents iSwApp As SldWorks
    Dim addinID As Integer
#End Region
#Region "Properties"
    Public ReadOnly Property SwApp() As SldWorks
        Get
            Return iSwApp
        End Get
    End Property
#End Region
#Region "SolidWorks Registration"
    ''' <summary>
    ''' Reads this class's SwAddin attribute for the title, description and startup flag. If the
    ''' attribute is absent, SWattr stays Nothing and the first SetValue that uses it raises the
    ''' NullReferenceException handled below.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub RegisterFunction(ByVal t As Type)

        Dim SWattr As SwAddinAttribute = Nothing
        Dim attributes() As Object
        attributes = System.Attribute.GetCustomAttributes(GetType(SwAddin), GetType(SwAddinAttribute))

        If attributes.Length > 0 Then
            SWattr = attributes(0)
        End If

        Try
            Dim keyname As String = "SOFTWARE\SolidWorks\Addins\{" & t.GUID.ToString & "}"
            Dim regKey As Microsoft.Win32.RegistryKey

            regKey = Registry.LocalMachine.CreateSubKey(keyname)
            regKey.SetValue(Nothing, 0)
            regKey.SetValue("Description", SWattr.Description)
            regKey.SetValue("Title", SWattr.Title)

            keyname = "Software\SolidWorks\AddInsStartup\{" & t.GUID.ToString & "}"
            regKey = Registry.CurrentUser.CreateSubKey(keyname)

            ' LoadAtStartup is stored as a DWord, so True becomes 1 here.
            regKey.SetValue(Nothing, SWattr.LoadAtStartup, Microsoft.Win32.RegistryValueKind.DWord)
        Catch e As NullReferenceException
            Console.WriteLine("There was a problem registering this dll: SWattr is null.\n " & e.Message)
            System.Windows.Forms.MessageBox.Show("There was a problem registering this dll: SWattr is null.\n" & e.Message)
        Catch e As Exception
            Console.WriteLine("There was a problem registering this dll: " & e.Message)
            System.Windows.Forms.MessageBox.Show("There was a problem registering this dll: " & e.Message)
        End Try
    End Sub


    ''' <summary>
    ''' DeleteSubKey raises an exception when a key is already gone; the general handler reports it,
    ''' and a failure on the first key skips the second deletion.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Shared Sub UnregisterFunction(ByVal t As Type)

        Try
            Dim keyname As String = "SOFTWARE\SolidWorks\Addins\{" & t.GUID.ToString & "}"
            Dim regKey As Microsoft.Win32.RegistryKey

            regKey = Registry.LocalMachine
            regKey.DeleteSubKey(keyname)

            keyname = "Software\SolidWorks\AddInsStartup\{" & t.GUID.ToString & "}"
            regKey = Registry.CurrentUser
            regKey.DeleteSubKey(keyname)
        Catch e As NullReferenceException
            Console.WriteLine("There was a problem unregistering this dll: SWattr is null.\n " & e.Message)
            System.Windows.Forms.MessageBox.Show("There was a problem unregistering this dll: SWattr is null.\n" & e.Message)
        Catch e As Exception
            Console.WriteLine("There was a problem unregistering this dll: " & e.Message)
            System.Windows.Forms.MessageBox.Show("There was a problem unregistering this dll: " & e.Message)
        End Try
    End Sub

#End Region
#Region "ISwAddin Implementation"

    ''' <summary>
    ''' Returning False makes the host refuse to load the add-in, which happens for unsupported
    ''' revisions and failed license checks.
    ''' </summary>
    Public Function ConnectToSW(ByVal ThisSW As Object, ByVal Cookie As Integer) As Boolean Implements SolidWorks.Interop.swpublished.SwAddin.ConnectToSW
        iSwApp = CType(ThisSW, SldWorks)
        addinID = Cookie
        Ckit.swApplication = iSwApp
        ' Local copy of the module default, replaced by the stored rejection time before it is
        ' used.
        Dim DefautDate As Date = MTimeCheck.DefautDate

        ' This registers the object so that menu callback names such as PririmexLayer resolve to
        ' public methods of this class.
        iSwApp.SetAddinCallbackInfo(0, Me, addinID)
        ' Takes the major revision from the start of the revision string: 32.1.0 gives 32, which
        ' lies inside the accepted range of 31 to 33.
        Dim VerNo = Val(Left(iSwApp.RevisionNumber(), 2))
        If VerNo < 31 Or VerNo > 33 Then
            Dim Registryquery As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CKIT\" & PROGRAM_ID, True)
            If Registryquery IsNot Nothing Then
                ' Value 99 holds the time of the last rejection message. A second rejection 0.5 to
                ' 30 seconds later returns False without showing the message again. When the value
                ' is missing, the default is the current time, giving about 0 seconds, so the
                ' message is shown.
                DefautDate = CType(CStr(Registryquery.GetValue("99", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))), Date)
                Dim tmpTimeSpan As System.TimeSpan = CDate(Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss")) - DefautDate
                If tmpTimeSpan.TotalSeconds >= 0.5 And tmpTimeSpan.TotalSeconds <= 30 Then
                    Registryquery.Close()
                    Return False
                End If
            End If

            Dim PopMsg As String = "現在、使用中のツールはSolidWorks2025対応版です。" & vbCr & vbCr
            If VerNo = 34 Then
                PopMsg &= "SolidWorks2026は、未対応バージョンのため、組込を中止します。"
            Else
                PopMsg &= "未対応バージョンのため、組込を中止します。"
            End If
            MsgBox(PopMsg, vbExclamation, "ＣＡＤ便利ツール")

            ' Records this rejection time, creating the key if needed, so the suppression window
            ' above can apply to the next attempt.
            If Registryquery IsNot Nothing Then
                Registryquery.SetValue("99", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))
            Else
                Registryquery = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\CKIT\" & PROGRAM_ID)
                Registryquery.SetValue("99", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))
            End If
            Registryquery.Close()
            Return False
        End If

        ' Boot mode lets LicCheck stop early after a failure recorded within the last 30 seconds.
        If LicCheck(True) = False Then
            Return False
        End If

        Dim MenuCheck As Integer
        ' Registered only for drawing documents, so PririmexLayer can only be reached while a
        ' drawing is active.
        iSwApp.AddMenuItem3(swDocumentTypes_e.swDocDRAWING, addinID, TOOLNAME & "@コレクションキットR", 0, "PririmexLayer", "", TOOLNAME, "")
        ' A value of 1 means the shared top-level menu still has to be built. The scan below sets
        ' 0 when the license-return item is already present in the frame, so those items are not
        ' added a second time.
        Ckit.g_AddinMenuSW = 1
        MenuCheck = iSwApp.Frame.GetSubMenuCount(swDocumentTypes_e.swDocNONE, "コレクションキットR")
        If MenuCheck > 0 Then
            Dim ArrayMenu = iSwApp.Frame.GetSubMenus(swDocumentTypes_e.swDocNONE, "コレクションキットR")
            For index = 0 To MenuCheck - 1
                If ArrayMenu(index) = "ライセンス返却" Then
                    Ckit.g_AddinMenuSW = 0
                    Exit For
                End If
            Next index
        End If
        If Ckit.g_AddinMenuSW = 1 Then
            iSwApp.AddMenuItem3(swDocumentTypes_e.swDocNONE, addinID, "@コレクションキットR", -1, "", "", "コレクションキットR", "")
            iSwApp.AddMenuItem3(swDocumentTypes_e.swDocNONE, addinID, "ライセンス返却" & "@コレクションキットR", -1, "PririmexLHenkyaku", "", "コレクションキットR", "")
            iSwApp.AddMenuItem3(swDocumentTypes_e.swDocNONE, addinID, "残日数表示" & "@コレクションキットR", -1, "PririmexLkcheck", "", "コレクションキットR", "")
        End If

        Return True
    End Function

    Public Function DisconnectFromSW() As Boolean Implements SolidWorks.Interop.swpublished.SwAddin.DisconnectFromSW
        ' Removes only the drawing item; the shared menu items added in ConnectToSW are left in
        ' place.
        iSwApp.RemoveMenu(swDocumentTypes_e.swDocDRAWING, "構成部品レイヤ振分ツール@コレクションキットR", "")
        System.Runtime.InteropServices.Marshal.ReleaseComObject(iSwApp)
        iSwApp = Nothing
        'The addin _must_ call GC.Collect() here in order to ensure 
        'that all Excel COM objects are cleaned up. Not doing this
        'will pull the rug out from under SolidWorks.
        'See KB Article 1347 for details: http://browse.solidworks.com/kb/?ID=1347
        GC.Collect()
        ' Waits for the finalizers that the collection above queued, so released COM wrappers are
        ' finalized before disconnect returns.
        GC.WaitForPendingFinalizers()
        Return True
    End Function
#End Region
#Region "UI Callbacks"
    ''' <summary>
    ''' The license check runs in non-boot mode, so the 30-second early return in LicCheck does not
    ''' apply to menu use.
    ''' </summary>
    Public Sub PririmexLayer()
        If LicCheck(False) = False Then
            MsgBox("ライセンスの取得ができないため実行できません。", vbExclamation, "ＣＡＤ便利ツール")
            Exit Sub
        End If
        If BeforeCheck() = False Then
            Exit Sub
        End If

        Dim fDistributeLayerForm As New DistributeLayerForm
        fDistributeLayerForm.ShowDialog()

    End Sub
    ''' <summary>
    ''' Walks every view of the active drawing and returns True unless the user declines to resolve
    ''' a lightweight view. A No answer stops the walk at once and returns False. The cast assumes
    ''' the active document is a drawing, which the drawing-only menu registration provides.
    ''' </summary>
    Function BeforeCheck() As Boolean
        BeforeCheck = True
        Dim Mview = CType(CType(Ckit.swApplication.ActiveDoc, DrawingDoc).GetFirstView(), View)
        Do Until Mview Is Nothing
            ' Only projected, standard and named views are checked; every other view type is
            ' skipped.
            If Mview.Type = swDrawingViewTypes_e.swDrawingProjectedView Or Mview.Type = swDrawingViewTypes_e.swDrawingStandardView Or Mview.Type = swDrawingViewTypes_e.swDrawingNamedView Then
                ' The view's model is loaded before the lightweight test.
                Mview.LoadModel()
                If Mview.IsLightweight() Then
                    Dim DialgAns = MsgBox("このアセンブリはライトウェイト構成部品を含んでいます。解除しますか？", MsgBoxStyle.YesNo, TOOLNAME)
                    If DialgAns = vbYes Then
                        Mview.SetLightweightToResolved()
                        BeforeCheck = True
                    Else
                        BeforeCheck = False
                        Exit Do
                    End If
                End If
            End If
            Mview = CType(Mview.GetNextView(), View)
        Loop
    End Function

    Public Sub PririmexLkcheck()
        Ckit.Lkcheck()
    End Sub

    Public Sub PririmexLHenkyaku()
        Ckit.Henkyaku()
    End Sub

#End Region


End Class
