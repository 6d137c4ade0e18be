' Builds and drives a two-pane editor for macro chains. MakroKetteTreeView replaces the contents
' of flpNestSw with a tree on the left and a detail flow panel on the right. It then reads
' tblMakroKette, tblMakroKetteCommand and tblMakroKetteCommandEnum into parallel arrays and hands
' each chain's node keys, parent keys and ÷-joined texts to FillMakroKetteTree. Selecting a node
' runs TreeViewMakroKette_AfterSelect, which splits the node text on ÷, classifies it as chain,
' command or enum, and rebuilds the detail panel. Both methods rely on TreeViewMKPub, the panel
' name FlpMakroKette and MakroKetteNamePub, so the tree must be built before a selection can show
' anything.
Namespace NestSw
Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the right-hand detail panel for the node TreeViewMKPub has selected. Fields are
    ''' read by position from the ÷-split node text, so every index below depends on how the node
    ''' text was assembled. Each early exit restores the cursor itself, because Exit Sub skips the
    ''' reset at the end of the Try block.
    ''' </summary>
    Private Sub TreeViewMakroKette_AfterSelect(sender As Object, e As TreeViewEventArgs)
        lstNestSw.Items.Clear()
        Cursor = Cursors.WaitCursor
        Try
            ' A node text with fewer than four ÷ parts makes NodTxt(3) below throw, and the outer
            ' Catch reports it.
            Dim NodTxt() = TreeViewMKPub.SelectedNode.Text.Split("÷")
            Dim NodeKind As String
            ' A dot in field 0 marks an enum node, for example "2.0", and anything else is a
            ' command. A field 1 whose first ten characters are "MakroKette" overrides both:
            ' "7÷MakroKette01÷..." has no dot but still becomes MakroKette.
            If InStr(NodTxt(0), ".") > 0 Then
                NodeKind = "Enum"
            Else
                NodeKind = "Command"
            End If
            If Strings.Left(NodTxt(1), 10) = "MakroKette" Then NodeKind = "MakroKette"
            ' Taken from the fourth field for every kind and shown later in the form title as the
            ' active macro, even for chain nodes.
            Dim CommandName As String = NodTxt(3)

            ' Found by the name MakroKetteTreeView gives the panel. Without that panel Find
            ' returns an empty array, and indexing it throws into the outer Catch.
            Dim flpMK As FlowLayoutPanel = flpNestSw.Controls.Find("FlpMakroKette", True)(0)
            ' Cleared before the checks below, so any early Exit Sub leaves the detail panel empty
            ' rather than showing the previous node. The removed controls are disposed.
            For Each ctl As Control In flpMK.Controls.Cast(Of Control).ToArray : ctl.Dispose() : Next
            flpMK.Controls.Clear()

            Select Case NodeKind
                Case "MakroKette"
                    ' The panel is already cleared at this point, so a chain name that differs
                    ' from MakroKetteNamePub leaves it empty.
                    If MakroKetteNamePub <> NodTxt(1) Then
                        MessageBox.Show("MakroketteNamePub und MakroKetteName stimmen nicht!!!")
                        Cursor = Cursors.Default
                        Exit Sub
                    End If
                    ' A non-numeric ID in field 0 throws here and is reported by the outer Catch,
                    ' not by its own message.
                    Dim Id As Integer = CInt(NodTxt(0))
                    Dim MakroketteText As String = NodTxt(2)
                    Dim SldPrt As String = NodTxt(3)
                    Dim SldAsm As String = NodTxt(4)
                    Dim SldDrw As String = NodTxt(5)
                    Dim Nutzung As String = NodTxt(6)

                    ' Each row pairs a label one fifth of the panel width minus 10 with a text box
                    ' four fifths minus 20, so both share one flow row. A 600-pixel panel gives
                    ' 110 and 460 pixels. In this case MakroKetteText alone is passed False with
                    ' the TxtSaveAfterChange tag.
                    AddLabelflpButt(flpMK, "LblID", "ID", flpMK.Width / 5 - 10, 30, Color.White, "-x-")                     'MakroKette-ID
                    AddTextBoxflpButt(flpMK, "ID", Id, flpMK.Width / 5 * 4 - 20, 30, Color.LightGray, True, "-x-")
                    AddLabelflpButt(flpMK, "LblMakroKetteName", "MakroKetteName", flpMK.Width / 5 - 10, 30, Color.White, "-x-")
                    AddTextBoxflpButt(flpMK, "MakroKetteName", MakroKetteNamePub, flpMK.Width / 5 * 4 - 20, 30, Color.LightGray, True, "-x-")
                    AddLabelflpButt(flpMK, "LblMakroKetteTxt", "MakroKetteText", flpMK.Width / 5 - 10, 30, Color.White, "-x-")
                    AddTextBoxflpButt(flpMK, "MakroKetteText", MakroketteText, flpMK.Width / 5 * 4 - 20, 30, Color.White, False, "TxtSaveAfterChange")
                    AddLabelflpButt(flpMK, "LblSldPrt", "SldPrt (Double Click)", flpMK.Width / 5 - 10, 30, Color.White, "-x-")
                    AddTextBoxflpButt(flpMK, "SldPrt", SldPrt, flpMK.Width / 5 * 4 - 20, 30, Color.White, True, "YesNoDblClick")
                    AddLabelflpButt(flpMK, "LblSldAsm", "SldAsm (Double Click)", flpMK.Width / 5 - 10, 30, Color.White, "-x-")
                    AddTextBoxflpButt(flpMK, "SldAsm", SldAsm, flpMK.Width / 5 * 4 - 20, 30, Color.White, True, "YesNoDblClick")
                    AddLabelflpButt(flpMK, "LblSldDrw", "SldDrw (Double Click)", flpMK.Width / 5 - 10, 30, Color.White, "-x-")
                    AddTextBoxflpButt(flpMK, "SldDrw", SldDrw, flpMK.Width / 5 * 4 - 20, 30, Color.White, True, "YesNoDblClick")
                    AddLabelflpButt(flpMK, "LblNutzung", "Nutzung", flpMK.Width / 5 - 10, 30, Color.White, "-x-")
                    AddTextBoxflpButt(flpMK, "Nutzung", Nutzung, flpMK.Width / 5 * 4 - 20, 30, Color.LightGray, True, "-x-")

                Case "Command"
                    ' In command nodes the chain name sits in field 2, not field 1.
                    If MakroKetteNamePub <> NodTxt(2) Then
                        MessageBox.Show("MakroketteNamePub und MakroKetteName stimmen nicht!!!")
                        Cursor = Cursors.Default
                        Exit Sub
                    End If
                    Dim CommandId As Integer
                    ' The command ID comes from field 1. A failed conversion shows the raw field
                    ' and leaves the panel empty.
                    Try
                        CommandId = CInt(NodTxt(1))
                    Catch ex As Exception
                        MessageBox.Show("Command: NodTxt(1)   " & NodTxt(1))
                        Cursor = Cursors.Default
                        Exit Sub
                    End Try

                    ' Fields 4 to 6 are joined again with ÷ into one MaccCommId string.
                    Dim MaccCommId As String = NodTxt(4) & "÷" & NodTxt(5) & "÷" & NodTxt(6)
                    Dim Sort As String = NodTxt(7)

                    AddLabelflpButt(flpMK, "LblID", "ID", flpMK.Width / 5 - 10, 30, Color.White, "-x-")
                    AddTextBoxflpButt(flpMK, "ID", CommandId, flpMK.Width / 5 * 4 - 20, 30, Color.LightGray, True, "-x-")
                    AddLabelflpButt(flpMK, "LblMakroKetteName", "MakroKetteName", flpMK.Width / 5 - 10, 30, Color.White, "-x-")
                    AddTextBoxflpButt(flpMK, "MakroKetteName", MakroKetteNamePub, flpMK.Width / 5 * 4 - 20, 30, Color.LightGray, True, "-x-")
                    AddLabelflpButt(flpMK, "LblBefehlName", "BefehlName", flpMK.Width / 5 - 10, 30, Color.White, "-x-")          'MakroKetteCommand
                    AddTextBoxflpButt(flpMK, "BefehlName", CommandName, flpMK.Width / 5 * 4 - 20, 30, Color.LightGray, True, "-x-")
                    AddLabelflpButt(flpMK, "LblMaccCommId", "MaccCommId", flpMK.Width / 5 - 10, 30, Color.White, "-x-")
                    AddTextBoxflpButt(flpMK, "MaccCommId", MaccCommId, flpMK.Width / 5 * 4 - 20, 30, Color.LightGray, True, "-x-")
                    AddLabelflpButt(flpMK, "LblSort", "Sort", flpMK.Width / 5 - 10, 30, Color.White, "-x-")
                    ' Sort is the only box of a command node passed False and tagged
                    ' TxtSaveAfterChange; all others are grey with the -x- tag.
                    AddTextBoxflpButt(flpMK, "Sort", Sort, flpMK.Width / 5 * 4 - 20, 30, Color.White, False, "TxtSaveAfterChange")

                Case "Enum"
                    If MakroKetteNamePub <> NodTxt(2) Then
                        MessageBox.Show("MakroketteNamePub und MakroKetteName stimmen nicht!!!")
                        Cursor = Cursors.Default
                        Exit Sub
                    End If
                    Dim EnumId As Integer
                    Try
                        EnumId = CInt(NodTxt(1))
                    Catch ex As Exception
                        MessageBox.Show("Command: NodTxt(1)   " & NodTxt(1))
                        Cursor = Cursors.Default
                        Exit Sub
                    End Try
                    Dim MaccComm() As String
                    Dim CommandId As Integer
                    Try
                        ' The command ID is the second dot-separated part of field 0, so "3.1"
                        ' gives 1. A field 0 without a second part throws, and this Catch turns
                        ' that into a message.
                        MaccComm = Split(NodTxt(0), ".")
                        CommandId = CInt(MaccComm(1))
                    Catch ex As Exception
                        MessageBox.Show("Command: NodTxt(1)   " & NodTxt(1))
                        Cursor = Cursors.Default
                        Exit Sub
                    End Try
                    Dim EnumWert As String
                    Try
                        MaccComm = Split(NodTxt(2), "÷")
                        EnumWert = NodTxt(3)
                    Catch ex As Exception
                        MessageBox.Show("Command: NodTxt(1)   " & NodTxt(1))
                        Cursor = Cursors.Default
                        Exit Sub
                    End Try

                    ' For enum nodes MaccCommId comes from fields 2 to 4, two positions earlier
                    ' than for command nodes, and Sort comes from field 5.
                    Dim MaccCommId As String = NodTxt(2) & "÷" & NodTxt(3) & "÷" & NodTxt(4)
                    Dim Sort As String = NodTxt(5)
                    Dim EnumComment As String = NodTxt(6)
                    Dim TxtEnumMakr As String = NodTxt(7)

                    ' Enum rows have no labels. Each box spans the panel width minus 10, so every
                    ' control takes its own flow row.
                    AddTextBoxflpButt(flpMK, "ID", EnumId, flpMK.Width - 10, 30, Color.LightGray, True, "-x-")              'CommandEnum_ID
                    AddTextBoxflpButt(flpMK, "MaccCommId", MaccCommId, flpMK.Width - 10, 30, Color.LightGray, True, "-x-")
                    AddTextBoxflpButt(flpMK, "CommendName", CommandName, flpMK.Width - 10, 30, Color.LightGray, True, "-x-")
                    AddTextBoxflpButt(flpMK, "TxtBoxEnum", Sort, flpMK.Width - 10, 30, Color.LightGray, True, "-x-")            'tblMakroKetteCommand mit Sort
                    ' The three arrays start as Nothing and are handed to ArrEnumWertDefault with
                    ' EnumWert and CommandId. Only EnuWertArrName is used afterwards, as the list
                    ' box items.
                    Dim EnuWertArrFix As Array = Nothing                                                                    'Arraysliste tblMakroKetteCommandEnum
                    Dim EnuWertArrName As Array = Nothing
                    Dim EnuWertArrWert As Array = Nothing
                    ArrEnumWertDefault(EnumWert, CommandId, EnuWertArrFix, EnuWertArrName, EnuWertArrWert)                 'ArrayVerarbeitung
                    ' The list box is 70 percent of the panel height. It is returned so that its
                    ' selection can be set below.
                    Dim LstBoxEnumWert = AddLstBoxflpButt(flpMK, "LstEnumWert", "LstEnumWert", flpMK.Width - 10, flpMK.Height * 0.7, Color.White, True, "LstBoxDblClick", EnuWertArrName)
                    ' The value is read from tblMakroKetteCommandEnum with MaccCommId and field 5
                    ' as key values. The loop below compares it with the first ÷ part of each list
                    ' item.
                    Dim TxtBoxEnum = WertStrAuslesen(ConnString, "tblMakroKetteCommandEnum", "MaccComm", MaccCommId, "Enum", NodTxt(5), "EnumWert")     'LstBoxEnum auf xyz SelectedIndex strAuslesen EnumWert 
                    Dim Merker As Boolean
                    ' Merker is reset for each item and stays True only when the loop exits on a
                    ' match. An empty list skips the loop and leaves it False.
                    For i = 0 To LstBoxEnumWert.Items.Count - 1
                        Dim NodTxtArr() = Split(LstBoxEnumWert.Items.Item(i), "÷")
                        Merker = False
                        If NodTxtArr(0) = TxtBoxEnum Then
                            LstBoxEnumWert.SelectedIndex = i
                            Merker = True
                            Exit For
                        End If
                    Next
                    ' A stored value missing from the list is appended and selected, so the
                    ' current value is always selected. With items "A÷x" and "B÷y", a stored "B"
                    ' selects index 1, while "C" is added as index 2 and selected.
                    If Not Merker Then
                        LstBoxEnumWert.Items.Add(TxtBoxEnum)                                                                                                        'Enumtext noch nicht in Box
                        LstBoxEnumWert.SelectedIndex = LstBoxEnumWert.Items.Count - 1
                    End If

                    '---------------------------------------------------------------
                    Dim TxtBoxEnumProof = TextBoxEnumText(NodTxt(5))         'tblMakroKetteCommandAnzeige auslesen
                    ' This is the only editable box of an enum node: 40 pixels high and tagged
                    ' TxtSaveAfterChange.
                    AddTextBoxflpButt(flpMK, "txtEingabe", TxtBoxEnumProof, flpMK.Width - 10, 40, Color.White, False, "TxtSaveAfterChange")         'Enumtext prüfen
            End Select
            ' Set for every kind once the panel is built. The early exits above keep the previous
            ' title.
            Text = $"Hallo {BenutzerName} !     Du bist auf:  {PcName}     Active MakroKette:  {MakroKetteNamePub}     Actives Makro:  {CommandName}"
            ' The list was cleared at the start. If nothing was added since, this assigns -1,
            ' which a ListBox accepts as no selection; otherwise it scrolls to the last entry.
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1     'ListBoxizeigen

            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            MessageBox.Show("TreViewMakroKette_AfterSelect:  " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one button of size L by H to FlowPan, with Arial 9 black text on frbBack and a 3-pixel
    ''' blue flat-appearance border. Errors are shown in a message box and not passed to the caller.
    ''' </summary>
    Private Sub AddNeuMakroKetteflpButt(FlowPan As FlowLayoutPanel, Name As String, Text As String, L As Long, H As Long, frbBack As Color)
        Try
            Dim NewButton = New Button With {
                    .Name = Name,
                    .Text = Text,
                    .Font = New System.Drawing.Font("Arial", 9, FontStyle.Regular, GraphicsUnit.Point),
                    .ForeColor = Color.Black,
                    .BackColor = frbBack,
                    .Size = New System.Drawing.Size(L, H)
                }
            With NewButton
                .FlatAppearance.BorderSize = 3
                .FlatAppearance.BorderColor = Color.Blue
                FlowPan.Controls.Add(NewButton)
            End With
        Catch ex As Exception
            MessageBox.Show("AddNeuMakroKetteflpButt: " & ex.Message)
        End Try
    End Sub

    '----------------------------------------------------------------------------------------------------------------------------------------------------------------- 
    'TreeView zum Anzeigen der Inhalte (Befehel, Enum,...) vom Tabelle tblMakrokette

    Private Sub MakroKetteTreeView(strFieldName As String, strFieldWert As String)
        ' Rebuilds the whole view. It clears flpNestSw, creates the tree and the detail panel,
        ' then fills the tree with every chain where strFieldName matches strFieldWert.
        flpNestSw.Controls.Clear()

        'Neues Control erzeugen TreeView_01
        Dim tvs As New TreeView
        flpNestSw.Controls.Add(tvs)
        tvs.Name = "TreeMakroKette"
        ' The tree takes two fifths of the host width. A 1000-pixel host gives a 396-pixel tree,
        ' with the detail panel starting at 408 and 584 pixels wide.
        tvs.Width = flpNestSw.Width / 5 * 2 - 4
        tvs.Height = flpNestSw.Height - 12
        tvs.Font = New System.Drawing.Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point)
        tvs.ContextMenuStrip = ContextMenuStripTree     'ContextMenüStrip zuweisen
        ' The handler finds the detail panel by the name FlpMakroKette and reads the selection
        ' through TreeViewMKPub. Both names must stay in step with it.
        AddHandler tvs.AfterSelect, AddressOf TreeViewMakroKette_AfterSelect
        AddHandler tvs.MouseDown, AddressOf TreeViewMouseDown
        TreeViewMKPub = tvs

        'Neues Control erzeugen FlowPanel
        Dim flp As New FlowLayoutPanel
        flpNestSw.Controls.Add(flp)
        flp.Name = "FlpMakroKette"
        flp.Left = flpNestSw.Width / 5 * 2 + 8
        flp.Top = 4
        flp.Width = flpNestSw.Width / 5 * 3 - 16
        flp.Height = flpNestSw.Height - 12
        flp.BackColor = Color.White
        flp.AutoScroll = True   'Scrollbar eingebaut ,wenn es zubreit wird !
        '-----------------------------------------------------------------------------------------------------------------------
        Try
            Cursor = Cursors.WaitCursor     'Mouse auf WaictCursor

            lstNestSw.Items.Clear()
            Dim CmdNam As String = ""
            Dim MacComName As String = ""

            'Array alle "MakroKetteName" 
            Dim arrID As Array = ArrayFillAlles(ConnString, "tblMakroKette", "ID", strFieldName, strFieldWert, "-x-", "-x-", "ID")
            Dim arrMakroKetteName As Array = ArrayFillAlles(ConnString, "tblMakroKette", "MakroKetteName", strFieldName, strFieldWert, "-x-", "-x-", "ID")
            Dim arrMakroKetteText As Array = ArrayFillAlles(ConnString, "tblMakroKette", "MakroKetteText", strFieldName, strFieldWert, "-x-", "-x-", "ID")
            Dim arrSldPrt As Array = ArrayFillAlles(ConnString, "tblMakroKette", "SldPrt", strFieldName, strFieldWert, "-x-", "-x-", "ID")
            Dim arrSldAsm As Array = ArrayFillAlles(ConnString, "tblMakroKette", "SldAsm", strFieldName, strFieldWert, "-x-", "-x-", "ID")
            Dim arrSldDrw As Array = ArrayFillAlles(ConnString, "tblMakroKette", "SldDrw", strFieldName, strFieldWert, "-x-", "-x-", "ID")
            Dim arrNutzung As Array = ArrayFillAlles(ConnString, "tblMakroKette", "Nutzung", strFieldName, strFieldWert, "-x-", "-x-", "ID")


            Dim posi As Integer
            Dim SplitArr(0) As String
            For a = 0 To arrID.GetUpperBound(0)      'Für alle Commends in tblMakroKette
                posi = 0
                CmdNam = arrMakroKetteName(a)
                ' KnotName1 holds dotted keys and NodeText the matching ÷-joined texts at the same
                ' index. Index 0 is the chain itself, with key a.
                Dim NodeText(0), KnotName1(0) As String    '0/0 Commend / 0/0/0 Enum
                KnotName1(0) = a
                ' Five queries per chain read its commands by chain name. Five more per command
                ' read that command's enum rows below.
                Dim arrMakroKetteCommand_ID As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "ID", "MakroKetteName", CmdNam, "-x-", "-x-", "Sort")
                Dim arrMakroKetteCommand_MakroKetteName As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "MakroKetteName", "MakroKetteName", CmdNam, "-x-", "-x-", "Sort")
                Dim arrMakroKetteCommand_CommandName As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "CommandName", "MakroKetteName", CmdNam, "-x-", "-x-", "Sort")
                Dim arrMakroKetteCommand_MacCom As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "MacCom", "MakroKetteName", CmdNam, "-x-", "-x-", "Sort")
                Dim arrMakroKetteCommand_Sort As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "Sort", "MakroKetteName", CmdNam, "-x-", "-x-", "Sort")
                Dim Text01 As String = arrID(a) & "÷" & arrMakroKetteName(a) & "÷" & arrMakroKetteText(a) &
                    "÷" & arrSldPrt(a) & "÷" & arrSldAsm(a) & "÷" & arrSldDrw(a) & "÷" & arrNutzung(a)

                NodeText(0) = Text01
                For b = 0 To arrMakroKetteCommand_ID.GetUpperBound(0)  'Knoten Commend untersuchen
                    posi += 1
                    MacComName = arrMakroKetteCommand_MacCom(b)          'Befehlsname
                    Dim arrMaccCommandEnumarr0_ID As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "ID", "MaccComm", MacComName, "-x-", "-x-", "ID")
                    Dim arrMaccCommandEnumarr0_MaccComm As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "MaccComm", "MaccComm", MacComName, "-x-", "-x-", "ID")
                    Dim arrMaccCommandEnumarr0_Enum As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "Enum", "MaccComm", MacComName, "-x-", "-x-", "ID")
                    Dim arrMaccCommandEnumarr0_EnumWert As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumWert", "MaccComm", MacComName, "-x-", "-x-", "ID")
                    Dim arrMaccCommandEnumarr0_EnumBool As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumBool", "MaccComm", MacComName, "-x-", "-x-", "ID")

                    ' posi is one running index shared by commands and enums, so both arrays grow
                    ' together and stay aligned. A chain 0 with two commands, the first having one
                    ' enum, yields keys 0, 0.0, 0.0.0 and 0.1 at indices 0 to 3.
                    ReDim Preserve KnotName1(posi)
                    KnotName1(posi) = a & "." & b
                    ReDim Preserve NodeText(posi)
                    ' A command text starts with b, which has no dot.
                    NodeText(posi) = b & "÷" & arrMakroKetteCommand_ID(b) & "÷" & arrMakroKetteCommand_MakroKetteName(b) & "÷" &
                        arrMakroKetteCommand_CommandName(b) & "÷" & arrMakroKetteCommand_MacCom(b) & "÷" & arrMakroKetteCommand_Sort(b)

                    For c = 0 To arrMaccCommandEnumarr0_ID.GetUpperBound(0)  'Knoten Enum untersuchen
                        posi += 1
                        ReDim Preserve KnotName1(posi)
                        KnotName1(posi) = a & "." & b & "." & c
                        ReDim Preserve NodeText(posi)
                        ' An enum text starts with "b.c", so its first ÷ field contains a dot.
                        NodeText(posi) = b & "." & c & "÷" & arrMaccCommandEnumarr0_ID(c) & "÷" & arrMaccCommandEnumarr0_MaccComm(c) & "÷" & arrMaccCommandEnumarr0_Enum(c) &
                            "÷" & arrMaccCommandEnumarr0_EnumWert(c) & "÷" & arrMaccCommandEnumarr0_EnumBool(c)

                    Next
                Next
                ' Each SplitArr entry is the key with its last dotted part removed, which gives
                ' the parent key; a one-part key is kept whole. The example keys give 0, 0, 0.0
                ' and 0. The array is resized to each chain's key count, and every entry is
                ' rewritten.
                ReDim Preserve SplitArr(KnotName1.GetUpperBound(0))
                For i = 0 To KnotName1.GetUpperBound(0)
                    Dim BefehlEnumArr() = Split(KnotName1(i), ".")
                    SplitArr(i) = BefehlEnumArr(0)
                    For ii = 1 To BefehlEnumArr.GetUpperBound(0) - 1
                        SplitArr(i) = SplitArr(i) & "." & BefehlEnumArr(ii)
                    Next
                Next
                ' Passes this chain's index, text, name, keys, parent keys and texts to
                ' FillMakroKetteTree.
                If a >= 0 Then FillMakroKetteTree(a, Text01, Nothing, arrMakroKetteName(a), KnotName1, SplitArr, NodeText)
            Next
            ' A blank entry is added and selected so the list box scrolls to its end.
            lstNestSw.Items.Add("  ")
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1     'ListBoxizeigen

            ' Expanded only after all chains are added, so every command and enum node is visible.
            TreeViewMKPub.ExpandAll()      'TreeView ganz aufklappen
        Catch ex As Exception
            ' An error stops the loop, and chains already passed to FillMakroKetteTree stay in the
            ' tree. The Catch does not rethrow, so the cursor is still reset below.
            MessageBox.Show("MakroKetteTreeView:  " & ex.Message)
        End Try
        Cursor = Cursors.Default
    End Sub

End Class
End Namespace
