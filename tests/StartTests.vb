Imports NestSw

Public Class StartTests
    ' The window opens after the expiry notice and lists the chains from the database, each
    ' in the group of its SldPrt/SldAsm/SldDrw mix, with its command options as tooltip (chain 1's
    ' tooltip does not take chain 10's).
    <Fact>
    Public Sub LoadListsChainsInTheirGroups()
        NewWorkDir()
        Dim prt = AddChain("Teil Eigenschaften", "Yes", "No", "No")
        Dim drw = AddChain("Zeichnung bemaßen", "No", "No", "Yes")
        Dim all = AddChain("Alle Dokumente", "Yes", "Yes", "Yes")
        Dim prtDrw = AddChain("Teil und Zeichnung", "Yes", "No", "Yes")
        AddCommand(prt, "Dokument Eigenschaften", 5, "Eigenschaften Name÷Material÷ .")
        AddCommand(prt & "0", "Bemaßung Text", 5, "Prefix÷P10÷ ")
        Dim answers As New ModalAnswers
        Dim form = ShowForm(answers)
        answers.Dispose()
        Assert.Contains(answers.Texts, Function(t) t.StartsWith("Expiry date: 01.08.2024."))

        Dim groups = CType(GetField(form, "flpNestSw"), FlowLayoutPanel).Controls.OfType(Of FlowLayoutPanel).ToList
        ' Groups in order: part, part+assembly, assembly, assembly+drawing, drawing, drawing+part, all three.
        Assert.Equal(7, groups.Count)
        Dim inGroup = Function(group As Integer) groups(group).Controls.OfType(Of Button).Where(Function(b) b.Name IsNot Nothing).Select(Function(b) b.Name & "=" & b.Text).ToList
        Assert.Equal({prt & "=Teil Eigenschaften"}, inGroup(0))
        Assert.Equal({drw & "=Zeichnung bemaßen"}, inGroup(4))
        Assert.Equal({prtDrw & "=Teil und Zeichnung"}, inGroup(5))
        Assert.Equal({all & "=Alle Dokumente"}, inGroup(6))
        Dim tips = CType(GetField(form, "ToolTip1"), ToolTip)
        Dim button = groups(0).Controls.OfType(Of Button).First
        Assert.Equal("Dokument Eigenschaften  -  Eigenschaften Name  -  Material  -   .", tips.GetToolTip(button))
        form.Dispose()
    End Sub
End Class
