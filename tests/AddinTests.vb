Imports Microsoft.Win32
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Public Class AddinTests
    Const Title As String = "ＣＡＤ便利ツール"
    ''' <summary>
    ''' Both key paths are built from the GUID of the SwAddin class in braces, so they follow
    ''' whatever GUID the class carries. The add-in key is opened under LocalMachine and the startup
    ''' key under CurrentUser.
    ''' </summary>
    Shared ReadOnly AddinKey As String = "SOFTWARE\SolidWorks\Addins\{" & GetType(SwAddin).GUID.ToString & "}"
    Shared ReadOnly StartupKey As String = "Software\SolidWorks\AddInsStartup\{" & GetType(SwAddin).GUID.ToString & "}"

    <Fact>
    Public Sub RegisterWritesTheAddinAndStartupKeys()
        SwAddin.RegisterFunction(GetType(SwAddin))
        Dim addin = Registry.LocalMachine.OpenSubKey(AddinKey)
        ' The add-in key's default value is expected to be 0, while the startup key's default
        ' value, read below, is expected to be 1.
        Assert.Equal(0, addin.GetValue(""))
        Assert.Equal("GarroRia description", addin.GetValue("Description"))
        Assert.Equal("GarroRia", addin.GetValue("Title"))
        Assert.Equal(1, Registry.CurrentUser.OpenSubKey(StartupKey).GetValue(""))
    End Sub

    <Fact>
    Public Sub UnregisterRemovesBothKeysAndReportsAMissingOne()
        SwAddin.RegisterFunction(GetType(SwAddin))
        ' The first unregistration shows no box and removes both keys.
        Assert.Empty(Answer(Sub() SwAddin.UnregisterFunction(GetType(SwAddin))))
        Assert.Null(Registry.LocalMachine.OpenSubKey(AddinKey))
        Assert.Null(Registry.CurrentUser.OpenSubKey(StartupKey))

        Dim said = Answer(Sub() SwAddin.UnregisterFunction(GetType(SwAddin)))
        ' Answer joins title and text with a bar. The leading bar therefore means this second
        ' unregistration, with the keys already gone, shows a box with an empty title.
        Assert.StartsWith("|There was a problem unregistering this dll: ", Assert.Single(said))
    End Sub

    ''' <summary>
    ''' Both revisions are refused with a single box. The box starts with the notice about the 2025
    ''' edition, then adds a warning: revision 34.0.0 gets one that names SolidWorks2026, and 30.2.1
    ''' gets the generic one.
    ''' </summary>
    <Theory>
    <InlineData("34.0.0", "SolidWorks2026は、未対応バージョンのため、組込を中止します。")>
    <InlineData("30.2.1", "未対応バージョンのため、組込を中止します。")>
    Public Sub AnUnsupportedRevisionWarnsOnceAndDoesNotLoad(revision As String, warning As String)
        Dim sw As SldWorks = Nothing
        Dim said = Answer(Sub() sw = Connect(revision))
        Assert.Equal(Title & "|現在、使用中のツールはSolidWorks2025対応版です。" & vbCr & vbCr & warning, Assert.Single(said))
        ' The warning's time is stored as value "99" under CkitKey. The range of -1 to 2 seconds
        ' only allows for the time the load itself takes.
        Dim warnedAt = CDate(Registry.CurrentUser.OpenSubKey(CkitKey).GetValue("99"))
        Assert.InRange((Now - warnedAt).TotalSeconds, -1, 2)

        ' A second load a few seconds after the warning fails without another.
        Registry.CurrentUser.OpenSubKey(CkitKey, True).SetValue("99", Format(Now.AddSeconds(-5), "yyyy'/'MM'/'dd HH':'mm':'ss"))
        Assert.Empty(Answer(Sub() Assert.False(New SwAddin().ConnectToSW(sw, 2))))
    End Sub

    <Fact>
    Public Sub ASupportedRevisionStopsAtTheRefusedLicenceWithoutMenus()
        Dim sw As SldWorks = Nothing
        ' With a supported revision, the load fails at the licence without showing a box. It still
        ' records sw as Ckit.swApplication and marks value "02".
        Assert.Empty(Answer(Sub() sw = Connect("33.0.0", New DrawingDoc)))
        Assert.Same(sw, Ckit.swApplication)
        Assert.Empty(CType(sw.Frame(), Frame).Menus)
        Assert.Equal("Colection Kit", Registry.CurrentUser.OpenSubKey(CkitKey).GetValue("02"))
    End Sub

    <Fact>
    Public Sub ARefusedLicenceIsMarkedAndABootSoonAfterStopsBeforeTheDll()
        ' Clearing CkitKey first lets LicCheck(False) start unmarked. It refuses and writes "02"
        ' and a timestamp under "01".
        Registry.CurrentUser.DeleteSubKeyTree(CkitKey, False)
        Assert.False(LicCheck(False))
        Dim key = Registry.CurrentUser.OpenSubKey(CkitKey)
        Assert.Equal("Colection Kit", key.GetValue("02"))
        Assert.InRange((Now - CDate(key.GetValue("01"))).TotalSeconds, -1, 2)
        Registry.CurrentUser.DeleteSubKeyTree(BtinfoxKey, False)

        ' Right after that mark, LicCheck(True) refuses without creating BtinfoxKey.
        ' LicCheck(False) then goes on to write SupressCountDownMessage "1" there.
        Assert.False(LicCheck(True))
        Assert.Null(Registry.CurrentUser.OpenSubKey(BtinfoxKey))
        Assert.False(LicCheck(False))
        Assert.Equal("1", Registry.CurrentUser.OpenSubKey(BtinfoxKey).GetValue("SupressCountDownMessage"))
    End Sub

    <Fact>
    Public Sub TheDrawingMenuRefusesWithoutALicenceAndOpensNoForm()
        Dim sw = Connect("33.0.0", New DrawingDoc)
        ' Counting the open forms before and after the call shows whether the callback opened a
        ' form. CallByName reaches the callback by name on the object that the stub stored in
        ' SetAddinCallbackInfo.
        Dim forms = Application.OpenForms.Count
        Dim said = Answer(Sub() CallByName(sw.CallbackObject, "PririmexLayer", CallType.Method))
        Assert.Equal(Title & "|ライセンスの取得ができないため実行できません。", Assert.Single(said))
        Assert.Equal(forms, Application.OpenForms.Count)
    End Sub

    ''' <summary>
    ''' Both views are lightweight, yet one question is asked. Only the standard view is resolved on
    ''' Yes, and the section view stays lightweight either way. BeforeCheck's result follows the
    ''' reply.
    ''' </summary>
    <Theory>
    <InlineData(DialogResult.Yes, True)>
    <InlineData(DialogResult.No, False)>
    Public Sub BeforeCheckAsksAboutLightweightModelViewsOnly(reply As DialogResult, expected As Boolean)
        Dim doc As New DrawingDoc
        Dim section As New View With {.Type = swDrawingViewTypes_e.swDrawingSectionView, .Lightweight = True}
        Dim standard As New View With {.Type = swDrawingViewTypes_e.swDrawingStandardView, .Lightweight = True}
        doc.Views.AddRange({section, standard})
        Dim sw = Connect("33.0.0", doc)
        Dim result As Boolean
        Dim said = Answer(Sub() result = CType(sw.CallbackObject, SwAddin).BeforeCheck(), reply)

        Assert.Equal(SwAddin.TOOLNAME & "|このアセンブリはライトウェイト構成部品を含んでいます。解除しますか？", Assert.Single(said))
        Assert.Equal(expected, result)
        Assert.Equal(Not expected, standard.IsLightweight())
        Assert.True(section.IsLightweight())
    End Sub

    ''' <summary>
    ''' Each licence menu item shows exactly one box, with Ckit's message for the refusal of the
    ''' licence DLL.
    ''' </summary>
    <Theory>
    <InlineData("PririmexLkcheck", "ライセンスの残日数を表示できません。")>
    <InlineData("PririmexLHenkyaku", "ライセンスの返却ができませんでした。")>
    Public Sub TheLicenceMenusReportTheDllsRefusal(callback As String, message As String)
        Dim sw = Connect("33.0.0")
        Assert.Equal(Title & "|" & message, Assert.Single(Answer(Sub() CallByName(sw.CallbackObject, callback, CallType.Method))))
    End Sub

    <Fact>
    Public Sub UnloadRemovesTheDrawingMenuThenNeedsTheRealHostToRelease()
        Dim sw As New SldWorks With {.RevisionNumber = "33.0.0"}
        ' This entry is added before connecting. The refused licence adds no menus, so it is the
        ' only entry that DisconnectFromSW can remove.
        sw.AddMenuItem3(swDocumentTypes_e.swDocDRAWING, 1, SwAddin.TOOLNAME & "@コレクションキットR", 0, "PririmexLayer", "", SwAddin.TOOLNAME, "")
        Dim addin As New SwAddin
        addin.ConnectToSW(sw, 1)

        ' DisconnectFromSW is expected to throw ArgumentException only after it has removed the
        ' entry, as the empty menu list checked next shows.
        Assert.Throws(Of ArgumentException)(Function() addin.DisconnectFromSW())
        Assert.Empty(CType(sw.Frame(), Frame).Menus)
    End Sub
End Class
