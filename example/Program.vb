' The start: does SolidWorks's part, on the stand-in of stubs/. With /u it unregisters the add-in;
' else it registers the add-in as regasm would, loads it into a stand-in SolidWorks of the revision
' given (33.0.0 when none is), and reports whether it loaded and the menus that it added.
Imports GarroRia
Imports SolidWorks.Interop.sldworks

Module Program
    Sub Main(args As String())
        If args.Length > 0 AndAlso args(0) = "/u" Then
            SwAddin.UnregisterFunction(GetType(SwAddin))
            Console.WriteLine("Unregistered " & SwAddin.TOOLNAME)
            Return
        End If

        SwAddin.RegisterFunction(GetType(SwAddin))
        Dim sw As New SldWorks With {.RevisionNumber = If(args.Length > 0, args(0), "33.0.0")}
        Dim addin As New SwAddin
        Dim loaded = addin.ConnectToSW(sw, 1)
        Console.WriteLine("SolidWorks " & sw.RevisionNumber & ": " & SwAddin.TOOLNAME & If(loaded, " loaded", " did not load"))
        Dim menus = CType(sw.Frame(), Frame).Menus
        Console.WriteLine(menus.Count & " menu items added")
        For Each item In menus
            Console.WriteLine("  " & item.Value)
        Next
        If loaded Then addin.DisconnectFromSW()
    End Sub
End Module
