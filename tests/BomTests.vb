Imports NestSw
Imports SolidWorks.Interop.sldworks

''' <summary>Bills of materials and the pieces of the chain run: Stückliste Einfügen,
''' Stückliste mit Ansichten verbinden.</summary>
Public Class BomTests
    Private Drawing As IDrawingDoc
    Private Template As String

    ''' <summary>The test drawing with a tree feature, a BOM of Ansicht4 on Blatt2, Ansicht2 showing
    ''' the configuration Lang, and a BOM template file.</summary>
    Private Function Start() As FormNest01
        NewWorkDir()
        Dim form = ShowForm()
        Drawing = NewDrawing()
        Dim notes As New Feature(Drawing, "Anmerkungen", "CommentsFolder")
        Views()(3).InsertBomTable4(False, 0.1, 0.1, 1, 1, "Standard", "alt.sldbomtbt", False, 1, False)
        Views()(1).ReferencedConfiguration = "Lang"
        Template = IO.Path.Combine(Environment.CurrentDirectory, "bom-standard.sldbomtbt")
        IO.File.WriteAllText(Template, "")
        Return form
    End Function

    Private Function Views() As List(Of IView)
        Return Drawing.Sheets.SelectMany(Function(s) s.Views).ToList
    End Function

    Private Function Options(anchor As String, delete As String) As String()
        Return {"Ankerpunkt verwenden÷" & anchor & "÷ .", "Pos-X÷0.5÷ .", "Pos-Y÷0,25÷ .", "AnchorType÷3÷ .", "Stückliste Type÷1÷ .", "Configuration÷Ansicht÷ .",
                "TableTemplate÷" & Template & "÷ .", "Hidden÷False÷ .", "Nummerierung÷1÷ .", "Detaillierte Schnittliste÷False÷ .", "Baugruppenanordnung folgen÷True÷ .",
                "Als eine Positionsnummer anzeigen÷False÷ .", "Vorhandene Stückliste löschen÷" & delete & "÷ .", "Bereich÷Dokument÷ .", "Alle Ansichte÷True÷ .",
                "AnchorX÷Width-0.01÷ .", "AnchorY÷Height*0.95÷ ."}
    End Function

    ' A BOM of the selected view's model and configuration at its place on the sheet
    ' (fractions of the sheet size), linked to the views of the same model and configuration on
    ' every sheet.
    <Fact>
    Public Sub InsertPositionedBomAndLinkViews()
        Dim form = Start()
        Drawing.SelectionManager.Add(12, Views()(0))
        RunCommand(form, Drawing, "StueckListeEin", "Stückliste Einfügen", Options("False", "False"))
        Dim table = Drawing.Sheet("Blatt1").Tables.Single
        Assert.Equal({0.21, 0.07425}, table.Position.Select(Function(v) Math.Round(v, 6)))
        Assert.Equal({"False 3 1 1 Standard False", Template}, {String.Join(" ", table.Anchored, table.AnchorType, table.BomType, table.Numbering, table.Configuration, table.DetailedCutList), table.Template})
        Assert.True(table.BomFeature.FollowAssemblyOrder2)
        Assert.False(table.BomFeature.DisplayAsOneItem)
        Dim name = table.BomFeature.Name
        Assert.Equal({name, "", name, name}, Views.Select(Function(v) v.KeepLinkedToBOMName))
        Assert.Single(Drawing.Sheet("Blatt2").Tables)
        form.Dispose()
    End Sub

    ' An anchored table goes to the sheet's BOM anchor at the point AnchorX/AnchorY give.
    <Fact>
    Public Sub InsertAnchoredBom()
        Dim form = Start()
        Drawing.SelectionManager.Add(12, Views()(0))
        RunCommand(form, Drawing, "StueckListeEin", "Stückliste Einfügen", Options("True", "False"))
        Dim table = Drawing.Sheet("Blatt1").Tables.Single
        Assert.True(table.Anchored)
        Assert.Equal(3, table.AnchorType)
        Assert.Equal({0.41, 0.28215}, CType(Drawing.Sheet("Blatt1").TableAnchor(2).Position, Double()).Select(Function(v) Math.Round(v, 6)))
        form.Dispose()
    End Sub

    ' "Vorhandene Stückliste löschen" removes the existing BOMs first.
    <Fact>
    Public Sub InsertBomDeletesExistingOnes()
        Dim form = Start()
        Drawing.SelectionManager.Add(12, Views()(0))
        RunCommand(form, Drawing, "StueckListeEin", "Stückliste Einfügen", Options("False", "True"))
        Assert.Empty(Drawing.Sheet("Blatt2").Tables)
        Assert.Single(Drawing.Sheet("Blatt1").Tables)
        Assert.Equal({"CommentsFolder", "BomFeat"}, Drawing.Features.Select(Function(f) f.GetTypeName))
        form.Dispose()
    End Sub

    ' A BOM that cannot be deleted is logged and stepped over; the new one is still inserted.
    <Fact>
    Public Sub InsertBomStepsOverUndeletableOne()
        Dim form = Start()
        Drawing.Features.Last.Deletable = False
        Drawing.SelectionManager.Add(12, Views()(0))
        Dim log = RunCommand(form, Drawing, "StueckListeEin", "Stückliste Einfügen", Options("False", "True"))
        Assert.Single(Drawing.Sheet("Blatt2").Tables)
        Assert.Single(Drawing.Sheet("Blatt1").Tables)
        Assert.Single(log.Where(Function(l) l.StartsWith("Stückliste nicht gelöscht")))
        form.Dispose()
    End Sub

    ' Stückliste Einfügen needs a selected view: without one it says so and inserts nothing.
    <Fact>
    Public Sub InsertBomNeedsASelectedView()
        Dim form = Start()
        Using answers As New ModalAnswers
            RunCommand(form, Drawing, "StueckListeEin", "Stückliste Einfügen", Options("False", "True"))
            Assert.Equal({"Es muss ein Ansicht gewählt sein!!! "}, answers.Texts)
        End Using
        Assert.False(New SldWorks().CommandInProgress)
        Assert.Empty(Drawing.Sheet("Blatt1").Tables)
        Assert.Single(Drawing.Sheet("Blatt2").Tables)
        form.Dispose()
    End Sub

    ' The views collected by Bereich are linked to the selected BOM, picked as feature or as
    ' table, and the picked table stays; the sheet is restored.
    <Fact>
    Public Sub LinkViewsToSelectedBom()
        Dim form = Start()
        Dim bom = Drawing.Sheet("Blatt2").Tables.Single.BomFeature
        Drawing.SelectionManager.Add(97, bom)
        RunCommand(form, Drawing, "AnsichteAnStueckliste", "Stückliste mit Ansichten verbinden", "Bereich÷Dokument÷ .")
        Assert.Equal({bom.Name, bom.Name, "", bom.Name}, Views.Select(Function(v) v.KeepLinkedToBOMName))
        Assert.Equal("Blatt1", Drawing.CurrentSheet.Name)
        SetField(form, "strBomName", "-x-")
        Drawing.SelectionManager.Add(98, bom.Table)
        RunCommand(form, Drawing, "AnsichteAnStueckliste", "Stückliste mit Ansichten verbinden", "Bereich÷Dokument÷ .")
        Assert.Same(bom, Drawing.Sheet("Blatt2").Tables.Single.BomFeature)
        form.Dispose()
    End Sub

    ' The commands of a chain come in Sort order as numbers (Sort 10 after 5), as the run and
    ' the tree read them.
    <Fact>
    Public Sub CommandsReadInNumericSortOrder()
        NewWorkDir()
        Dim form = ShowForm()
        Dim chain = AddChain("Kette", "Yes", "Yes", "Yes")
        SetField(form, "MakroKetteNamePub", chain)
        For Each commandName In {"Dokument Einblenden Alles", "Dokument ausblenden einblenden"}
            CallPrivate(form, "BefehlInsert", chain, commandName, New String() {"Einblenden Alles÷True÷ ."}, New String() {"True÷ ja"}, New String() {"Yes", "Yes", "Yes"})
        Next
        Dim commands = CType(CallPrivate(form, "ArrayFillAlles", "Data Source=NestSwData.db;Version=3", "tblMakroKetteCommand", "CommandName", "MakroKetteName", chain, "-x-", "-x-", "Sort"), String())
        Assert.Equal({"Dokument Einblenden Alles", "Dokument ausblenden einblenden"}, commands)
        form.Dispose()
    End Sub
End Class
