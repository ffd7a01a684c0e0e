' Puts drawing-view components of the active drawing onto layers named after each component, a
' user-defined custom property or a configuration-specific custom property, as the form's options
' choose. Cmd_実行_Click walks every view, and either LayerChange alone or the recursive
' GetCompChild hands each component to LayerChange. LayerChange builds a base name, AddLayer
' creates the layer through the shared pLayerMgr, and AddCheckCongfingName derives the final layer
' name in both places so they match. The two property names round-trip through SetDefault.ini
' between form load and each run.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Public Class DistributeLayerForm

    Public swDoc As ModelDoc2
    Public swDraw As DrawingDoc
    Public LayerMax As Int16
    Public HI As Int16
    Public CPNA, pLayerMgr
    Private ActiveConfigName As String

    Private Sub Cmd_実行_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_実行.Click
        Dim sVersion As String
        Dim lVersion As Integer
        Dim iPos As Integer

        Dim swView As View
        Dim swDrawcomp As DrawingComponent
        Dim swSubDrawcomp As DrawingComponent
        Dim vDrawCompA
        Dim vDrawcomp

        CPNA = New Object(1000) {}

        ' Input checks run first, so an empty property name stops the run before any settings are
        ' saved or the drawing is touched.
        If OptL3.Checked = True Then
            If Trim(TZokusei.Text) = "" Then
                MsgBox("ユーザ定義プロパティ名が入力されていません", , "構成部品レイヤ振分ツール")
                Exit Sub
            End If
        End If

        If OptL4.Checked = True Then
            If Trim(TConfig.Text) = "" Then
                MsgBox("コンフィギュレーションプロパティ名が入力されていません", , "構成部品レイヤ振分ツール")
                Exit Sub
            End If

        End If

        ' Saving happens here, so the typed names persist even when no drawing turns out to be
        ' open.
        SaveIni()

        Ckit.swApplication.UserControl = True

        swDoc = Ckit.swApplication.ActiveDoc

        If swDoc Is Nothing Then
            MsgBox("対象図面がありません", , "構成部品レイヤ振分ツール")
            Exit Sub
        End If

        ' A document that is not a drawing ends the run without a message, and the form stays
        ' open.
        If swDoc.GetType <> swDocumentTypes_e.swDocDRAWING Then
            swDoc = Nothing
            Exit Sub
        End If

        'リビジョンの判別
        sVersion = Ckit.swApplication.RevisionNumber
        iPos = InStr(sVersion, ".")
        lVersion = Int(Strings.Left(sVersion, iPos - 1))

        ' From here, any failing call is skipped and the run continues with the next statement
        ' instead of stopping.
        On Error Resume Next

        swDraw = swDoc
        swView = swDraw.GetFirstView()

        ' The layer manager is kept in a field because AddLayer reads it, so it must be set before
        ' any LayerChange call.
        pLayerMgr = CObj(swDraw).GetLayerManager()

        Do While Not swView Is Nothing  'シート上の個々のビューのオブジェクト変数を取得

            ' Only projected, standard and named views are processed; section and detail views
            ' fall through to the empty branch and keep their layers.
            If swView.Type = swDrawingViewTypes_e.swDrawingProjectedView Or _
                swView.Type = swDrawingViewTypes_e.swDrawingStandardView Or _
                swView.Type = swDrawingViewTypes_e.swDrawingNamedView Then

                swView.LoadModel()

                swDrawcomp = swView.RootDrawingComponent
                If Not swDrawcomp Is Nothing Then
                    If swDrawcomp.GetChildrenCount > 0 Then
                        ' With OptS1, only the root's direct children get layers and their own
                        ' subcomponents are left alone; otherwise every descendant at any depth is
                        ' layered.
                        If OptS1.Checked = True Then
                            '最上位のサブアセンブリの各部品ひとつのレイヤ
                            vDrawCompA = swDrawcomp.GetChildren()
                            For Each vDrawcomp In vDrawCompA
                                swSubDrawcomp = vDrawcomp
                                LayerChange(swSubDrawcomp)
                            Next
                        Else
                            '全ての子部品別のレイヤ
                            Call GetCompChild(swDrawcomp, 1)
                        End If
                    Else
                        ' A root with no children, such as a single part's view, is itself put on
                        ' a layer.
                        LayerChange(swDrawcomp)
                    End If
                End If

            ElseIf swView.Type = swDrawingViewTypes_e.swDrawingSectionView Or _
                    swView.Type = swDrawingViewTypes_e.swDrawingDetailView Then

            End If

            swView = swView.GetNextView()
        Loop

        ' 変数の破棄
        swSubDrawcomp = Nothing
        swDrawcomp = Nothing
        pLayerMgr = Nothing
        swView = Nothing
        swDraw = Nothing
        swDoc = Nothing
        ' The form closes after a completed run, so each run needs the form opened again.
        Me.Close()
    End Sub
    Sub GetCompChild(ByVal Comp As Object, ByRef Level As Integer)
        On Error Resume Next
        Dim vChildComp
        Dim vSubComp As DrawingComponent
        Dim ChiCom
        Dim HI As Integer
        Dim i As Integer

        ' Walks depth first: each child gets its layer before its own children are visited.
        vChildComp = Comp.GetChildren
        HI = UBound(vChildComp)
        If HI < 0 Then Exit Sub

        For i = 0 To HI
            vSubComp = vChildComp(i)
            Call LayerChange(vSubComp)
            ChiCom = vChildComp(i)
            Call GetCompChild(ChiCom, Level + 1)
        Next

    End Sub

    ' Puts the component on the layer that the form's options name, creating the layer when it is
    ' missing. A component with no such name keeps its layer.
    Sub LayerChange(ByVal comp As DrawingComponent)
        Dim pLayerBaseName As String
        Dim swComp As Component2 = comp.Component

        ' The configuration name is stored in a field before the layer name is built, because
        ' AddCheckCongfingName appends it when CheckBox2 is checked.
        ActiveConfigName = swComp.ReferencedConfiguration
        If OptL2.Checked = True Then
            pLayerBaseName = comp.Name
            ' Without OptD2 the instance number after the last "-" goes, so all instances share a layer.
            If OptD2.Checked = False And InStrRev(pLayerBaseName, "-") > 0 Then
                pLayerBaseName = Strings.Left(pLayerBaseName, InStrRev(pLayerBaseName, "-") - 1)
            End If
        ElseIf OptL3.Checked = True Then
            ' An empty configuration name reads the property at document level rather than from
            ' one configuration.
            pLayerBaseName = CType(swComp.GetModelDoc2(), ModelDoc2).CustomInfo2("", TZokusei.Text)
        Else
            ' Reads the property from the configuration the component references.
            pLayerBaseName = CType(swComp.GetModelDoc2(), ModelDoc2).CustomInfo2(ActiveConfigName, TConfig.Text)
        End If
        If pLayerBaseName = "" Then Exit Sub

        AddLayer(pLayerBaseName)
        comp.Layer = AddCheckCongfingName(pLayerBaseName)
    End Sub

    Private Sub Cmd_中止_Click(sender As Object, e As EventArgs) Handles Cmd_中止.Click
        Me.Close()
    End Sub

    Private Sub OptL2_CheckedChanged(sender As Object, e As EventArgs) Handles OptL2.CheckedChanged
        ' OptD2 is enabled only for name-based layers, since only there does the name carry an
        ' instance number after "-".
        If OptL2.Checked = True Then
            OptD2.Enabled = True
            TZokusei.Enabled = False
            TConfig.Enabled = False
        End If
    End Sub

    Private Sub OptL3_CheckedChanged(sender As Object, e As EventArgs) Handles OptL3.CheckedChanged
        If OptL3.Checked = True Then
            OptD2.Enabled = False
            TZokusei.Enabled = True
            TConfig.Enabled = False
        End If
    End Sub

    Private Sub OptL4_CheckedChanged(sender As Object, e As EventArgs) Handles OptL4.CheckedChanged
        If OptL4.Checked = True Then
            OptD2.Enabled = False
            TZokusei.Enabled = False
            TConfig.Enabled = True
        End If
    End Sub

    Private Function AddLayer(ByVal pLayerBaseName As String) As Boolean

        AddLayer = True

        ' The same name transform LayerChange uses for the assignment, so the layer made here is
        ' the one assigned afterwards.
        pLayerBaseName = AddCheckCongfingName(pLayerBaseName)

        ' A layer that already exists is reused, not duplicated.
        If pLayerMgr.GetLayer(pLayerBaseName) Is Nothing Then
            AddLayer = pLayerMgr.AddLayer(pLayerBaseName, "", 0, 0, 0)
        Else
            AddLayer = False
        End If
    End Function

    Private Function AddCheckCongfingName(ByVal pLayerBaseName As String) As String
        Dim pLayerName As String

        pLayerName = pLayerBaseName

        If OptD2.Checked = True Then
            ' Replaces the last "-" with "_", so "Bolt-3" becomes "Bolt_3".
            pLayerName = Strings.Left(pLayerBaseName, InStrRev(pLayerBaseName, "-") - 1) + "_" + Strings.Right(pLayerBaseName, Len(pLayerBaseName) - InStrRev(pLayerBaseName, "-"))
        End If

        If CheckBox2.Checked = True Then
            ' An active configuration "Default" turns "Bolt_3" into "Bolt_3_Default".
            pLayerName = pLayerName + "_" + ActiveConfigName
        End If

        AddCheckCongfingName = pLayerName

    End Function


    Private Sub SaveIni()
        ' Both keys sit in the Option section of SetDefault.ini next to the program, the same file
        ' and keys the Load handler reads back.
        INISetting.WriteValueString("Option", "Properties", TZokusei.Text, My.Application.Info.DirectoryPath + "\SetDefault.ini")
        INISetting.WriteValueString("Option", "Configuration", TConfig.Text, My.Application.Info.DirectoryPath + "\SetDefault.ini")


    End Sub

    Private Sub DistributeLayerForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TZokusei.Text = INISetting.GetIniString("Option", "Properties", My.Application.Info.DirectoryPath + "\SetDefault.ini")

        TConfig.Text = INISetting.GetIniString("Option", "Configuration", My.Application.Info.DirectoryPath + "\SetDefault.ini")


    End Sub
End Class
