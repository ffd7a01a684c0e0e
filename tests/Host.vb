Imports System.Reflection
Imports Microsoft.Win32
Imports SolidWorks.Interop.sldworks

' Plays SolidWorks's part for the tests on the stand-in, and answers the message boxes that a job shows.
Module Host
    Public Const CkitKey As String = "Software\CKIT\" & PROGRAM_ID
    Public Const BtinfoxKey As String = "Software\BTINFOX\" & PROGRAM_ID

    ' Loads the add-in into a stand-in SldWorks of this revision with doc active, from a registry that
    ' earlier loads have not marked; the licence's stand-in refuses, so the load fails.
    Function Connect(revision As String, Optional doc As Object = Nothing) As SldWorks
        Registry.CurrentUser.DeleteSubKeyTree(CkitKey, False)
        Registry.CurrentUser.DeleteSubKeyTree(BtinfoxKey, False)
        Dim sw As New SldWorks With {.RevisionNumber = revision, .ActiveDoc = doc}
        Assert.False(New SwAddin().ConnectToSW(sw, 1))
        Return sw
    End Function

    ' Runs job, answering each message box that it shows with reply; gives "title|text" of each.
    Function Answer(job As Action, Optional reply As DialogResult = DialogResult.OK) As List(Of String)
        Dim seen As New List(Of String)
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    Dim box = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.DialogResult = DialogResult.None)
                    If box IsNot Nothing Then
                        seen.Add(box.Text & "|" & box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                        box.DialogResult = reply
                    End If
                End Sub
            timer.Start()
            job()
        End Using
        Return seen
    End Function
End Module
