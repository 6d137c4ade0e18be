Imports NestSw
Imports SolidWorks.Interop.sldworks

''' <summary>Document commands: Einblenden Alles, ausblenden einblenden, Anzeigestatus Normteile,
''' ExcludeFromCutList, Eigenschaften, Eigenschaften aus Tabelle.</summary>
Public Class DocumentTests
    ''' <summary>The part Welle with the configurations Standard (active), Lang (derived) and Kurz.</summary>
    Private Shared Function NewPart() As ModelDoc2
        Dim part As New ModelDoc2("C:\Konstruktion\Welle.SLDPRT", 1)
        Dim standard As New Configuration(part, "Standard")
        Dim lang As New Configuration(part, "Lang", True)
        Dim kurz As New Configuration(part, "Kurz")
        Return part
    End Function

    Private Shared Function Props(doc As IModelDoc2, config As String) As Dictionary(Of String, String)
        Return doc.Extension.CustomPropertyManager(config).Values
    End Function

    ' "Einblenden Alles" sets toggle 198 (to the negation of the option, as coded) and rebuilds.
    <Fact>
    Public Sub DisplayAllTypesSetsToggle()
        NewWorkDir()
        Dim form = ShowForm()
        Dim part = NewPart()
        RunCommand(form, part, "DisplayAllTypes", "Dokument Einblenden Alles", "Einblenden Alles÷False÷ .")
        Assert.True(part.Toggles(198))
        Assert.Equal(1, part.RebuildCount)
        form.Dispose()
    End Sub

    ' Each row sets the toggle named by its third field; "0~0" leaves one as it is.
    <Fact>
    Public Sub SetDisplaySetsTogglesFromRows()
        NewWorkDir()
        Dim form = ShowForm()
        Dim part = NewPart()
        part.Toggles(7) = True
        RunCommand(form, part, "SetDisplay", "Dokument ausblenden einblenden", "Ebenen÷True÷575", "Skizzen÷False÷197", "Achsen÷0~0÷7")
        Assert.Equal({"197=False", "198=False", "575=True", "7=True"}, part.Toggles.Select(Function(t) t.Key & "=" & t.Value).OrderBy(Function(t) t))
        form.Dispose()
    End Sub

    ' Three display states replace the old ones: all components shown, patterned standard
    ' parts hidden, all standard parts (toolbox or IsFastener "1") hidden; the sub-assembly
    ' follows, a component without a loaded model counts as a plain part, and the chosen state is
    ' applied.
    <Fact>
    Public Sub DisplayStatesForStandardParts()
        NewWorkDir()
        Dim form = ShowForm()
        Dim asm As New IAssemblyDoc("C:\Konstruktion\Getriebe.SLDASM")
        Dim config As New Configuration(asm, "Standard") With {.ActiveDisplayState = "Alt"}
        config.DisplayStates.AddRange({"Alt", "Anzeigestatus-1"})
        config.RootComponent = New Component2(Nothing, "Getriebe", asm)
        Dim part = Function(name As String, toolbox As Integer)
                       Dim doc As New ModelDoc2("C:\Konstruktion\" & name & ".SLDPRT", 1)
                       doc.Extension.ToolboxPartType = toolbox
                       Return doc
                   End Function
        Dim welle As New Component2(config.RootComponent, "Welle-1", part("Welle", 0))
        welle.HiddenIn.Add("Alle")
        Dim muster As New Component2(config.RootComponent, "Schraube-1", part("Schraube", 1)) With {.IsPatternInstance = True}
        Dim schraube As New Component2(config.RootComponent, "Mutter-1", part("Mutter", 2))
        Dim stift As New Component2(config.RootComponent, "Stift-1", part("Stift", 0))
        stift.ModelDoc.DocumentProperties.Add3("IsFastener", 30, "1", 0)
        Dim lager As New Component2(config.RootComponent, "Lager-1", New IAssemblyDoc("C:\Konstruktion\Lager.SLDASM"))
        Dim deckel As New Component2(config.RootComponent, "Deckel-1", part("Deckel", 1)) With {.Suppressed = True}
        Dim leicht As New Component2(config.RootComponent, "Leicht-1", Nothing)
        leicht.HiddenIn.Add("Alle")
        RunCommand(form, asm, "AnzeigestatusNormteile", "Dokument Anzeigestatus Normteile", "Andere Anzeigestatus löschen÷True÷ .", "Unterbaugruppe bearbeiten÷False÷ .",
                   "IsFastener÷True÷ .", "Anzeigestatus 1÷Alle÷ .", "Anzeigestatus 2÷Ohne Muster÷ .", "Anzeigestatus 3÷Ohne Normteile÷ .", "Anzeigestatus Aktiv÷2÷ .")
        Assert.Equal({"Alle", "Ohne Muster", "Ohne Normteile"}, config.DisplayStates)
        Assert.Equal("Ohne Muster", config.ActiveDisplayState)
        Assert.Empty(welle.HiddenIn)
        Assert.Equal({"Ohne Muster", "Ohne Normteile"}, muster.HiddenIn.OrderBy(Function(s) s))
        Assert.Equal({"Ohne Normteile"}, schraube.HiddenIn)
        Assert.Equal({"Ohne Normteile"}, stift.HiddenIn)
        Assert.Empty(lager.HiddenIn)
        Assert.Equal("Ohne Normteile", lager.ReferencedDisplayState2)
        Assert.Empty(deckel.HiddenIn)
        Assert.Empty(leicht.HiddenIn)
        form.Dispose()
    End Sub

    ' Slot 1 at "0~0" is not filled: the current state keeps its hidden parts, and the
    ' sub-assembly gets slot 2's state.
    <Fact>
    Public Sub DisplayStateSlotLeftOut()
        NewWorkDir()
        Dim form = ShowForm()
        Dim asm As New IAssemblyDoc("C:\Konstruktion\Getriebe.SLDASM")
        Dim config As New Configuration(asm, "Standard") With {.ActiveDisplayState = "Alt"}
        config.DisplayStates.Add("Alt")
        config.RootComponent = New Component2(Nothing, "Getriebe", asm)
        Dim welle As New Component2(config.RootComponent, "Welle-1", New ModelDoc2("C:\Konstruktion\Welle.SLDPRT", 1))
        welle.HiddenIn.Add("Alt")
        Dim lager As New Component2(config.RootComponent, "Lager-1", New IAssemblyDoc("C:\Konstruktion\Lager.SLDASM"))
        RunCommand(form, asm, "AnzeigestatusNormteile", "Dokument Anzeigestatus Normteile", "Andere Anzeigestatus löschen÷False÷ .", "Unterbaugruppe bearbeiten÷False÷ .",
                   "IsFastener÷False÷ .", "Anzeigestatus 1÷0~0÷ .", "Anzeigestatus 2÷Ohne Muster÷ .", "Anzeigestatus 3÷0~0÷ .", "Anzeigestatus Aktiv÷2÷ .")
        Assert.Equal({"Alt", "Ohne Muster"}, config.DisplayStates)
        Assert.Equal({"Alt"}, welle.HiddenIn)
        Assert.Equal("Ohne Muster", lager.ReferencedDisplayState2)
        form.Dispose()
    End Sub

    ' Anzeigestatus Normteile on a part: its display states are replaced by one.
    <Fact>
    Public Sub DisplayStatesOfAPart()
        NewWorkDir()
        Dim form = ShowForm()
        Dim part = NewPart()
        part.Configurations(0).DisplayStates.AddRange({"Alt", "Zwei"})
        RunCommand(form, part, "AnzeigestatusNormteile", "Dokument Anzeigestatus Normteile", "Anzeigestatus 1÷Alle÷ .", "Anzeigestatus 2÷0~0÷ .", "Anzeigestatus 3÷0~0÷ .")
        Assert.Equal({"Anzeigestatus1"}, part.Configurations(0).DisplayStates)
        form.Dispose()
    End Sub

    ' The cut-list folders with bodies are excluded, one without bodies is skipped, and the
    ' part is rebuilt.
    <Fact>
    Public Sub CutListFoldersExcluded()
        NewWorkDir()
        Dim form = ShowForm()
        Dim part = NewPart()
        Dim extrude As New Feature(part, "Linear austragen1", "Extrusion")
        Dim empty As New Feature(part, "Schnittliste0", "CutListFolder") With {.SpecificFeature = New BodyFolder}
        Dim folder1 As New Feature(part, "Schnittliste1", "CutListFolder") With {.SpecificFeature = New BodyFolder With {.BodyCount = 2}}
        Dim folder2 As New Feature(part, "Schnittliste2", "CutListFolder") With {.SpecificFeature = New BodyFolder With {.BodyCount = 1}}
        RunCommand(form, part, "ExcludeFromCutListe", "Dokument ExcludeFromCutList", "Keine÷0~0÷ .")
        Assert.Equal({False, False, True, True}, part.Features.Select(Function(f) f.ExcludeFromCutList))
        Assert.Equal(1, part.RebuildCount)
        form.Dispose()
    End Sub

    Private Shared ReadOnly NoTexts As String() = {"Text2÷0~0÷ .", "Wert2÷0~0÷ .", "Text3÷0~0÷ .", "Wert3÷0~0÷ .", "Text4÷0~0÷ .", "Wert4÷0~0÷ ."}

    ' One property from its text and value parts into the standard and derived configurations,
    ' each linked to its own configuration.
    <Fact>
    Public Sub PropertyIntoChosenConfigurations()
        NewWorkDir()
        Dim form = ShowForm()
        Dim part = NewPart()
        RunCommand(form, part, "Eigenschaften", "Dokument Eigenschaften", {"Konfiguration-Alle÷False÷ .", "Konfiguration-abgeleitete÷True÷ .", "Konfiguration-Benutzerdefiniert÷False÷ .",
                   "Konfiguration-Standard÷True÷ .", "Abgeleitete-StandardSM-FLAT-PATTERN÷False÷ .", "Konfigurationen÷0~0÷ .", "Eigenschaften Name÷Bezeichnung÷ .",
                   "DataTyp÷30÷ .", "Text1÷Welle aus ÷ .", "Wert1÷SW-Material÷ ."}.Concat(NoTexts).ToArray)
        Assert.Equal("Welle aus ""SW-Material@Standard@Welle.SLDPRT""", Props(part, "Standard")("Bezeichnung"))
        Assert.Equal("Welle aus ""SW-Material@Lang@Welle.SLDPRT""", Props(part, "Lang")("Bezeichnung"))
        Assert.Empty(Props(part, "Kurz"))
        Assert.Empty(Props(part, ""))
        form.Dispose()
    End Sub

    ' "AktKonf" takes the active configuration alone; named ones and "Benutzerdefiniert"
    ' (the document's own properties) add up; a drawing writes to the document.
    <Fact>
    Public Sub PropertyConfigurationChoices()
        NewWorkDir()
        Dim form = ShowForm()
        Dim part = NewPart()
        Dim run = Sub(doc As IModelDoc2, konfig As String, user As String, name As String)
                      RunCommand(form, doc, "Eigenschaften", "Dokument Eigenschaften", {"Konfiguration-Alle÷False÷ .", "Konfiguration-abgeleitete÷False÷ .", "Konfiguration-Benutzerdefiniert÷" & user & "÷ .",
                                 "Konfiguration-Standard÷False÷ .", "Abgeleitete-StandardSM-FLAT-PATTERN÷False÷ .", "Konfigurationen÷" & konfig & "÷ .", "Eigenschaften Name÷" & name & "÷ .",
                                 "DataTyp÷30÷ .", "Text1÷T÷ .", "Wert1÷0~0÷ ."}.Concat(NoTexts).ToArray)
                  End Sub
        part.ActiveConfigurationName = "Kurz"
        run(part, "AktKonf", "False", "A")
        Assert.Equal({"Kurz"}, part.Configurations.Where(Function(c) c.Properties.Values.ContainsKey("A")).Select(Function(c) c.Name))
        run(part, "Lang;Standard", "True", "B")
        Assert.Equal({"Standard", "Lang"}, part.Configurations.Where(Function(c) c.Properties.Values.ContainsKey("B")).Select(Function(c) c.Name))
        Assert.Equal("T", Props(part, "")("B"))
        Dim drawing = NewDrawing()
        run(drawing, "0~0", "False", "C")
        Assert.Equal("T", Props(drawing, "")("C"))
        form.Dispose()
    End Sub

    Private Shared Function TablePart(form As FormNest01) As ModelDoc2
        Dim settings = GetField(form, "Settings")
        settings.EigTblC_0 = "Bezeichnung÷30÷Welle"
        settings.EigTblC_1 = "Gewicht÷30÷SW-Mass"
        settings.EigTblC_2 = "÷30÷"
        Dim part = NewPart()
        Dim standard = Props(part, "Standard")
        standard("Bezeichnung") = "Alt"
        standard("Zusatz") = "x"
        Return part
    End Function

    ''' <summary>Table C into the standard and the derived configuration; "Werte überschreiben" and
    ''' "Andere Eigenschaften löschen" both as given, or both left out for Nothing.</summary>
    Private Shared Sub RunTable(form As FormNest01, part As ModelDoc2, overwriteAndDelete As String)
        Dim options = {"Konfiguration-Alle÷False÷ .", "Konfiguration-abgeleitete÷True÷ .", "Konfiguration-Benutzerdefiniert÷False÷ .",
                   "Konfiguration-Standard÷True÷ .", "Abgeleitete-StandardSM-FLAT-PATTERN÷False÷ .", "Konfigurationen÷0~0÷ .", "Tabellenname÷Tabelle C÷ ."}
        If overwriteAndDelete IsNot Nothing Then options = options.Concat({"Werte überschreiben÷" & overwriteAndDelete & "÷ .", "Andere Eigenschaften löschen÷" & overwriteAndDelete & "÷ ."}).ToArray
        RunCommand(form, part, "EigenschaftenAusTabelle", "Dokument Eigenschaften aus Tabelle", options)
    End Sub

    ' Table C into the standard configuration, keeping existing values and other properties
    ' (options left out count as False); the derived one, which has none, gets all, linked to itself.
    <Fact>
    Public Sub TablePropertiesKeepExistingValues()
        NewWorkDir()
        Dim form = ShowForm()
        Dim part = TablePart(form)
        RunTable(form, part, Nothing)
        Dim standard = Props(part, "Standard")
        Assert.Equal({"Alt", "x", """SW-Mass@Standard@Welle.SLDPRT"""}, {standard("Bezeichnung"), standard("Zusatz"), standard("Gewicht")})
        Assert.Equal(3, standard.Count)
        Assert.Equal({"Bezeichnung=Welle", "Gewicht=""SW-Mass@Lang@Welle.SLDPRT"""}, Props(part, "Lang").Select(Function(p) p.Key & "=" & p.Value).OrderBy(Function(p) p))
        form.Dispose()
    End Sub

    ' "Werte überschreiben" replaces existing values; "Andere Eigenschaften löschen" removes
    ' the properties that the table does not name.
    <Fact>
    Public Sub TablePropertiesOverwriteAndDeleteOthers()
        NewWorkDir()
        Dim form = ShowForm()
        Dim part = TablePart(form)
        RunTable(form, part, "True")
        Dim standard = Props(part, "Standard")
        Assert.Equal({"Bezeichnung=Welle", "Gewicht=""SW-Mass@Standard@Welle.SLDPRT"""}, standard.Select(Function(p) p.Key & "=" & p.Value).OrderBy(Function(p) p))
        Assert.Equal({"Bezeichnung=Welle", "Gewicht=""SW-Mass@Lang@Welle.SLDPRT"""}, Props(part, "Lang").Select(Function(p) p.Key & "=" & p.Value).OrderBy(Function(p) p))
        form.Dispose()
    End Sub

    ' Eigenschaften aus Tabelle refuses drawings with its message.
    <Fact>
    Public Sub TablePropertiesRefuseDrawings()
        NewWorkDir()
        Dim form = ShowForm()
        Dim drawing = NewDrawing()
        Using answers As New ModalAnswers
            RunCommand(form, drawing, "EigenschaftenAusTabelle", "Dokument Eigenschaften aus Tabelle", "Tabellenname÷Tabelle A÷ .")
            Assert.Equal({"Nicht für SLDDRW !!!"}, answers.Texts)
        End Using
        Assert.Empty(Props(drawing, "").Keys)
        form.Dispose()
    End Sub
End Class
