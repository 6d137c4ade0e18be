' Builds the form's settings pages: a menu click empties flpNestSw, adds a fresh scrolling panel
' at 70 percent of its height, fills it with controls for the clicked item, and then adds a new
' lstNestSw list box below it. Most pages are pairs made by FunAddTextBox: a disabled caption box
' followed by an editable value box. The value box is preloaded from Settings and has SettSave
' attached to its Leave event. The personal-settings page instead builds a sort list box and
' preselects the entry that equals Settings.MakroSort. NameNutzung is the double-click handler
' that FunAddTextBox attaches for the code "NameNutzung". State shared across calls is the
' flpNestSw container, the lstNestSw field that each click replaces, and the Settings object the
' boxes read from and NameNutzung writes to.
Imports System.Data.SQLite

Namespace NestSw
Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form

#Region "//====================================================================Menu Func===================================================================================="
    ''' <summary>
    ''' Rebuilds the whole content of flpNestSw for one menu entry, so each click throws away the
    ''' previous page rather than adding to it. The wait cursor is set first and restored on both
    ''' the success path and the error path.
    ''' </summary>
    Private Sub Menu_DropDownItemClicked(sender As Object, e As ToolStripItemClickedEventArgs)
        Me.Cursor = Cursors.WaitCursor        'Mauszeiger

        ' The item's Name, not its visible text, picks the page below; any name not listed falls
        ' to Case Else and yields an empty panel.
        Dim ClickItemName As String = e.ClickedItem.Name

        Try
            ' Clear only detaches the old page and the old lstNestSw from the container; the new
            ' controls below take their place in the same order.
            flpNestSw.Controls.Clear()
            Dim FlPns As New FlowLayoutPanel
            flpNestSw.Controls.Add(FlPns)
            FlPns.Name = "FlpTeil"
            ' The panel is kept 15 pixels narrower than its container, leaving room for the
            ' container's own border and scrollbar; e.g. a 1000 pixel wide flpNestSw gives a 985
            ' pixel panel.
            FlPns.Width = flpNestSw.Width - 15
            ' The Double product is rounded into the Integer Height; e.g. 600 gives 420, and the
            ' list box added at the end gets 150, so together they use 570 of the 600.
            FlPns.Height = flpNestSw.Height * 0.7
            FlPns.BackColor = Color.LightSteelBlue
            ' AutoScroll lets the ten-pair pages scroll inside the fixed 70 percent height instead
            ' of growing past it.
            FlPns.AutoScroll = True
            FlPns.BorderStyle = BorderStyle.FixedSingle
            With FlPns
                .Controls.Clear()      'Controls löschen

                Select Case ClickItemName
                    ' Sheet-template page: six caption and value pairs, one per template setting,
                    ' added in the order they should appear.
                    Case "TsddBlattFormate"

                        ' Widths are a fifth and four fifths of the panel minus a margin; with a
                        ' 985 pixel panel the caption is 187 and the value 768, which leaves
                        ' enough slack for the default control margins so each pair usually shares
                        ' one row before the flow wraps.
                        Dim txt30 As TextBox = FunAddTextBox(FlPns, "txtLblA0", "Blatt Vorlage A0:", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        ' The caption is created read-only with code "-x-", so it gets no handler,
                        ' and disabling it also keeps it out of the tab order.
                        txt30.Enabled = False
                        ' The value box starts with the current setting text and code "SettSave",
                        ' so FunAddTextBox attaches SettSave to its Leave event.
                        Dim txt40 As TextBox = FunAddTextBox(FlPns, "txtA0", Settings.VorlageA0, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        ' FunAddTextBox was asked for a read-only box, so the value box is
                        ' switched back to editable here; without this line the user could not
                        ' change the setting.
                        txt40.ReadOnly = False

                        Dim txt31 As TextBox = FunAddTextBox(FlPns, "txtLblA1", "Blatt Vorlage A1:", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt31.Enabled = False
                        Dim txt41 As TextBox = FunAddTextBox(FlPns, "txtA1", Settings.VorlageA1, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt41.ReadOnly = False

                        Dim txt32 As TextBox = FunAddTextBox(FlPns, "txtLblA2", "Blatt Vorlage A2:", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt32.Enabled = False
                        Dim txt42 As TextBox = FunAddTextBox(FlPns, "txtA2", Settings.VorlageA2, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt42.ReadOnly = False

                        Dim txt33 As TextBox = FunAddTextBox(FlPns, "txtLblA3", "Blatt Vorlage A3:", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt33.Enabled = False
                        Dim txt43 As TextBox = FunAddTextBox(FlPns, "txtA3", Settings.VorlageA3, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt43.ReadOnly = False

                        Dim txt34 As TextBox = FunAddTextBox(FlPns, "txtLblA4_H", "Blatt Vorlage A4 Hor:", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt34.Enabled = False
                        Dim txt44 As TextBox = FunAddTextBox(FlPns, "txtA4_H", Settings.VorlageA4_H, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt44.ReadOnly = False

                        Dim txt35 As TextBox = FunAddTextBox(FlPns, "txtLblA4_V", "Blatt Vorlage A4 Ver:", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt35.Enabled = False
                        Dim txt45 As TextBox = FunAddTextBox(FlPns, "txtA4_V", Settings.VorlageA4_V, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt45.ReadOnly = False

                    ' Parts-list template page: three pairs, built the same way as the
                    ' sheet-template page.
                    Case "TsddStuecklisteVorlage"

                        ' Caption boxes on this page are named "txtStListe…", and the matching
                        ' value boxes are named "txtSl…".
                        Dim txt30 As TextBox = FunAddTextBox(FlPns, "txtStListeA", "Stückliste A Vorlage:", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt30.Enabled = False
                        Dim txt40 As TextBox = FunAddTextBox(FlPns, "txtSlA", Settings.StListeA, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt40.ReadOnly = False

                        Dim txt31 As TextBox = FunAddTextBox(FlPns, "txtStListeB", "Stückliste B Vorlage:", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt31.Enabled = False
                        Dim txt41 As TextBox = FunAddTextBox(FlPns, "txtSlB", Settings.StListeB, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt41.ReadOnly = False

                        Dim txt32 As TextBox = FunAddTextBox(FlPns, "txtStListeC", "Stückliste C Vorlage:", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt32.Enabled = False
                        Dim txt42 As TextBox = FunAddTextBox(FlPns, "txtSlC", Settings.StListeC, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt42.ReadOnly = False

                    ' Ten pairs for EigTblA_0 to EigTblA_9; the caption text is simply the setting
                    ' name.
                    Case "TsddEigTblA"

                        Dim txt30 As TextBox = FunAddTextBox(FlPns, "txtEigA0", "EigTblA_0", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt30.Enabled = False
                        ' On this page the value box Name equals the setting name exactly, unlike
                        ' the "txtA0"-style names on the sheet-template page.
                        Dim txt40 As TextBox = FunAddTextBox(FlPns, "EigTblA_0", Settings.EigTblA_0, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt40.ReadOnly = False

                        Dim txt31 As TextBox = FunAddTextBox(FlPns, "txtEigA1", "EigTblA_1", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt31.Enabled = False
                        Dim txt41 As TextBox = FunAddTextBox(FlPns, "EigTblA_1", Settings.EigTblA_1, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt41.ReadOnly = False

                        Dim txt32 As TextBox = FunAddTextBox(FlPns, "txtEigA2", "EigTblA_2", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt32.Enabled = False
                        Dim txt42 As TextBox = FunAddTextBox(FlPns, "EigTblA_2", Settings.EigTblA_2, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt42.ReadOnly = False

                        Dim txt33 As TextBox = FunAddTextBox(FlPns, "txtEigA3", "EigTblA_3", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt33.Enabled = False
                        Dim txt43 As TextBox = FunAddTextBox(FlPns, "EigTblA_3", Settings.EigTblA_3, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt43.ReadOnly = False

                        Dim txt34 As TextBox = FunAddTextBox(FlPns, "txtEigA4", "EigTblA_4", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt34.Enabled = False
                        Dim txt44 As TextBox = FunAddTextBox(FlPns, "EigTblA_4", Settings.EigTblA_4, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt44.ReadOnly = False

                        Dim txt35 As TextBox = FunAddTextBox(FlPns, "txtEigA5", "EigTblA_5", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt35.Enabled = False
                        Dim txt45 As TextBox = FunAddTextBox(FlPns, "EigTblA_5", Settings.EigTblA_5, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt45.ReadOnly = False

                        Dim txt36 As TextBox = FunAddTextBox(FlPns, "txtEigA6", "EigTblA_6", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt36.Enabled = False
                        Dim txt46 As TextBox = FunAddTextBox(FlPns, "EigTblA_6", Settings.EigTblA_6, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt46.ReadOnly = False

                        Dim txt37 As TextBox = FunAddTextBox(FlPns, "txtEigA7", "EigTblA_7", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt37.Enabled = False
                        Dim txt47 As TextBox = FunAddTextBox(FlPns, "EigTblA_7", Settings.EigTblA_7, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt47.ReadOnly = False

                        Dim txt38 As TextBox = FunAddTextBox(FlPns, "txtEigA8", "EigTblA_8", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt38.Enabled = False
                        Dim txt48 As TextBox = FunAddTextBox(FlPns, "EigTblA_8", Settings.EigTblA_8, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt48.ReadOnly = False

                        Dim txt39 As TextBox = FunAddTextBox(FlPns, "txtEigA9", "EigTblA_9", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt39.Enabled = False
                        Dim txt49 As TextBox = FunAddTextBox(FlPns, "EigTblA_9", Settings.EigTblA_9, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt49.ReadOnly = False

                    ' Same ten-pair layout as the A table, bound to EigTblB_0 to EigTblB_9.
                    Case "TsddEigTblB"

                        Dim txt30 As TextBox = FunAddTextBox(FlPns, "txtEigB0", "EigTblB_0", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt30.Enabled = False
                        Dim txt40 As TextBox = FunAddTextBox(FlPns, "EigTblB_0", Settings.EigTblB_0, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt40.ReadOnly = False

                        Dim txt31 As TextBox = FunAddTextBox(FlPns, "txtEigB1", "EigTblB_1", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt31.Enabled = False
                        Dim txt41 As TextBox = FunAddTextBox(FlPns, "EigTblB_1", Settings.EigTblB_1, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt41.ReadOnly = False

                        Dim txt32 As TextBox = FunAddTextBox(FlPns, "txtEigB2", "EigTblB_2", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt32.Enabled = False
                        Dim txt42 As TextBox = FunAddTextBox(FlPns, "EigTblB_2", Settings.EigTblB_2, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt42.ReadOnly = False

                        Dim txt33 As TextBox = FunAddTextBox(FlPns, "txtEigB3", "EigTblB_3", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt33.Enabled = False
                        Dim txt43 As TextBox = FunAddTextBox(FlPns, "EigTblB_3", Settings.EigTblB_3, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt43.ReadOnly = False

                        Dim txt34 As TextBox = FunAddTextBox(FlPns, "txtEigB4", "EigTblB_4", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt34.Enabled = False
                        Dim txt44 As TextBox = FunAddTextBox(FlPns, "EigTblB_4", Settings.EigTblB_4, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt44.ReadOnly = False

                        Dim txt35 As TextBox = FunAddTextBox(FlPns, "txtEigB5", "EigTblB_5", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt35.Enabled = False
                        Dim txt45 As TextBox = FunAddTextBox(FlPns, "EigTblB_5", Settings.EigTblB_5, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt45.ReadOnly = False

                        Dim txt36 As TextBox = FunAddTextBox(FlPns, "txtEigB6", "EigTblB_6", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt36.Enabled = False
                        Dim txt46 As TextBox = FunAddTextBox(FlPns, "EigTblB_6", Settings.EigTblB_6, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt46.ReadOnly = False

                        Dim txt37 As TextBox = FunAddTextBox(FlPns, "txtEigB7", "EigTblB_7", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt37.Enabled = False
                        Dim txt47 As TextBox = FunAddTextBox(FlPns, "EigTblB_7", Settings.EigTblB_7, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt47.ReadOnly = False

                        Dim txt38 As TextBox = FunAddTextBox(FlPns, "txtEigB8", "EigTblB_8", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt38.Enabled = False
                        Dim txt48 As TextBox = FunAddTextBox(FlPns, "EigTblB_8", Settings.EigTblB_8, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt48.ReadOnly = False

                        Dim txt39 As TextBox = FunAddTextBox(FlPns, "txtEigB9", "EigTblB_9", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt39.Enabled = False
                        Dim txt49 As TextBox = FunAddTextBox(FlPns, "EigTblB_9", Settings.EigTblB_9, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt49.ReadOnly = False

                    ' Same ten-pair layout again, bound to EigTblC_0 to EigTblC_9.
                    Case "TsddEigTblC"

                        Dim txt30 As TextBox = FunAddTextBox(FlPns, "txtEigC0", "EigTblC_0", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt30.Enabled = False
                        Dim txt40 As TextBox = FunAddTextBox(FlPns, "EigTblC_0", Settings.EigTblC_0, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt40.ReadOnly = False

                        Dim txt31 As TextBox = FunAddTextBox(FlPns, "txtEigC1", "EigTblC_1", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt31.Enabled = False
                        Dim txt41 As TextBox = FunAddTextBox(FlPns, "EigTblC_1", Settings.EigTblC_1, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt41.ReadOnly = False

                        Dim txt32 As TextBox = FunAddTextBox(FlPns, "txtEigC2", "EigTblC_2", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt32.Enabled = False
                        Dim txt42 As TextBox = FunAddTextBox(FlPns, "EigTblC_2", Settings.EigTblC_2, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt42.ReadOnly = False

                        Dim txt33 As TextBox = FunAddTextBox(FlPns, "txtEigC3", "EigTblC_3", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt33.Enabled = False
                        Dim txt43 As TextBox = FunAddTextBox(FlPns, "EigTblC_3", Settings.EigTblC_3, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt43.ReadOnly = False

                        Dim txt34 As TextBox = FunAddTextBox(FlPns, "txtEigC4", "EigTblC_4", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt34.Enabled = False
                        Dim txt44 As TextBox = FunAddTextBox(FlPns, "EigTblC_4", Settings.EigTblC_4, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt44.ReadOnly = False

                        Dim txt35 As TextBox = FunAddTextBox(FlPns, "txtEigC5", "EigTblC_5", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt35.Enabled = False
                        Dim txt45 As TextBox = FunAddTextBox(FlPns, "EigTblC_5", Settings.EigTblC_5, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt45.ReadOnly = False

                        Dim txt36 As TextBox = FunAddTextBox(FlPns, "txtEigC6", "EigTblC_6", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt36.Enabled = False
                        Dim txt46 As TextBox = FunAddTextBox(FlPns, "EigTblC_6", Settings.EigTblC_6, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt46.ReadOnly = False

                        Dim txt37 As TextBox = FunAddTextBox(FlPns, "txtEigC7", "EigTblC_7", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt37.Enabled = False
                        Dim txt47 As TextBox = FunAddTextBox(FlPns, "EigTblC_7", Settings.EigTblC_7, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt47.ReadOnly = False

                        Dim txt38 As TextBox = FunAddTextBox(FlPns, "txtEigC8", "EigTblC_8", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt38.Enabled = False
                        Dim txt48 As TextBox = FunAddTextBox(FlPns, "EigTblC_8", Settings.EigTblC_8, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt48.ReadOnly = False

                        Dim txt39 As TextBox = FunAddTextBox(FlPns, "txtEigC9", "EigTblC_9", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        txt39.Enabled = False
                        Dim txt49 As TextBox = FunAddTextBox(FlPns, "EigTblC_9", Settings.EigTblC_9, FlPns.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                        txt49.ReadOnly = False

                    ' Personal settings: a caption box followed by a list box used to choose the
                    ' sort column for the macro chain.
                    Case "TsddMeineEinstellungen"
                        '===========================================================================================MakroKette sortieren================================================================================================
                        Dim txt30 As TextBox = FunAddTextBox(FlPns, "txtSort", "Makrokette sortieren nach:", FlPns.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                        ' The caption is disabled like the captions on the other pages.
                        txt30.Enabled = False
                        Dim lstBox30 As ListBox
                        ' VB array bounds are inclusive, so col(2) holds three entries, indices 0
                        ' to 2.
                        Dim col(2) As String
                        col(0) = "MakroKetteName"
                        col(1) = "MakroKetteText"
                        col(2) = "Nutzung"
                        ' The list box is 10 pixels wider than the value text boxes on the other
                        ' pages and 80 high; the three names in col and the code "SettingSave" are
                        ' handed to AddLstBoxflpButt unchanged.
                        lstBox30 = AddLstBoxflpButt(FlPns, "LstBoxSort", "LstBoxSort", FlPns.Width / 5 * 4 - 10, 80, Color.White, True, "SettingSave", col)

                        lstBox30.Enabled = True
                        ' Selects each item in turn and stops on the first one whose text equals
                        ' Settings.MakroSort. For example, if "Nutzung" is the setting and the
                        ' third item, indices 0, 1 and 2 are selected and the loop exits at 2. If
                        ' nothing matches, the last item stays selected; if the box has no items,
                        ' nothing is selected at all.
                        For lbi As Integer = 0 To lstBox30.Items.Count - 1
                            lstBox30.SelectedIndex = lbi
                            ' SelectedItems(0) is the item that has just been selected, so the
                            ' comparison is a plain string test against the stored setting.
                            If Settings.MakroSort = lstBox30.SelectedItems(0).ToString Then
                                Exit For
                            End If
                        Next
                    ' Unknown item names leave the new panel empty, but the list box below is
                    ' still created.
                    Case Else

                End Select
                'User Control erzeugen
                lstNestSw = New ListBox
                ' The list box goes in after the panel so the flow layout places it below the
                ' settings page; the field now points at this new instance, not the one cleared
                ' earlier.
                flpNestSw.Controls.Add(lstNestSw)
                lstNestSw.Name = "lstNestSw"
                lstNestSw.Width = flpNestSw.Width - 16
                ' A quarter of the container height, so panel and list box together take 95
                ' percent of it.
                lstNestSw.Height = flpNestSw.Height * 0.25

            End With
            Me.Cursor = Cursors.Default           'Mauszeiger
        Catch ex As Exception
            Me.Cursor = Cursors.Default           'Mauszeiger
            ' Any failure while building is only reported. In that case the page may be half
            ' built, and lstNestSw may not have been replaced.
            MessageBox.Show("Menu_DropDownItemmClicked: " & ex.Message)
        End Try
    End Sub
    '////////////////////////////////////////////////////////////////////////AddTextBox////////////////////////////////////////////////////////////////////////////////////////////
    Private Function FunAddTextBox(ByVal FlowPan As FlowLayoutPanel, ByVal Name As String, ByVal Text As String, ByVal L As Long, ByVal H As Long,
                                   ByVal frbBack As Color, ByVal bolReadOnly As Boolean, ByVal CodeAdres As String) As TextBox
        ' Stays Nothing if creation fails, so callers get Nothing after the error message has been
        ' shown.
        Dim result As TextBox = Nothing
        Try
            'Make the control and set it up.
            Dim new_object As New TextBox
            ' The caller's name, text, size and colour are applied first; the handler wiring and
            ' the insertion into the panel come last.
            With new_object
                .Name = Name
                .Text = Text
                .Font = New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point)
                .ForeColor = Color.Black
                .BackColor = frbBack
                ' L and H arrive as Long and are narrowed to the Integer Size members; callers
                ' pass a Double width such as 985 / 5 - 10, which is rounded on the way in.
                .Size = New System.Drawing.Size(L, H)
                ' With AutoSize on, a single-line TextBox takes its height from the 10 point font,
                ' so the H of 10 passed by every caller does not set the final height.
                .AutoSize = True
                .TextAlign = HorizontalAlignment.Center
                ' Callers can override this after the call, as the menu handler does for value
                ' boxes.
                .ReadOnly = bolReadOnly
                ' Only the exact strings "SettSave" and "NameNutzung" attach a handler; any other
                ' code, such as "-x-", leaves the box without one.
                If CodeAdres = "SettSave" Then
                    ' SettSave runs when focus leaves the box, which happens once per edit session
                    ' rather than on every keystroke.
                    AddHandler .Leave, AddressOf Me.SettSave
                End If
                If CodeAdres = "NameNutzung" Then
                    ' Double-click is used here, so these boxes change their value through
                    ' NameNutzung rather than through Leave.
                    AddHandler .DoubleClick, AddressOf Me.NameNutzung
                End If
                ' A FlowLayoutPanel places children in the order they are added, so the call order
                ' in the menu handler fixes the caption-then-value layout.
                FlowPan.Controls.Add(new_object)
                result = new_object
            End With
        Catch ex As Exception
            ' The error is shown with the function name as a prefix, and the box is not added.
            MessageBox.Show("FunAddTextBox: " & ex.Message)
        End Try
        ' Returns the box already placed in FlowPan, so callers only adjust its properties.
        Return result
    End Function


    ''' <summary>
    ''' Each double-click toggles the text between "Name" and "Nutzung"; any other text, empty
    ''' included, becomes "Name". The result is written to the setting named like the box and saved
    ''' at once, on every double-click.
    ''' </summary>
    Private Sub NameNutzung(sender As Object, e As EventArgs)
        Try
            ' The name is read through late binding on the sender object before the cast; it is
            ' the key used for the settings entry below.
            Dim name As String = sender.name

            ' The implicit cast assumes only TextBox senders, which holds for boxes wired by
            ' FunAddTextBox.
            Dim txt200 As TextBox = sender
            ' Example: "Name" becomes "Nutzung", "Nutzung" becomes "Name", and "" or any other
            ' text becomes "Name".
            Select Case txt200.Text
                Case "Name"
                    txt200.Text = "Nutzung"
                Case "Nutzung"
                    txt200.Text = "Name"
                Case Else
                    txt200.Text = "Name"
            End Select
            ' The text has already been toggled at this point, so if this assignment or the save
            ' below throws, the box shows the new value but the stored one is unchanged.
            Settings(name) = txt200.Text
            ' The setting is saved immediately, so each double-click persists without waiting for
            ' the form to close.
            Settings.Save()
        Catch ex As Exception
            ' Failures are reported with the handler name as a prefix and are not rethrown.
            MessageBox.Show("NameNutzung: " & ex.Message)
        End Try

    End Sub
#End Region

End Class
End Namespace
