Imports NestSw

''' <summary>Chain lists by document type, the built-in set, duplicate and delete.</summary>
Public Class ChainTests
    ' "SldDrw" lists exactly the chains marked Yes for drawings, in MakroSort order (the text).
    <Fact>
    Public Sub DrawingListShowsOnlyDrawingChains()
        NewWorkDir()
        Dim zeichnung = AddChain("Zeichnung", "No", "No", "Yes")
        AddChain("Teil", "Yes", "No", "No")
        Dim alle = AddChain("Alle", "Yes", "Yes", "Yes")
        AddChain("Baugruppe", "No", "Yes", "No")
        Dim form = ShowForm()
        ' The drawing menu item's name picks the flag column that filters the chains, so Teil and
        ' Baugruppe are left out even though their rows exist.
        CallPrivate(form, "MakroKetteEin", "TsmSldDrw")
        ' Single also checks that the chain panel holds exactly one inner panel, whose buttons are
        ' named after their chains.
        Dim panel = CType(GetField(form, "flpNestSw"), FlowLayoutPanel).Controls.OfType(Of FlowLayoutPanel).Single
        ' The chains were added Zeichnung first, but Alle sorts before Zeichnung, so this order
        ' checks the sorting and not the insertion order.
        Assert.Equal({alle, zeichnung}, panel.Controls.OfType(Of Button).Select(Function(b) b.Name))
        form.Dispose()
    End Sub

    ' A new chain saved by MakroKetteSave and two commands inserted by BefehlInsert with option
    ' rows as ArrEnumWertDefault gives them.
    <Fact>
    Public Sub SaveAndInsertBuildAChain()
        NewWorkDir()
        Dim form = ShowForm()
        ' ID 0 makes MakroKetteSave insert a new row; the remaining arguments fill the text, the
        ' three document flags and Nutzung.
        CallPrivate(form, "MakroKetteSave", 0L, "Mittelkreuze löschen", "No", "No", "Yes", "0")
        Dim chain = CStr(GetField(form, "MakroKetteNamePub"))
        ' The generated name comes from the new row's ID, so ID 1 gives "MakroKette 1".
        Dim id = CLng(Sql("SELECT ID FROM tblMakroKette")(0)(0))
        Assert.Equal("MakroKette " & id, chain)
        Assert.Equal({chain, "Mittelkreuze löschen", "No", "No", "Yes", "0"}, Sql("SELECT MakroKetteName, MakroKetteText, SldPrt, SldAsm, SldDrw, Nutzung FROM tblMakroKette")(0).Select(Function(v) CStr(v)))
        ' Each option row is one ÷-separated string; the last array carries the command's No/Yes
        ' flags per document type.
        CallPrivate(form, "BefehlInsert", chain, "Ansicht bereinigen", New String() {"Mittelkreuze÷Ungebundene÷ .", "Bereich÷Blatt÷ ."}, New String() {"False÷ nicht löschen"}, New String() {"No", "No", "Yes"})
        CallPrivate(form, "BefehlInsert", chain, "Dokument Einblenden Alles", New String() {"Einblenden Alles÷True÷ ."}, New String() {"True÷ ja"}, New String() {"Yes", "Yes", "Yes"})
        Dim commands = Sql("SELECT ID, CommandName, MacCom, Sort FROM tblMakroKetteCommand ORDER BY Sort")
        Assert.Equal({"Ansicht bereinigen", "Dokument Einblenden Alles"}, commands.Select(Function(c) CStr(c(1))))
        ' Sort grows in steps of 5 from one command to the next, so the two inserts get 5 and 10.
        Assert.Equal({5L, 10L}, commands.Select(Function(c) CLng(c(3))))
        ' The MacCom key joins chain name, command name and command row ID with ÷, for example
        ' "MakroKette 1÷Ansicht bereinigen÷1".
        Dim first = chain & "÷Ansicht bereinigen÷" & commands(0)(0)
        Assert.Equal(first, commands(0)(2))
        ' Each option row is split at ÷ into Enum, EnumWert and EnumBool under the command's
        ' MacCom, and ID order keeps the order of insertion.
        Assert.Equal({first & "|Mittelkreuze|Ungebundene| .", first & "|Bereich|Blatt| ."}, Sql("SELECT MaccComm || '|' || Enum || '|' || EnumWert || '|' || EnumBool FROM tblMakroKetteCommandEnum WHERE MaccComm = @p0 ORDER BY ID", first).Select(Function(r) CStr(r(0))))
        form.Dispose()
    End Sub

    ' The built-in set today: after both questions the old chains are gone, and the built-in options stop at
    ' their expiry check.
    <Fact>
    Public Sub BuiltInSetDeletesOldChainsThenStopsAtTheExpiryCheck()
        NewWorkDir()
        ' One command with one option row gives the options table content that the built-in set
        ' must clear.
        AddCommand(AddChain("Alt", "Yes", "No", "No"), "Dokument Eigenschaften", 5, "Eigenschaften Name÷Material÷ .")
        Dim form = ShowForm()
        ' The queued answers go to the message boxes in order: Yes to the first question, then No
        ' to the second, so deletion goes ahead.
        Using answers As New ModalAnswers(DialogResult.Yes, DialogResult.No)
            form.BasicMakrosErstellen()
            Assert.Contains("Expiry date: 01.08.2024. 'kontakt@mail.example'", answers.Texts)
        End Using
        Assert.Empty(Sql("SELECT * FROM tblMakroKette WHERE MakroKetteText = 'Alt'"))
        ' No option rows remain at all, because both the old ones are deleted and the built-in
        ' commands stop before adding theirs.
        Assert.Empty(Sql("SELECT * FROM tblMakroKetteCommandEnum"))
        form.Dispose()
    End Sub

    ' "Yes" to the second question ("doch nicht löschen?") keeps every chain.
    <Fact>
    Public Sub BuiltInSetCancelledKeepsChains()
        NewWorkDir()
        AddChain("Alt", "Yes", "No", "No")
        Dim form = ShowForm()
        ' The second Yes cancels the deletion before anything is removed.
        Using answers As New ModalAnswers(DialogResult.Yes, DialogResult.Yes)
            form.BasicMakrosErstellen()
            Assert.Contains("Makros sind nicht gelöscht", answers.Texts)
        End Using
        ' Single shows both that the old chain survives and that no built-in chain was added.
        Assert.Single(Sql("SELECT * FROM tblMakroKette"))
        form.Dispose()
    End Sub

    ' "Makro duplizieren" makes "<text> Copy<id>" with new command rows, each keeping its own options.
    <Fact>
    Public Sub DuplicateCopiesCommandsWithTheirOwnOptions()
        NewWorkDir()
        Dim chain = AddChain("Bemaßen", "No", "No", "Yes", 7)
        ' The chain name's second word is its ID, so with 7 the copy's text must end in "Copy7".
        Dim id = chain.Split(" "c)(1)
        Dim oldText = AddCommand(chain, "Bemaßung Text", 5, "Prefix÷<MOD-DIAM>÷ .", "Suffix÷0~0÷ .")
        Dim oldTol = AddCommand(chain, "Bemaßung Toleranz", 10, "Toleranz Typ÷2÷ .")
        Dim form = ShowForm()
        ChainMenu(form, chain, "Makro duplizieren")
        ' The copy is the only row whose name differs from the original.
        Dim copy = Sql("SELECT MakroKetteName, MakroKetteText, SldDrw, Nutzung FROM tblMakroKette WHERE MakroKetteName <> @p0", chain).Single
        Assert.Equal({"Bemaßen Copy" & id, "Yes", "0"}, copy.Skip(1).Select(Function(v) CStr(v)))
        Dim commands = Sql("SELECT CommandName, MacCom, Sort FROM tblMakroKetteCommand WHERE MakroKetteName = @p0 ORDER BY Sort", copy(0))
        Assert.Equal({"Bemaßung Text", "Bemaßung Toleranz"}, commands.Select(Function(c) CStr(c(0))))
        Dim options = Function(macCom As Object) Sql("SELECT Enum || '=' || EnumWert FROM tblMakroKetteCommandEnum WHERE MaccComm = @p0 ORDER BY ID", macCom).Select(Function(r) CStr(r(0))).ToList
        Assert.Equal({"Prefix=<MOD-DIAM>", "Suffix=0~0"}, options(commands(0)(1)))
        Assert.Equal({"Toleranz Typ=2"}, options(commands(1)(1)))
        ' The copy gets a new MacCom key, while the original keeps its two option rows, so
        ' duplicating copies the rows rather than moving them.
        Assert.NotEqual(oldText, commands(0)(1))
        Assert.Equal(2, options(oldText).Count)
        form.Dispose()
    End Sub

    ' "Makro entfernen" answered Yes deletes "MakroKette 1", its commands and options, and
    ' leaves "MakroKette 10" whole; No deletes nothing.
    <Fact>
    Public Sub DeleteRemovesOnlyThatChain()
        NewWorkDir()
        For i = 1 To 10
            ' This builds ten chains, MakroKette 1 to 10, each with one command and one option
            ' row.
            AddCommand(AddChain("Kette" & i, "Yes", "No", "No"), "Dokument Einblenden Alles", 5, "Einblenden Alles÷True÷ .")
        Next
        Dim form = ShowForm()
        ' A No answer leaves all ten chains in place.
        Using answers As New ModalAnswers(DialogResult.No)
            ChainMenu(form, "MakroKette 1", "Makro entfernen")
        End Using
        Assert.Equal(10, Sql("SELECT * FROM tblMakroKette").Count)
        Using answers As New ModalAnswers(DialogResult.Yes)
            ChainMenu(form, "MakroKette 1", "Makro entfernen")
            Assert.StartsWith("MakroKette: MakroKette 1", answers.Texts.Single)
        End Using
        Assert.Empty(Sql("SELECT * FROM tblMakroKette WHERE MakroKetteName = 'MakroKette 1'"))
        ' The ÷ after the name keeps the LIKE pattern from also matching MakroKette 10, whose rows
        ' are checked below.
        Assert.Empty(Sql("SELECT * FROM tblMakroKetteCommandEnum WHERE MaccComm LIKE 'MakroKette 1÷%'"))
        Assert.Single(Sql("SELECT * FROM tblMakroKette WHERE MakroKetteName = 'MakroKette 10'"))
        Assert.Single(Sql("SELECT * FROM tblMakroKetteCommand WHERE MakroKetteName = 'MakroKette 10'"))
        Assert.Single(Sql("SELECT * FROM tblMakroKetteCommandEnum WHERE MaccComm LIKE 'MakroKette 10÷%'"))
        ' The button panel is rebuilt after the delete and shows the nine remaining chains.
        Dim buttons = CType(GetField(form, "flpNestSw"), FlowLayoutPanel).Controls.OfType(Of FlowLayoutPanel).First.Controls.OfType(Of Button)
        Assert.Equal(9, buttons.Count)
        form.Dispose()
    End Sub

    ' InsertInTable fills columns by position after the ID, and "-x-" where the array ends.
    <Fact>
    Public Sub InsertFillsColumnsByPosition()
        NewWorkDir()
        Dim form = ShowForm()
        ' The whole string "K÷B÷1" lands in the first column unsplit; Nothing becomes an empty
        ' Enum, and the two columns past the array's end get "-x-".
        CallPrivate(form, "InsertInTable", "Data Source=NestSwData.db;Version=3", "tblMakroKetteCommandEnum", New String() {"K÷B÷1", Nothing})
        Assert.Equal({"K÷B÷1", "", "-x-", "-x-"}, Sql("SELECT MaccComm, Enum, EnumWert, EnumBool FROM tblMakroKetteCommandEnum").Single.Select(Function(v) CStr(v)))
        form.Dispose()
    End Sub
End Class
