' Builds the settings editor that fills flpNestSw when a drop-down menu item is clicked, and
' creates the text boxes it is made of. Menu_DropDownItemClicked clears the container and adds a
' bordered, scrolling panel that takes 70% of its height. It fills that panel, according to the
' clicked item's Name, with pairs of a disabled caption box and an editable box loaded from
' Settings. It then adds a list box in a further quarter of the height, and that list box becomes
' lstNestSw. FunAddTextBox creates and styles each box, adds it to the panel in call order, and
' wires a Leave handler (SettSave) or a DoubleClick handler (NameNutzung) chosen by a string code.
' NameNutzung toggles a box's text and writes it straight into the setting whose name equals the
' box's Name.
Namespace SwMakroNest
Partial Public Class MakroBox01
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds flpNestSw on every click, so only the controls of the last chosen menu item are
    ''' shown. The item's Name, not its caption, picks the page.
    ''' </summary>
    Private Sub Menu_DropDownItemClicked(sender As Object, e As ToolStripItemClickedEventArgs)
        ' The wait cursor is set before the Try, and both the normal end and the Catch restore the
        ' default cursor, so a failure while building does not leave the wait cursor showing.
        Me.Cursor = Cursors.WaitCursor
        Dim MenuName As String = e.ClickedItem.Name
        Try
            'Container Name und Grösse festlegen
            flpNestSw.Controls.Clear()
            ' The new panel is added to flpNestSw before it is configured. All caption and value
            ' boxes below go into this panel, not into flpNestSw directly.
            Dim FlpTeil As New FlowLayoutPanel
            flpNestSw.Controls.Add(FlpTeil)
            With FlpTeil
                .Name = "FlpTeil"
                ' Example: a flpNestSw 615 pixels wide gives a 600-pixel panel. Every box width
                ' below is derived from this width, so changing it resizes all pages.
                .Width = flpNestSw.Width - 15
                ' Height times 0.7 is a Double that is implicitly converted to the Integer Height.
                ' A 400-pixel container gives 280, leaving room for the list box added after the
                ' Select, which takes a quarter.
                .Height = flpNestSw.Height * 0.7
                .AutoScroll = True
                .BorderStyle = BorderStyle.FixedSingle
            End With

            'neue Bindung
            Dim Teil As FlowLayoutPanel = FlpTeil
            Teil.Controls.Clear()

            ' Each Case adds its boxes in pairs, caption first and value second. FunAddTextBox
            ' appends to the panel in call order, so the order of these calls is the order on
            ' screen.
            Select Case MenuName
                Case "TsddBlattFormate"
                    ' Column widths for a 600-pixel panel are caption CLng(600 / 5 - 10) = 110 and
                    ' value CLng(600 / 5 * 4 - 20) = 460. A pair therefore needs 570 plus the
                    ' boxes' margins and shares one row of the flow. The height 10 has no lasting
                    ' effect because FunAddTextBox turns on AutoSize.
                    Dim txtLblA0 As TextBox = FunAddTextBox(Teil, "txtLblA0", "Blatt Vorlage A0:", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    ' Caption boxes get the code "-x-", which attaches no handler. They are
                    ' disabled, so they show grey and cannot take focus or input.
                    txtLblA0.Enabled = False
                    ' Value boxes are created with the read-only flag True and made writable right
                    ' after, so the text taken from Settings can be edited. The code "SettSave"
                    ' attaches SettSave to Leave, so it runs when focus leaves the box.
                    Dim txtA0 As TextBox = FunAddTextBox(Teil, "txtA0", Settings.VorlageA0, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    txtA0.ReadOnly = False

                    Dim txtLblA1 As TextBox = FunAddTextBox(Teil, "txtLblA1", "Blatt Vorlage A1:", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA1.Enabled = False
                    Dim txtA1 As TextBox = FunAddTextBox(Teil, "txtA1", Settings.VorlageA1, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    txtA1.ReadOnly = False

                    Dim txtLblA2 As TextBox = FunAddTextBox(Teil, "txtLblA2", "Blatt Vorlage A2:", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA2.Enabled = False
                    Dim txtA2 As TextBox = FunAddTextBox(Teil, "txtA2", Settings.VorlageA2, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    txtA2.ReadOnly = False

                    Dim txtLblA3 As TextBox = FunAddTextBox(Teil, "txtLblA3", "Blatt Vorlage A3:", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA3.Enabled = False
                    Dim txtA3 As TextBox = FunAddTextBox(Teil, "txtA3", Settings.VorlageA3, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    txtA3.ReadOnly = False

                    ' A4 has two templates, horizontal and vertical, each with its own caption and
                    ' value pair, so this page shows six pairs in all.
                    Dim txtLblA4_H As TextBox = FunAddTextBox(Teil, "txtLblA4_H", "Blatt Vorlage A4 Hor:", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA4_H.Enabled = False
                    Dim txtA4_H As TextBox = FunAddTextBox(Teil, "txtA4_H", Settings.VorlageA4_H, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    txtA4_H.ReadOnly = False

                    Dim txtLblA4_V As TextBox = FunAddTextBox(Teil, "txtLblA4_V", "Blatt Vorlage A4 Ver:", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA4_V.Enabled = False
                    Dim txtA4_V As TextBox = FunAddTextBox(Teil, "txtA4_V", Settings.VorlageA4_V, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    txtA4_V.ReadOnly = False

                ' Same caption and value pattern for three list templates, A to C, each filled
                ' from its own setting.
                Case "TsddStuecklisteVorlage"
                    Dim txtStListeA As TextBox = FunAddTextBox(Teil, "txtStListeA", "Stückliste A Vorlage:", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtStListeA.Enabled = False
                    Dim txtSlA As TextBox = FunAddTextBox(Teil, "txtSlA", Settings.StListeA, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    txtSlA.ReadOnly = False

                    Dim txtStListeB As TextBox = FunAddTextBox(Teil, "txtStListeB", "Stückliste B Vorlage:", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtStListeB.Enabled = False
                    Dim txtSlB As TextBox = FunAddTextBox(Teil, "txtSlB", Settings.StListeB, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    txtSlB.ReadOnly = False

                    Dim txtStListeC As TextBox = FunAddTextBox(Teil, "txtStListeC", "Stückliste C Vorlage:", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtStListeC.Enabled = False
                    Dim txtSlC As TextBox = FunAddTextBox(Teil, "txtSlC", Settings.StListeC, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    txtSlC.ReadOnly = False

                ' Ten pairs, indices 0 to 9, for table A. Here each value box is named exactly
                ' like the Settings property it shows, EigTblA_0 to EigTblA_9, and the caption
                ' only repeats that name.
                Case "TsddEigTblA"
                    Dim txtEigA0 As TextBox = FunAddTextBox(Teil, "txtEigA0", "EigTblA_0", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigA0.Enabled = False
                    Dim EigTblA_0 As TextBox = FunAddTextBox(Teil, "EigTblA_0", Settings.EigTblA_0, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblA_0.ReadOnly = False

                    Dim txtEigA1 As TextBox = FunAddTextBox(Teil, "txtEigA1", "EigTblA_1", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigA1.Enabled = False
                    Dim EigTblA_1 As TextBox = FunAddTextBox(Teil, "EigTblA_1", Settings.EigTblA_1, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblA_1.ReadOnly = False

                    Dim txtEigA2 As TextBox = FunAddTextBox(Teil, "txtEigA2", "EigTblA_2", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigA2.Enabled = False
                    Dim EigTblA_2 As TextBox = FunAddTextBox(Teil, "EigTblA_2", Settings.EigTblA_2, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblA_2.ReadOnly = False

                    Dim txtEigA3 As TextBox = FunAddTextBox(Teil, "txtEigA3", "EigTblA_3", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigA3.Enabled = False
                    Dim EigTblA_3 As TextBox = FunAddTextBox(Teil, "EigTblA_3", Settings.EigTblA_3, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblA_3.ReadOnly = False

                    Dim txtEigA4 As TextBox = FunAddTextBox(Teil, "txtEigA4", "EigTblA_4", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigA4.Enabled = False
                    Dim EigTblA_4 As TextBox = FunAddTextBox(Teil, "EigTblA_4", Settings.EigTblA_4, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblA_4.ReadOnly = False

                    Dim txtEigA5 As TextBox = FunAddTextBox(Teil, "txtEigA5", "EigTblA_5", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigA5.Enabled = False
                    Dim EigTblA_5 As TextBox = FunAddTextBox(Teil, "EigTblA_5", Settings.EigTblA_5, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblA_5.ReadOnly = False

                    Dim txtEigA6 As TextBox = FunAddTextBox(Teil, "txtEigA6", "EigTblA_6", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigA6.Enabled = False
                    Dim EigTblA_6 As TextBox = FunAddTextBox(Teil, "EigTblA_6", Settings.EigTblA_6, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblA_6.ReadOnly = False

                    Dim txtEigA7 As TextBox = FunAddTextBox(Teil, "txtEigA7", "EigTblA_7", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigA7.Enabled = False
                    Dim EigTblA_7 As TextBox = FunAddTextBox(Teil, "EigTblA_7", Settings.EigTblA_7, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblA_7.ReadOnly = False

                    Dim txtEigA8 As TextBox = FunAddTextBox(Teil, "txtEigA8", "EigTblA_8", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigA8.Enabled = False
                    Dim EigTblA_8 As TextBox = FunAddTextBox(Teil, "EigTblA_8", Settings.EigTblA_8, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblA_8.ReadOnly = False

                    Dim txtEigA9 As TextBox = FunAddTextBox(Teil, "txtEigA9", "EigTblA_9", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigA9.Enabled = False
                    Dim EigTblA_9 As TextBox = FunAddTextBox(Teil, "EigTblA_9", Settings.EigTblA_9, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblA_9.ReadOnly = False

                ' Same ten pairs for table B, with each value box named as its setting EigTblB_0
                ' to EigTblB_9.
                Case "TsddEigTblB"
                    Dim txtEigB0 As TextBox = FunAddTextBox(Teil, "txtEigB0", "EigTblB_0", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigB0.Enabled = False
                    Dim EigTblB_0 As TextBox = FunAddTextBox(Teil, "EigTblB_0", Settings.EigTblB_0, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblB_0.ReadOnly = False

                    Dim txtEigB1 As TextBox = FunAddTextBox(Teil, "txtEigB1", "EigTblB_1", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigB1.Enabled = False
                    Dim EigTblB_1 As TextBox = FunAddTextBox(Teil, "EigTblB_1", Settings.EigTblB_1, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblB_1.ReadOnly = False

                    Dim txtEigB2 As TextBox = FunAddTextBox(Teil, "txtEigB2", "EigTblB_2", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigB2.Enabled = False
                    Dim EigTblB_2 As TextBox = FunAddTextBox(Teil, "EigTblB_2", Settings.EigTblB_2, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblB_2.ReadOnly = False

                    Dim txtEigB3 As TextBox = FunAddTextBox(Teil, "txtEigB3", "EigTblB_3", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigB3.Enabled = False
                    Dim EigTblB_3 As TextBox = FunAddTextBox(Teil, "EigTblB_3", Settings.EigTblB_3, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblB_3.ReadOnly = False

                    Dim txtEigB4 As TextBox = FunAddTextBox(Teil, "txtEigB4", "EigTblB_4", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigB4.Enabled = False
                    Dim EigTblB_4 As TextBox = FunAddTextBox(Teil, "EigTblB_4", Settings.EigTblB_4, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblB_4.ReadOnly = False

                    Dim txtEigB5 As TextBox = FunAddTextBox(Teil, "txtEigB5", "EigTblB_5", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigB5.Enabled = False
                    Dim EigTblB_5 As TextBox = FunAddTextBox(Teil, "EigTblB_5", Settings.EigTblB_5, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblB_5.ReadOnly = False

                    Dim txtEigB6 As TextBox = FunAddTextBox(Teil, "txtEigB6", "EigTblB_6", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigB6.Enabled = False
                    Dim EigTblB_6 As TextBox = FunAddTextBox(Teil, "EigTblB_6", Settings.EigTblB_6, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblB_6.ReadOnly = False

                    Dim txtEigB7 As TextBox = FunAddTextBox(Teil, "txtEigB7", "EigTblB_7", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigB7.Enabled = False
                    Dim EigTblB_7 As TextBox = FunAddTextBox(Teil, "EigTblB_7", Settings.EigTblB_7, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblB_7.ReadOnly = False

                    Dim txtEigB8 As TextBox = FunAddTextBox(Teil, "txtEigB8", "EigTblB_8", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigB8.Enabled = False
                    Dim EigTblB_8 As TextBox = FunAddTextBox(Teil, "EigTblB_8", Settings.EigTblB_8, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblB_8.ReadOnly = False

                    Dim txtEigB9 As TextBox = FunAddTextBox(Teil, "txtEigB9", "EigTblB_9", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigB9.Enabled = False
                    Dim EigTblB_9 As TextBox = FunAddTextBox(Teil, "EigTblB_9", Settings.EigTblB_9, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblB_9.ReadOnly = False

                ' Same ten pairs for table C, with value boxes named EigTblC_0 to EigTblC_9.
                Case "TsddEigTblC"
                    Dim txtEigC0 As TextBox = FunAddTextBox(Teil, "txtEigC0", "EigTblC_0", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigC0.Enabled = False
                    Dim EigTblC_0 As TextBox = FunAddTextBox(Teil, "EigTblC_0", Settings.EigTblC_0, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblC_0.ReadOnly = False

                    Dim txtEigC1 As TextBox = FunAddTextBox(Teil, "txtEigC1", "EigTblC_1", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigC1.Enabled = False
                    Dim EigTblC_1 As TextBox = FunAddTextBox(Teil, "EigTblC_1", Settings.EigTblC_1, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblC_1.ReadOnly = False

                    Dim txtEigC2 As TextBox = FunAddTextBox(Teil, "txtEigC2", "EigTblC_2", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigC2.Enabled = False
                    Dim EigTblC_2 As TextBox = FunAddTextBox(Teil, "EigTblC_2", Settings.EigTblC_2, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblC_2.ReadOnly = False

                    Dim txtEigC3 As TextBox = FunAddTextBox(Teil, "txtEigC3", "EigTblC_3", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigC3.Enabled = False
                    Dim EigTblC_3 As TextBox = FunAddTextBox(Teil, "EigTblC_3", Settings.EigTblC_3, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblC_3.ReadOnly = False

                    Dim txtEigC4 As TextBox = FunAddTextBox(Teil, "txtEigC4", "EigTblC_4", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigC4.Enabled = False
                    Dim EigTblC_4 As TextBox = FunAddTextBox(Teil, "EigTblC_4", Settings.EigTblC_4, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblC_4.ReadOnly = False

                    Dim txtEigC5 As TextBox = FunAddTextBox(Teil, "txtEigC5", "EigTblC_5", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigC5.Enabled = False
                    Dim EigTblC_5 As TextBox = FunAddTextBox(Teil, "EigTblC_5", Settings.EigTblC_5, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblC_5.ReadOnly = False

                    Dim txtEigC6 As TextBox = FunAddTextBox(Teil, "txtEigC6", "EigTblC_6", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigC6.Enabled = False
                    Dim EigTblC_6 As TextBox = FunAddTextBox(Teil, "EigTblC_6", Settings.EigTblC_6, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblC_6.ReadOnly = False

                    Dim txtEigC7 As TextBox = FunAddTextBox(Teil, "txtEigC7", "EigTblC_7", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigC7.Enabled = False
                    Dim EigTblC_7 As TextBox = FunAddTextBox(Teil, "EigTblC_7", Settings.EigTblC_7, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblC_7.ReadOnly = False

                    Dim txtEigC8 As TextBox = FunAddTextBox(Teil, "txtEigC8", "EigTblC_8", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigC8.Enabled = False
                    Dim EigTblC_8 As TextBox = FunAddTextBox(Teil, "EigTblC_8", Settings.EigTblC_8, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblC_8.ReadOnly = False

                    Dim txtEigC9 As TextBox = FunAddTextBox(Teil, "txtEigC9", "EigTblC_9", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtEigC9.Enabled = False
                    Dim EigTblC_9 As TextBox = FunAddTextBox(Teil, "EigTblC_9", Settings.EigTblC_9, CLng(Teil.Width / 5 * 4 - 20), 10, Color.WhiteSmoke, True, "SettSave")
                    EigTblC_9.ReadOnly = False

                ' The only page that uses a list box instead of a value text box. It offers the
                ' three sort keys MakroKetteName, MakroKetteText and Nutzung.
                Case "TsddMeineEinstellungen"
                    Dim txtSort As TextBox = FunAddTextBox(Teil, "txtSort", "Makrokette sortieren nach:", CLng(Teil.Width / 5 - 10), 10, Color.WhiteSmoke, True, "-x-")
                    txtSort.Enabled = False

                    ' This list box is Teil.Width / 5 * 4 - 10 wide, ten pixels wider than the
                    ' value boxes on the other pages, and 80 high.
                    Dim LstBoxSort As ListBox = Me.AddLstBoxflpButt(Teil, "LstBoxSort", "LstBoxSort", CLng(Teil.Width / 5 * 4 - 10), 80, Color.White, True, "SettingSave", {"MakroKetteName",
                                                                       "MakroKetteText",
                                                                       "Nutzung"})
                    LstBoxSort.Enabled = True

                    ' Preselects the stored choice by moving the selection through the items and
                    ' stopping when the selected text equals Settings.MakroSort. If MakroSort
                    ' matches none of them, for example when it is empty, the loop runs out and
                    ' the last item, Nutzung, stays selected.
                    For i = 0 To LstBoxSort.Items.Count - 1
                        LstBoxSort.SelectedIndex = i
                        ' The comparison is an exact string equality against SelectedItems(0), the
                        ' item selected by the previous line.
                        If Settings.MakroSort = LstBoxSort.SelectedItems(0).ToString Then
                            Exit For
                        End If
                    Next

                ' Any other item leaves the panel empty, but the list box below is still rebuilt.
                Case Else

            End Select

            'Container Name und Grösse festlegen
            Dim FlpMenuButt As New ListBox
            ' The list box is added after the panel, so it comes after it in flpNestSw's flow.
            ' With the panel at the container width minus 15 and the list at minus 16, each takes
            ' nearly the full width.
            flpNestSw.Controls.Add(FlpMenuButt)
            With FlpMenuButt
                .Name = "lstNestSw"
                ' The field lstNestSw is pointed at the new list box on every click, so code that
                ' uses the field afterwards works with this instance, not the one removed at the
                ' top.
                lstNestSw = FlpMenuButt
                .Width = flpNestSw.Width - 16
                ' A quarter of the container height. Together with the panel's 70% this uses 95%,
                ' for a 400-pixel container 280 + 100.
                .Height = flpNestSw.Height * 0.25
            End With

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            ' The prefix names the handler, which tells this failure apart from the messages shown
            ' by FunAddTextBox and NameNutzung.
            MessageBox.Show("Menu_DropDownItemmClicked: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates one text box, styles it, adds it to FlowPan and returns it, with CodeAdres selecting
    ''' which event handler, if any, is attached. L and H are Long and are narrowed implicitly into
    ''' the Size.
    ''' </summary>
    Private Function FunAddTextBox(FlowPan As FlowLayoutPanel, Name As String, Text As String, L As Long, H As Long, frbBack As Color, bolReadOnly As Boolean, CodeAdres As String) As TextBox
        ' The result stays Nothing if anything below throws, so after the message here the caller
        ' receives Nothing.
        FunAddTextBox = Nothing
        Try
            Dim txtboId As New TextBox
            With txtboId
                .Name = Name
                .Text = Text
                ' Every box gets its own new Arial 10-point font.
                .Font = New System.Drawing.Font("Arial", 10.0!, FontStyle.Regular, GraphicsUnit.Point)
                .ForeColor = Color.Black
                .BackColor = frbBack
                .Size = New System.Drawing.Size(L, H)
                ' AutoSize is set after Size, so a single-line box takes its height from the font
                ' and keeps only the width L.
                .AutoSize = True
                .TextAlign = HorizontalAlignment.Center
                ' This is only the initial state; the settings pages override ReadOnly on the
                ' value boxes after the call returns.
                .ReadOnly = bolReadOnly
            End With

            With txtboId
                ' Only the two exact codes "SettSave" and "NameNutzung" attach a handler, and any
                ' other string such as "-x-" leaves the box without one. Each call creates a new
                ' box, so a handler is never attached twice to the same box.
                If CodeAdres = "SettSave" Then
                    AddHandler .Leave, AddressOf SettSave
                End If

                If CodeAdres = "NameNutzung" Then
                    AddHandler .DoubleClick, AddressOf NameNutzung
                End If

                ' The box is appended last, after styling and wiring, so the panel's flow order is
                ' the order of the calls.
                FlowPan.Controls.Add(txtboId)
            End With

            ' Assigned only when every step above succeeded.
            FunAddTextBox = txtboId

        Catch ex As Exception
            MessageBox.Show("FunAddTextBox: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' A double click toggles the text between "Name" and "Nutzung". Any other text, including an
    ''' empty one, becomes "Name". The result is saved at once in the setting named like the box.
    ''' </summary>
    Private Sub NameNutzung(sender As Object, e As EventArgs)
        Try
            ' The sender's Name is read late bound, before the cast, and serves as the settings
            ' key. A sender that is not a TextBox makes the cast on the next line throw, and the
            ' Catch reports it.
            Dim MenuName As String = CType(sender, Object).name
            Dim txtBox As TextBox = CType(sender, TextBox)
            Select Case txtBox.Text
                Case "Name"
                    txtBox.Text = "Nutzung"
                Case "Nutzung"
                    txtBox.Text = "Name"
                Case Else
                    txtBox.Text = "Name"
            End Select
            ' Writes through the Settings indexer by string key, so only boxes whose Name matches
            ' an existing setting can use this handler. If the lookup or the save fails, the Catch
            ' shows a message, and the box text has already been changed by then.
            Settings(MenuName) = txtBox.Text
            ' Persists each toggle at once, with one Save per double-click.
            Settings.Save()
        Catch ex As Exception
            MessageBox.Show("NameNutzung: " & ex.Message)
        End Try
    End Sub

End Class
End Namespace
