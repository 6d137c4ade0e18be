Imports NestSw
Imports SolidWorks.Interop.sldworks

''' <summary>Dimension commands: Genauigkeit, Pfeilseite, Pfeile Typ, Text, Text zentrieren,
''' Toleranz.</summary>
Public Class DimensionTests
    Private Drawing As IDrawingDoc
    Private D1, D2, D3, Radial, OtherSheet As IDisplayDimension

    ''' <summary>The test drawing (views at 1:10) with dimensions: on Blatt1 three linear ones
    ''' (50, 146 and 148 mm) and a short radial one, on Blatt2 one linear one.</summary>
    Private Function Start() As FormNest01
        NewWorkDir()
        Dim form = ShowForm()
        Drawing = NewDrawing()
        Dim views = Drawing.Sheets.SelectMany(Function(s) s.Views).ToList
        D1 = New IDisplayDimension(views(0), "D1@Skizze1", 0.05, 2)
        D2 = New IDisplayDimension(views(0), "D2@Skizze1", 0.146, 2)
        D3 = New IDisplayDimension(views(0), "D3@Skizze1", 0.148, 2)
        Radial = New IDisplayDimension(views(1), "D1@Bohrung", 0.01, 4)
        OtherSheet = New IDisplayDimension(views(3), "D1@Skizze2", 0.02, 2)
        Return form
    End Function

    Private Sub SelectDimensions(ParamArray dimensions() As IDisplayDimension)
        For Each d In dimensions
            Drawing.SelectionManager.Add(14, d)
        Next
    End Sub

    ' The four precisions on every dimension of the current sheet's views.
    <Fact>
    Public Sub PrecisionOnSheet()
        Dim form = Start()
        RunCommand(form, Drawing, "BemassungGenauigkeit", "Bemaßung Genauigkeit", "UseDoc÷False÷ .", "Primary÷2÷ .", "Dual÷4÷ .", "PrimaryTol÷3÷ .", "DualTol÷6÷ .", "Bereich÷Blatt÷ .")
        For Each d In {D1, D2, D3, Radial}
            Assert.Equal({2, 4, 3, 6}, d.Precision)
        Next
        Assert.Equal({0, 0, 0, 0}, OtherSheet.Precision)
        form.Dispose()
    End Sub

    ' Bereich "Bemassung" changes only the selected dimensions, on any sheet; UseDoc gives -2.
    <Fact>
    Public Sub PrecisionOnlyOnSelectedDimensions()
        Dim form = Start()
        SelectDimensions(D2, OtherSheet)
        RunCommand(form, Drawing, "BemassungGenauigkeit", "Bemaßung Genauigkeit", "UseDoc÷True÷ .", "Primary÷2÷ .", "Bereich÷Bemassung÷ .")
        Assert.Equal({-2, -2, -2, -2}, D2.Precision)
        Assert.Equal({-2, -2, -2, -2}, OtherSheet.Precision)
        Assert.Equal({0, 0, 0, 0}, D1.Precision)
        Assert.Empty(Drawing.SelectionManager.Items)
        form.Dispose()
    End Sub

    ' A fixed arrow side (2 = InIn) on the dimensions of the current sheet.
    <Fact>
    Public Sub ArrowSideFixed()
        Dim form = Start()
        RunCommand(form, Drawing, "BemaßungPfeilseiteEinstellen", "Bemaßung Pfeilseite", "Pfeilseite÷2÷ .", "Anpassung A0÷0÷ .", "Anpassung A1÷0÷ .", "Anpassung A2÷0÷ .", "Anpassung A3÷0÷ .", "Anpassung A4÷0÷ .", "Bereich÷Blatt÷ .")
        Assert.Equal({2, 2, 2, 2, 0}, {D1, D2, D3, Radial, OtherSheet}.Select(Function(d) d.ArrowSide))
        form.Dispose()
    End Sub

    ' Pfeilseite "5": linear dimensions shorter on paper than the threshold get OutIn, the rest Auto.
    ' Threshold on A3: 0.00001 * 1400 * (1 + 50/1000) = 0.0147 m; at 1:10, 146 mm is below and
    ' 148 mm above. "50.0" is read with the decimal comma. Blatt2's paper size sets no
    ' adjustment, so each of its views has the threshold 0.003 * 1400 = 4.2, not the one before.
    <Fact>
    Public Sub ArrowSideByThreshold()
        Dim form = Start()
        Drawing.DoublePreferences(26) = 0.00001
        For Each d In {D1, D2, D3, Radial}
            d.ArrowSide = 3
        Next
        RunCommand(form, Drawing, "BemaßungPfeilseiteEinstellen", "Bemaßung Pfeilseite", "Pfeilseite÷5÷ .", "Anpassung A0÷0÷ .", "Anpassung A1÷0÷ .", "Anpassung A2÷0÷ .", "Anpassung A3÷50.0÷ .", "Anpassung A4÷0÷ .", "Bereich÷Blatt÷ .")
        Assert.Equal({1, 1, 0, 0}, {D1, D2, D3, Radial}.Select(Function(d) d.ArrowSide))
        Drawing.DoublePreferences(26) = 0.003
        Drawing.CurrentSheet = Drawing.Sheets(1)
        Dim same = {New IDisplayDimension(Drawing.Sheets(1).Views(0), "D2@Skizze2", 42.1, 2),
                    New IDisplayDimension(New IView(Drawing.Sheets(1), "Ansicht5") With {.ScaleRatio = New Double() {1, 10}}, "D1@Skizze3", 42.1, 2)}
        RunCommand(form, Drawing, "BemaßungPfeilseiteEinstellen", "Bemaßung Pfeilseite", "Pfeilseite÷5÷ .", "Anpassung A0÷0÷ .", "Anpassung A1÷0÷ .", "Anpassung A2÷0÷ .", "Anpassung A3÷50.0÷ .", "Anpassung A4÷0÷ .", "Bereich÷Blatt÷ .")
        Assert.Equal({0, 0}, same.Select(Function(d) d.ArrowSide))
        form.Dispose()
    End Sub

    ' Both arrow head styles, not from the document.
    <Fact>
    Public Sub ArrowHeads()
        Dim form = Start()
        RunCommand(form, Drawing, "BemassungPfeileTyp", "Bemaßung Pfeile Typ", "UseDoc÷False÷ .", "Arrow1÷3÷ .", "Arrow2÷5÷ .", "Bereich÷Blatt÷ .")
        Assert.Equal({"False 3 5", "False 3 5"}, {D1, Radial}.Select(Function(d) d.ArrowHeadUseDoc & " " & d.ArrowHead1 & " " & d.ArrowHead2))
        Assert.Equal(0, OtherSheet.ArrowHead1)
        form.Dispose()
    End Sub

    ' The texts of the selected dimension; "0~0" leaves a text as it is.
    <Fact>
    Public Sub TextsOfSelectedDimensions()
        Dim form = Start()
        D1.Texts(0) = "<DIM>"
        D1.LowerText = "alt"
        SelectDimensions(D1)
        RunCommand(form, Drawing, "BemassungText", "Bemaßung Text", "Nur Text÷0~0÷ .", "Prefix÷<MOD-DIAM>÷ .", "Suffix÷ h7÷ .", "Text oben÷oben÷ .", "Text unten÷0~0÷ .")
        Assert.Equal({"<DIM>", "<MOD-DIAM>", " h7", "oben"}, D1.Texts)
        Assert.Equal("alt", D1.LowerText)
        Assert.Equal({"", "", "", ""}, D2.Texts)
        form.Dispose()
    End Sub

    ' Text and Toleranz need selected dimensions, and without them only log that none are.
    <Fact>
    Public Sub TextAndToleranceNeedSelectedDimensions()
        Dim form = Start()
        Dim log = RunCommand(form, Drawing, "BemassungText", "Bemaßung Text", "Prefix÷M÷ .")
        Assert.Contains("Keine Bemaßungen ausgewählt !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!", log)
        log = RunCommand(form, Drawing, "BemassungToleranz", "Bemaßung Toleranz", "Toleranz Typ÷2÷ .", "Min Wert÷0.5÷ .", "Max Wert÷0.8÷ .", "Anpassen der Anzeigeart÷1÷ .", "Klammern anzeigen÷False÷ .")
        Assert.Contains("Keine Bemaßungen ausgewählt !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!", log)
        Assert.Equal("", D1.Texts(1))
        Assert.Equal(0, D1.Dimension.Tolerance.Type)
        form.Dispose()
    End Sub

    ' Centred texts on every dimension of every sheet.
    <Fact>
    Public Sub CentredTexts()
        Dim form = Start()
        RunCommand(form, Drawing, "BemassungTextZentrieren", "Bemaßung Text zentrieren", "Zentriert÷True÷ .", "Bereich÷Dokument÷ .")
        Assert.True({D1, D2, D3, Radial, OtherSheet}.All(Function(d) d.CenterText))
        Assert.Equal("Blatt1", Drawing.CurrentSheet.Name)
        form.Dispose()
    End Sub

    ' Type 2 with "0,5" and "0.8" mm gives 0.0005 and 0.0008 m, with display style and
    ' parentheses, on the selected dimension only.
    <Fact>
    Public Sub ToleranceLimits()
        Dim form = Start()
        SelectDimensions(D2)
        RunCommand(form, Drawing, "BemassungToleranz", "Bemaßung Toleranz", "Toleranz Typ÷2÷ .", "Bohrung÷0~0÷ .", "Welle÷0~0÷ .", "Min Wert÷0,5÷ .", "Max Wert÷0.8÷ .", "Anpassen der Anzeigeart÷2÷ .", "Klammern anzeigen÷True÷ .")
        Dim tolerance = D2.Dimension.Tolerance
        Assert.Equal(2, tolerance.Type)
        Assert.Equal(0.0005, tolerance.MinValue, 10)
        Assert.Equal(0.0008, tolerance.MaxValue, 10)
        Assert.Equal(2, tolerance.FitDisplayStyle)
        Assert.True(tolerance.ShowParenthesis)
        Assert.Equal(0, D1.Dimension.Tolerance.Type)
        ' Under a culture with the decimal point, "0.05" is read as 0.05 all the same.
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        Try
            SelectDimensions(D1)
            RunCommand(form, Drawing, "BemassungToleranz", "Bemaßung Toleranz", "Toleranz Typ÷2÷ .", "Min Wert÷0.05÷ .", "Max Wert÷0.1÷ .", "Anpassen der Anzeigeart÷2÷ .", "Klammern anzeigen÷True÷ .")
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Assert.Equal(0.00005, D1.Dimension.Tolerance.MinValue, 10)
        Assert.Equal(0.0001, D1.Dimension.Tolerance.MaxValue, 10)
        form.Dispose()
    End Sub

    ' A fit of type 8 with the shaft "0~0" sets the hole class alone.
    <Fact>
    Public Sub ToleranceFitWithOneSide()
        Dim form = Start()
        SelectDimensions(D1)
        RunCommand(form, Drawing, "BemassungToleranz", "Bemaßung Toleranz", "Toleranz Typ÷8÷ .", "Bohrung÷H7÷ .", "Welle÷0~0÷ .", "Min Wert÷0÷ .", "Max Wert÷0÷ .", "Anpassen der Anzeigeart÷1÷ .", "Klammern anzeigen÷False÷ .")
        Dim tolerance = D1.Dimension.Tolerance
        Assert.Equal(8, tolerance.Type)
        Assert.Equal("H7", tolerance.HoleFit)
        Assert.Null(tolerance.ShaftFit)
        form.Dispose()
    End Sub
End Class
