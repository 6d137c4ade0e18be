Imports NestSw
Imports SolidWorks.Interop.sldworks

''' <summary>Drawing views and sheets: view collection, Ansicht bereinigen, Tangentiale Kante,
''' Zeichnung Struktur, Blatt einstellen.</summary>
Public Class DrawingTests
    Private Shared Function View(drawing As IDrawingDoc, name As String) As IView
        Return drawing.Sheets.SelectMany(Function(s) s.Views).Single(Function(v) v.Name = name)
    End Function

    ' GetViewsArray: "Ansicht" takes the selected views, "Blatt" the visible views of the current
    ' sheet, "Dokument" the visible views of every sheet, each with its sheet's name, past a
    ' sheet without views.
    <Fact>
    Public Sub ViewsCollectedByBereich()
        NewWorkDir()
        Dim form = ShowForm()
        Dim drawing = NewDrawing()
        Dim empty As New ISheet(drawing, "Leer")
        drawing.Sheets.Remove(empty)
        drawing.Sheets.Insert(1, empty)
        Activate(drawing)
        CallPrivate(form, "ActivatedDoc", GetField(form, "lstNestSw"))
        Dim collected = Function(bereich As String)
                            CallPrivate(form, "GetViewsArray", bereich)
                            Dim views = CType(GetField(form, "ArrViews"), IView())
                            Dim sheets = CType(GetField(form, "strBlatt"), String())
                            Return views.Select(Function(v, i) sheets(i) & "/" & v.Name).ToList
                        End Function
        drawing.SelectionManager.Add(12, View(drawing, "Ansicht2"))
        Assert.Equal({"Blatt1/Ansicht2"}, collected("Ansicht"))
        Assert.Equal({"Blatt1/Ansicht1", "Blatt1/Ansicht2"}, collected("Blatt"))
        Assert.Equal({"Blatt1/Ansicht1", "Blatt1/Ansicht2", "Blatt2/Ansicht4"}, collected("Dokument"))
        Assert.Equal("Blatt1", GetField(form, "strBlattAkt"))
        form.Dispose()
    End Sub

    ' "True" for both deletes every centre mark and line in the views of the current sheet
    ' and returns to that sheet; the other sheet keeps its own.
    <Fact>
    Public Sub CleanViewDeletesCentreMarksAndLines()
        NewWorkDir()
        Dim form = ShowForm()
        Dim drawing = NewDrawing()
        For Each name In {"Ansicht1", "Ansicht2", "Ansicht4"}
            Dim mark As New ICenterMark(View(drawing, name), False)
            Dim line As New ICenterLine(View(drawing, name), True)
        Next
        RunCommand(form, drawing, "AnsichtBereinigen", "Ansicht bereinigen", "Mittelkreuze÷True÷ .", "Mittellinie÷True÷ .", "Bereich÷Blatt÷ .")
        Assert.Empty(View(drawing, "Ansicht1").CenterMarks)
        Assert.Empty(View(drawing, "Ansicht1").CenterLines)
        Assert.Empty(View(drawing, "Ansicht2").CenterMarks)
        Assert.Single(View(drawing, "Ansicht4").CenterMarks)
        Assert.Single(View(drawing, "Ansicht4").CenterLines)
        Assert.Equal("Blatt1", drawing.CurrentSheet.Name)
        form.Dispose()
    End Sub

    ' "Ungebundene" (the built-in default): only detached centre marks and lines go.
    <Fact>
    Public Sub CleanViewUngebundeneDeletesOnlyDetached()
        NewWorkDir()
        Dim form = ShowForm()
        Dim drawing = NewDrawing()
        Dim view1 = View(drawing, "Ansicht1")
        Dim boundMark As New ICenterMark(view1, False), looseMark As New ICenterMark(view1, True)
        Dim boundLine As New ICenterLine(view1, False), looseLine As New ICenterLine(view1, True)
        Dim log = RunCommand(form, drawing, "AnsichtBereinigen", "Ansicht bereinigen", "Mittelkreuze÷Ungebundene÷ .", "Mittellinie÷Ungebundene÷ .", "Bereich÷Blatt÷ .")
        Assert.DoesNotContain(log, Function(l) l.StartsWith("AnsichtBereinigen: ::"))
        Assert.Equal({boundMark}, view1.CenterMarks)
        Assert.Equal({boundLine}, view1.CenterLines)
        form.Dispose()
    End Sub

    ' The document's tangent-edge line style and each collected view's tangent-edge display.
    <Fact>
    Public Sub TangentEdgesSetOnDocumentAndViews()
        NewWorkDir()
        Dim form = ShowForm()
        Dim drawing = NewDrawing()
        RunCommand(form, drawing, "AnsichtTangentialeKante", "Ansicht Tangentiale Kante", "KantenTyp÷2÷ .", "LinieTyp÷3÷ .", "Bereich÷Dokument÷ .")
        Assert.Equal(3, drawing.IntegerPreferences(1))
        Assert.Equal({2, 2, 0, 2}, drawing.Sheets.SelectMany(Function(s) s.Views).Select(Function(v) v.TangentEdges))
        Assert.Equal("Blatt1", drawing.CurrentSheet.Name)
        form.Dispose()
    End Sub

    ' One line per visible view: sheet, view, linked BOM, model, configuration, display state.
    <Fact>
    Public Sub StructureListsEachVisibleView()
        NewWorkDir()
        Dim form = ShowForm()
        Dim drawing = NewDrawing()
        View(drawing, "Ansicht2").KeepLinkedToBOM = True
        View(drawing, "Ansicht2").KeepLinkedToBOMName = "Stückliste1"
        View(drawing, "Ansicht2").DisplayState = "Anzeigestatus-1"
        Dim log = RunCommand(form, drawing, "BlattAnsichtStueckliste", "Dokument Zeichnung Struktur", "Bereich÷Blatt÷ .")
        Dim row = Function(fields As String()) String.Concat(fields.Select(Function(f) String.Format("    {0,40}", f)))
        Dim rows = log.SkipWhile(Function(l) l <> " ").Skip(1).TakeWhile(Function(l) l <> " ").ToList
        Assert.Equal({row({"Blatt1", "Ansicht1", "  -  ", "Welle.SLDPRT", "Standard", ""}), row({"Blatt1", "Ansicht2", "Stückliste1", "Welle.SLDPRT", "Standard", "Anzeigestatus-1"})}, rows)
        form.Dispose()
    End Sub

    ' A3 at 1:10 becomes A4 with a new template; sheet and view scales step by the size
    ' difference (10 -> 50), and view positions keep their place relative to the sheet.
    <Fact>
    Public Sub SheetSetupChangesSizeTemplateAndScales()
        NewWorkDir()
        Dim form = ShowForm()
        Dim drawing = NewDrawing()
        Dim template = IO.Path.Combine(Environment.CurrentDirectory, "a4 - din.slddrt")
        IO.File.WriteAllText(template, "")
        View(drawing, "Ansicht1").Position = New Double() {0.21, 0.099}
        RunCommand(form, drawing, "SheetSetup", "Dokument Blatt einstellen", "Blattname÷0~0÷ .", "Blatt Grosse÷4÷ .", "Vorlage Grosse÷100÷ .",
                   "Blatt Vorlage÷" & template & "÷ .", "Blattmaßstab anpassen÷True÷ .", "Ansichtmaßstab anpassen÷True÷ .", "Bereich÷Blatt÷ .")
        Dim sheet = drawing.Sheet("Blatt1")
        Assert.Equal({6.0, 6, 1, 50, 1, 0.297, 0.21, 1}, CType(sheet.GetProperties2, Double()))
        Assert.Equal(template, sheet.GetTemplateName)
        Assert.Equal(1, sheet.TemplateReloads)
        Assert.Equal({1.0, 50}, CType(View(drawing, "Ansicht1").ScaleRatio, Double()))
        Dim position = CType(View(drawing, "Ansicht1").Position, Double())
        Assert.Equal(0.1485, position(0), 6)
        Assert.Equal(0.07, position(1), 6)
        Assert.Equal({1.0, 10}, CType(View(drawing, "Ansicht4").ScaleRatio, Double()))
        form.Dispose()
    End Sub

    ' "100" keeps a user-defined paper with its size; scales of 500 and more step from the
    ' last entry of the table, each view from its own scale.
    <Fact>
    Public Sub SheetSetupKeepsUserSizeAndStepsLargeScales()
        NewWorkDir()
        Dim form = ShowForm()
        Dim drawing = NewDrawing()
        drawing.Sheet("Blatt1").SetProperties2(12, 12, 1, 500, True, 0.5, 0.3, True)
        View(drawing, "Ansicht2").ScaleRatio = New Double() {1, 500}
        drawing.SelectionManager.Add(12, View(drawing, "Ansicht1"))
        drawing.SelectionManager.Add(12, View(drawing, "Ansicht2"))
        RunCommand(form, drawing, "SheetSetup", "Dokument Blatt einstellen", "Blattname÷0~0÷ .", "Blatt Grosse÷100÷ .", "Vorlage Grosse÷100÷ .",
                   "Blatt Vorlage÷0~0÷ .", "Blattmaßstab anpassen÷Vergr÷ .", "Ansichtmaßstab anpassen÷Verkl÷ .", "Bereich÷Ansicht÷ .")
        Assert.Equal({12.0, 12, 1, 200, 1, 0.5, 0.3, 1}, CType(drawing.Sheet("Blatt1").GetProperties2, Double()))
        Assert.Equal({1.0, 20}, CType(View(drawing, "Ansicht1").ScaleRatio, Double()))
        Assert.Equal({1.0, 500}, CType(View(drawing, "Ansicht2").ScaleRatio, Double()))
        form.Dispose()
    End Sub

    ' A template path that does not exist stops the command with its message; the sheet stays.
    <Fact>
    Public Sub SheetSetupRefusesMissingTemplate()
        NewWorkDir()
        Dim form = ShowForm()
        Dim drawing = NewDrawing()
        Using answers As New ModalAnswers
            RunCommand(form, drawing, "SheetSetup", "Dokument Blatt einstellen", "Blattname÷Neu÷ .", "Blatt Grosse÷0÷ .", "Blatt Vorlage÷C:\fehlt\a0.slddrt÷ .")
            Assert.Equal({"strVorlage existiert nicht!!!   C:\fehlt\a0.slddrt"}, answers.Texts)
        End Using
        Assert.Equal({8.0, 8, 1, 10, 1, 0.42, 0.297, 1}, CType(drawing.Sheets(0).GetProperties2, Double()))
        Assert.Equal("Blatt1", drawing.Sheets(0).Name)
        form.Dispose()
    End Sub
End Class
