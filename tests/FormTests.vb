Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

''' <summary>
''' Each test builds a component tree in a drawing view and makes it active through Connect. It then
''' runs the form and reads back each component's Layer and the layer names in the LayerManager.
''' </summary>
Public Class FormTests
    ''' <summary>
    ''' The trailing bar lets Title &amp; message match the "title|text" entries that Answer gives.
    ''' </summary>
    Const Title As String = "構成部品レイヤ振分ツール|"

    ''' <summary>
    ''' Each part gets its own Component2 and so its own ModelDoc2. Properties set on one part's
    ''' model therefore never reach another part.
    ''' </summary>
    Shared Function Part(name As String, Optional configuration As String = "Default") As DrawingComponent
        Return New DrawingComponent With {.Name = name, .Component = New Component2 With {.ReferencedConfiguration = configuration}}
    End Function

    ' An assembly of two instances of Bolt and one of Nut, in one view of a drawing.
    Shared Function Assembly(ByRef parts As DrawingComponent()) As DrawingDoc
        ' Bolt-2 references configuration "Long", so names built from configurations differ where
        ' names built from instances don't.
        parts = {Part("Bolt-1"), Part("Bolt-2", "Long"), Part("Nut-1")}
        Dim root = Part("Asm-1")
        root.Children.AddRange(parts)
        Dim doc As New DrawingDoc
        doc.Views.Add(New View With {.Type = swDrawingViewTypes_e.swDrawingNamedView, .Model = root})
        Return doc
    End Function

    ' Opens the form on doc, as the drawing menu does behind the licence, sets its options and clicks 実行.
    Shared Function Run(doc As Object, Optional setOptions As Action(Of DistributeLayerForm) = Nothing) As DistributeLayerForm
        Connect("33.0.0", doc)
        Dim form As New DistributeLayerForm
        form.Show()
        ' The options are set after Show. They therefore override whatever entries the form
        ' restores on showing, as the last test shows it does.
        setOptions?.Invoke(form)
        form.Cmd_実行.PerformClick()
        Return form
    End Function

    ''' <summary>
    ''' Traced per option. By default, "Bolt-1", "Bolt-2" and "Nut-1" go on Bolt, Bolt and Nut, and
    ''' each layer is created once. With OptD2 the dash becomes an underscore, giving Bolt_1. With
    ''' CheckBox2 the configuration is appended instead, giving Bolt_Default and Bolt_Long.
    ''' </summary>
    <Theory>
    <InlineData(False, False, "Bolt,Bolt,Nut", "Bolt,Nut")>
    <InlineData(True, False, "Bolt_1,Bolt_2,Nut_1", "Bolt_1,Bolt_2,Nut_1")>
    <InlineData(False, True, "Bolt_Default,Bolt_Long,Nut_Default", "Bolt_Default,Bolt_Long,Nut_Default")>
    Public Sub PartNamesPutEachComponentOnItsLayer(instances As Boolean, configurations As Boolean, layers As String, created As String)
        Dim parts As DrawingComponent() = Nothing
        Dim doc = Assembly(parts)
        Dim form = Run(doc, Sub(f)
                                f.OptD2.Checked = instances
                                f.CheckBox2.Checked = configurations
                            End Sub)
        Assert.Equal(layers, String.Join(",", parts.Select(Function(p) p.Layer)))
        Assert.Equal(created, String.Join(",", doc.LayerManager.Layers))
        ' A run that completes closes and disposes the form.
        Assert.True(form.IsDisposed)
    End Sub

    <Theory>
    <InlineData(True, "SS400,SUS304,0")>
    <InlineData(False, "Cfg-SS400,Cfg-SUS304,0")>
    Public Sub PropertyValuesNameTheLayers(custom As Boolean, layers As String)
        Dim parts As DrawingComponent() = Nothing
        Dim doc = Assembly(parts)
        ' Nut has no 材質 value, so its preset layer "0" is expected to stay.
        parts(2).Layer = "0"
        For Each p In parts.Take(2)
            Dim value = If(p.Name = "Bolt-1", "SS400", "SUS304")
            p.Component.Model.CustomInfo2("", "材質") = value
            ' The custom value and the configuration's value differ by the prefix "Cfg-". The
            ' resulting layer shows which of the two OptL3 and OptL4 read.
            p.Component.Model.CustomInfo2(p.Component.ReferencedConfiguration, "材質") = "Cfg-" & value
        Next
        Run(doc, Sub(f)
                     f.OptL3.Checked = custom
                     f.OptL4.Checked = Not custom
                     f.TZokusei.Text = "材質"
                     f.TConfig.Text = "材質"
                 End Sub)
        Assert.Equal(layers, String.Join(",", parts.Select(Function(p) p.Layer)))
    End Sub

    ''' <summary>
    ''' Without OptS2, only the subassembly goes on "Sub" and its two parts keep an empty layer.
    ''' With OptS2, each part also gets its own layer. Washer is placed either way.
    ''' </summary>
    <Theory>
    <InlineData(False, "Sub,,,Washer")>
    <InlineData(True, "Sub,Bolt,Nut,Washer")>
    Public Sub SubassembliesGoOnOneLayerOrDownToEveryPart(everyPart As Boolean, layers As String)
        Dim subassembly = Part("Sub-1")
        subassembly.Children.AddRange({Part("Bolt-1"), Part("Nut-1")})
        Dim root = Part("Asm-1")
        root.Children.AddRange({subassembly, Part("Washer-1")})
        Dim doc As New DrawingDoc
        doc.Views.Add(New View With {.Type = swDrawingViewTypes_e.swDrawingProjectedView, .Model = root})
        Run(doc, Sub(f) f.OptS2.Checked = everyPart)
        Dim all = {subassembly, subassembly.Children(0), subassembly.Children(1), root.Children(1)}
        Assert.Equal(layers, String.Join(",", all.Select(Function(p) p.Layer)))
    End Sub

    <Fact>
    Public Sub APartViewPutsThePartOnItsLayerAndSectionAndDetailViewsAreSkipped()
        Dim plate = Part("Plate-1")
        Dim cut = Part("Cut-1")
        Dim detail = Part("Detail-1")
        Dim doc As New DrawingDoc
        doc.Views.Add(New View With {.Type = swDrawingViewTypes_e.swDrawingSectionView, .Model = cut})
        doc.Views.Add(New View With {.Type = swDrawingViewTypes_e.swDrawingDetailView, .Model = detail})
        ' The section and detail views are skipped. In the standard view, the root is a single
        ' component with no children, so the root itself goes on "Plate", the only layer created.
        doc.Views.Add(New View With {.Type = swDrawingViewTypes_e.swDrawingStandardView, .Model = plate})
        Run(doc)
        Assert.Equal("Plate", plate.Layer)
        Assert.Equal("", cut.Layer & detail.Layer)
        Assert.Equal({"Plate"}, doc.LayerManager.Layers)
    End Sub

    <Theory>
    <InlineData("OptL3", "ユーザ定義プロパティ名が入力されていません")>
    <InlineData("OptL4", "コンフィギュレーションプロパティ名が入力されていません")>
    Public Sub AnEmptyPropertyNameIsReportedAndChangesNothing(optionName As String, message As String)
        Dim parts As DrawingComponent() = Nothing
        Dim doc = Assembly(parts)
        Dim form As DistributeLayerForm = Nothing
        Dim said = Answer(Sub() form = Run(doc, Sub(f)
                                                    ' The radio button is found by name anywhere in the
                                                    ' form's control tree. TZokusei is empty and TConfig
                                                    ' holds only a space, so each option reports its own
                                                    ' entry as missing. A blank entry counts as not
                                                    ' entered.
                                                    CType(f.Controls.Find(optionName, True)(0), RadioButton).Checked = True
                                                    f.TZokusei.Text = ""
                                                    f.TConfig.Text = " "
                                                End Sub))
        Assert.Equal(Title & message, Assert.Single(said))
        Assert.Empty(doc.LayerManager.Layers)
        ' After the error the form stays open and nothing is placed, so the test closes it itself.
        Assert.False(form.IsDisposed)
        form.Close()
    End Sub

    <Fact>
    Public Sub WithoutADrawingNothingHappens()
        Dim form As DistributeLayerForm = Nothing
        ' No active document gives one box. A part document gives no box, and the form is left
        ' open.
        Assert.Equal(Title & "対象図面がありません", Assert.Single(Answer(Sub() form = Run(Nothing))))
        form.Close()

        Dim part As New ModelDoc2 With {.DocumentType = swDocumentTypes_e.swDocPART}
        Assert.Empty(Answer(Sub() form = Run(part)))
        Assert.False(form.IsDisposed)
        form.Close()
    End Sub

    <Fact>
    Public Sub TheLayerNameOptionsEnableTheirOwnEntries()
        Using form As New DistributeLayerForm
            form.Show()
            form.OptL3.Checked = True
            ' Each layer-name option enables only its own entry: OptL2 enables OptD2, OptL3
            ' enables TZokusei, and OptL4 enables TConfig.
            Assert.Equal({False, True, False}, {form.OptD2.Enabled, form.TZokusei.Enabled, form.TConfig.Enabled})
            form.OptL4.Checked = True
            Assert.Equal({False, False, True}, {form.OptD2.Enabled, form.TZokusei.Enabled, form.TConfig.Enabled})
            form.OptL2.Checked = True
            Assert.Equal({True, False, False}, {form.OptD2.Enabled, form.TZokusei.Enabled, form.TConfig.Enabled})
        End Using
    End Sub

    <Fact>
    Public Sub The実行SavesTheEntriesForTheNextOpeningAnd閉じるSavesNothing()
        ' Deleting SetDefault.ini beside the test binary makes the first run start with no saved
        ' entries. Clicking 実行 on an empty drawing still saves them, so the next form shows them.
        IO.File.Delete(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SetDefault.ini"))
        Run(New DrawingDoc, Sub(f)
                                f.TZokusei.Text = "材質"
                                f.TConfig.Text = "仕上げ"
                            End Sub)
        Dim form As New DistributeLayerForm
        form.Show()
        Assert.Equal({"材質", "仕上げ"}, {form.TZokusei.Text, form.TConfig.Text})

        form.TZokusei.Text = "重量"
        ' Cmd_中止 is the button the test's name calls 閉じる. It disposes the form without saving, so
        ' "重量" is lost and "材質" returns.
        form.Cmd_中止.PerformClick()
        Assert.True(form.IsDisposed)
        Using again As New DistributeLayerForm
            again.Show()
            Assert.Equal("材質", again.TZokusei.Text)
        End Using
    End Sub
End Class
