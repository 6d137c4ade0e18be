Imports NestSw

''' <summary>The chain editor: tree, node panels, saving on leave and the tree menu.</summary>
Public Class EditorTests
    Private Chain As String
    Private Text1 As String
    Private Tol As String

    ''' <summary>A chain with two commands and their options, opened in the editor by "Makro anpassen".</summary>
    Private Function OpenEditor() As FormNest01
        NewWorkDir()
        Chain = AddChain("Bemaßen", "No", "No", "Yes", 4)
        Text1 = AddCommand(Chain, "Bemaßung Text", 5, "Prefix÷<MOD-DIAM>÷ .", "Suffix÷0~0÷ .")
        Tol = AddCommand(Chain, "Bemaßung Toleranz", 10, "Toleranz Typ÷2÷ .")
        Dim form = ShowForm()
        ChainMenu(form, Chain, "Makro anpassen")
        Return form
    End Function

    Private Shared Function Tree(form As FormNest01) As TreeView
        Return CType(GetField(form, "TreeViewMKPub"), TreeView)
    End Function

    Private Shared Function Box(form As FormNest01, name As String) As Control
        Return CType(GetField(form, "flpNestSw"), FlowLayoutPanel).Controls.Find(name, True).Single
    End Function

    Private Shared Sub TreeMenu(form As FormNest01, item As String)
        CallPrivate(form, "ContextMenuStripTree_ItemClicked", Nothing, New ToolStripItemClickedEventArgs(New ToolStripMenuItem(item)))
    End Sub

    ' The tree shows the chain, its commands in Sort order and their options; the chain
    ' panel saves text and a double-clicked flag on leave; a new Sort reorders the commands.
    <Fact>
    Public Sub EditorShowsTreeAndSavesEdits()
        Dim form = OpenEditor()
        Dim root = Tree(form).Nodes.Cast(Of TreeNode).Single
        Dim id = Chain.Split(" "c)(1)
        Assert.Equal(id & "÷" & Chain & "÷Bemaßen÷No÷No÷Yes÷4", root.Text)
        Assert.Equal({"Bemaßung Text", "Bemaßung Toleranz"}, root.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text.Split("÷"c)(3)))
        Assert.Equal({"0.0", "0.1"}, root.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text.Split("÷"c)(0)))
        Assert.EndsWith("÷Prefix÷<MOD-DIAM>÷ .", root.Nodes(0).Nodes(0).Text)
        Assert.True(root.Nodes(0).IsExpanded)

        Tree(form).SelectedNode = root
        Dim text = Box(form, "MakroKetteText")
        text.Text = "Bemaßen neu"
        Raise(text, "OnLeave")
        Dim prt = Box(form, "SldPrt")
        Raise(prt, "OnDoubleClick")
        Assert.Equal("Yes", prt.Text)
        Raise(prt, "OnLeave")
        Assert.Equal({"Bemaßen neu", "Yes"}, Sql("SELECT MakroKetteText, SldPrt FROM tblMakroKette").Single.Select(Function(v) CStr(v)))
        Assert.Equal(id & "÷" & Chain & "÷Bemaßen neu÷Yes÷No÷Yes÷4", root.Text)

        Tree(form).SelectedNode = root.Nodes(1)
        Assert.True(text.IsDisposed)
        Dim sort = Box(form, "Sort")
        sort.Text = "1"
        Raise(sort, "OnLeave")
        Assert.Equal({"Bemaßung Toleranz", "Bemaßung Text"}, Tree(form).Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text.Split("÷"c)(3)))
        form.Dispose()
    End Sub

    ' The free entry of an option refuses "÷" and "0~0" with its message; an allowed value is
    ' stored by the option's ID and shown in its node.
    <Fact>
    Public Sub OptionEntryRefusesSeparatorsAndStoresValues()
        Dim form = OpenEditor()
        Dim prefix = Tree(form).Nodes(0).Nodes(0).Nodes(0)
        Using answers As New ModalAnswers
            Tree(form).SelectedNode = prefix
        End Using
        Dim optionId = prefix.Text.Split("÷"c)(1)
        For Each refused In {"a÷b", "0~0"}
            Using answers As New ModalAnswers
                CallPrivate(form, "TxtSaveAfterChange", New TextBox With {.Name = "txtEingabe", .Text = refused}, EventArgs.Empty)
                Assert.Equal({"Zeichnen '÷' und '0~0' sind nicht zulässig!"}, answers.Texts)
            End Using
        Next
        Assert.Equal("<MOD-DIAM>", Sql("SELECT EnumWert FROM tblMakroKetteCommandEnum WHERE ID = @p0", optionId).Single()(0))
        CallPrivate(form, "TxtSaveAfterChange", New TextBox With {.Name = "txtEingabe", .Text = "M"}, EventArgs.Empty)
        Assert.Equal("M", Sql("SELECT EnumWert FROM tblMakroKetteCommandEnum WHERE ID = @p0", optionId).Single()(0))
        Assert.EndsWith("÷Prefix÷M÷ +", prefix.Text)
        form.Dispose()
    End Sub

    ' A choice double-clicked in the option's list is stored under that option's ID only. With
    ' the expiry check in force the list starts empty, so the test puts the choice in it.
    <Fact>
    Public Sub ListChoiceStoredByOptionId()
        Dim form = OpenEditor()
        Dim suffix = Tree(form).Nodes(0).Nodes(0).Nodes(1)
        Using answers As New ModalAnswers
            Tree(form).SelectedNode = suffix
            Assert.Contains("Expiry date: 01.08.2024. 'kontakt@mail.example'", answers.Texts)
        End Using
        Dim list = CType(Box(form, "LstEnumWert"), ListBox)
        Assert.Empty(list.Items)
        list.Items.Add("mm÷ Millimeter")
        list.SelectedIndex = 0
        Raise(list, "OnDoubleClick")
        Assert.Equal({"Prefix=<MOD-DIAM>", "Suffix=mm", "Toleranz Typ=2"}, Sql("SELECT Enum || '=' || EnumWert FROM tblMakroKetteCommandEnum ORDER BY ID").Select(Function(r) CStr(r(0))))
        Assert.EndsWith("÷Suffix÷mm÷ +", suffix.Text)
        form.Dispose()
    End Sub

    ' "Befehl löschen" on a command removes it and its own options; the other command keeps its.
    <Fact>
    Public Sub DeleteCommandRemovesOnlyItsOptions()
        Dim form = OpenEditor()
        Tree(form).SelectedNode = Tree(form).Nodes(0).Nodes(0)
        TreeMenu(form, "Befehl löschen")
        Assert.Equal({Tol}, Sql("SELECT MacCom FROM tblMakroKetteCommand").Select(Function(r) CStr(r(0))))
        Assert.Equal({Tol}, Sql("SELECT MaccComm FROM tblMakroKetteCommandEnum").Select(Function(r) CStr(r(0))))
        Assert.Equal({"Bemaßung Toleranz"}, Tree(form).Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text.Split("÷"c)(3)))
        form.Dispose()
    End Sub

    ' "Befehl einfügen" lists the 18 commands; a double-click adds the command at the end of the
    ' chain (its options stop at the expiry check today, so it comes without options).
    <Fact>
    Public Sub InsertCommandAddsItAtTheEnd()
        Dim form = OpenEditor()
        Tree(form).SelectedNode = Tree(form).Nodes(0)
        TreeMenu(form, "Befehl einfügen")
        Dim list = CType(Box(form, "LstBefehls"), ListBox)
        Assert.Equal(18, list.Items.Count)
        list.SelectedItem = "Dokument Einblenden Alles"
        Using answers As New ModalAnswers
            Raise(list, "OnDoubleClick")
            Assert.Equal({"Expiry date: 01.08.2024. 'kontakt@mail.example'", "Arrays to Insert stimmen nicht!!!"}, answers.Texts)
        End Using
        Dim added = Sql("SELECT CommandName, Sort FROM tblMakroKetteCommand WHERE MakroKetteName = @p0 ORDER BY Sort", Chain).Last
        Assert.Equal({"Dokument Einblenden Alles", "15"}, added.Select(Function(v) CStr(v)))
        form.Dispose()
    End Sub
End Class
