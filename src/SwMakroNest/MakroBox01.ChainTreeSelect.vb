' Rebuilds the FlowLayoutPanel named FlpMakroKette each time a node of the macro-chain tree is
' selected, filling it with labels, text boxes and, for enum nodes, a list box that show the
' node's fields. The node text holds its fields separated by the ÷ character. The handler first
' sorts the node into a chain, a command or an enum value from those fields, then compares the
' chain name in the node with MakroKetteNamePub before it builds anything. Enum nodes also read
' their stored value through WertStrAuslesen and preselect it in the list. A helper adds a sized,
' coloured button to any such panel.
Imports SolidWorks.Interop.sldworks
Imports Devart.Data.SQLite
Namespace SwMakroNest
Partial Public Class MakroBox01
    Inherits System.Windows.Forms.Form

#Region "Declaration"

#End Region

#Region "Tree View"
    ''' <summary>
    ''' Splits the selected node's text on ÷ and fills the panel with controls chosen by node kind.
    ''' Any failure not caught locally ends in the outer catch, including no selected node, fewer
    ''' fields than an index needs, or no FlpMakroKette under flpNestSw. That catch resets the
    ''' cursor and shows the message.
    ''' </summary>
    Private Sub TreeViewMakroKette_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        Dim NodeTxt() As Object
        Dim ItmNodeTxt, SelBoxTxt, MaccCommText, EnumTxt As String
        Dim NodIndex, ID As Integer
        Dim SldPrt, SldAsm, SldDrw, MakroKetteText, Nutzung As String
        Dim CommandName, ValCombo, EnumWertTxt, SelWert As String
        Dim FlpMakroKette As FlowLayoutPanel
        Dim lstBox01 As ListBox
        Dim arrMaccCommText(), arrEnumText() As String
        Dim arrWert, arrItem, arrSelBox As Array
        Dim ctlFound As Boolean
        lstNestSw.Items.Clear()
        Me.Cursor = Cursors.WaitCursor
        Try
            ' Every later step reads fields by position, so the node text must keep its field
            ' order. SelBoxTxt below needs at least four fields for every node kind.
            NodeTxt = TreeViewMKPub.SelectedNode.Text.Split(CChar("÷"))
            'First Decide witch Node i selecteted () Macro, Command..... 
            If InStr(CStr(NodeTxt(0)), ".") > 0 Then
                ItmNodeTxt = "Enum"
            Else
                ItmNodeTxt = "Command"
            End If
            ' This check runs after the dot test and overrides it. A second field that begins with
            ' MakroKette makes the node a chain even if its first field holds a dot.
            If "MakroKette" = Strings.Left(CStr(NodeTxt(1)), 10) Then
                ItmNodeTxt = "MakroKette"
            End If
            SelBoxTxt = CStr(NodeTxt(3))
            ' Get the CommandBox
            FlpMakroKette = CType(flpNestSw.Controls.Find("FlpMakroKette", True)(0), FlowLayoutPanel)
            ' The panel is cleared first so it shows only the controls of the node just selected;
            ' the removed controls are disposed.
            For Each ctl As Control In FlpMakroKette.Controls.Cast(Of Control).ToArray : ctl.Dispose() : Next
            FlpMakroKette.Controls.Clear()

            Select Case ItmNodeTxt
                Case "MakroKette"
                    'Check MakroKetteNamePub correkt
                    If MakroKetteNamePub <> NodeTxt(1) Then
                        MessageBox.Show("MakroketteNamePub und MakroKetteName stimmen nicht!!!")
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    ' A chain node uses seven fields: index, name, text, the three
                    ' SldPrt/SldAsm/SldDrw values and Nutzung.
                    NodIndex = CInt(NodeTxt(0))
                    MakroKetteText = CStr(NodeTxt(2))
                    SldPrt = CStr(NodeTxt(3))
                    SldAsm = CStr(NodeTxt(4))
                    SldDrw = CStr(NodeTxt(5))
                    Nutzung = CStr(NodeTxt(6))

                    'Add Lable and Text Box to MakroKette
                    AddLabelflpButt(FlpMakroKette, "LblID", "ID", FlpMakroKette.Width / 5 - 10, 30, Color.White, "-x-")      'NodeText
                    AddTextBoxflpButt(FlpMakroKette, "ID", CStr(NodIndex), FlpMakroKette.Width / 5 * 4 - 20, 30, Color.LightGray, True, "-x-")
                    AddLabelflpButt(FlpMakroKette, "LblMakroKetteName", "MakroKetteName", FlpMakroKette.Width / 5 - 10, 30, Color.White, "-x-")      'NodeText
                    AddTextBoxflpButt(FlpMakroKette, "MakroKetteName", MakroKetteNamePub, FlpMakroKette.Width / 5 * 4 - 20, 30, Color.LightGray, True, "-x-")
                    AddLabelflpButt(FlpMakroKette, "LblMakroKetteTxt", "MakroKetteText", FlpMakroKette.Width / 5 - 10, 30, Color.White, "-x-")      'NodeText
                    AddTextBoxflpButt(FlpMakroKette, "MakroKetteText", MakroKetteText, FlpMakroKette.Width / 5 * 4 - 20, 30, Color.White, False, "TxtSaveAfterChange")
                    AddLabelflpButt(FlpMakroKette, "LblSldPrt", "SldPrt (Double Click)", FlpMakroKette.Width / 5 - 10, 30, Color.White, "-x-")      'NodeText
                    AddTextBoxflpButt(FlpMakroKette, "SldPrt", SldPrt, FlpMakroKette.Width / 5 * 4 - 20, 30, Color.White, True, "YesNoDblClick")
                    AddLabelflpButt(FlpMakroKette, "LblSldAsm", "SldAsm (Double Click)", FlpMakroKette.Width / 5 - 10, 30, Color.White, "-x-")      'NodeText
                    AddTextBoxflpButt(FlpMakroKette, "SldAsm", SldAsm, FlpMakroKette.Width / 5 * 4 - 20, 30, Color.White, True, "YesNoDblClick")
                    AddLabelflpButt(FlpMakroKette, "LblSldDrw", "SldDrw (Double Click)", FlpMakroKette.Width / 5 - 10, 30, Color.White, "-x-")      'NodeText
                    AddTextBoxflpButt(FlpMakroKette, "SldDrw", SldDrw, FlpMakroKette.Width / 5 * 4 - 20, 30, Color.White, True, "YesNoDblClick")
                    AddLabelflpButt(FlpMakroKette, "LblNutzung", "Nutzung", FlpMakroKette.Width / 5 - 10, 30, Color.White, "-x-")      'NodeText
                    AddTextBoxflpButt(FlpMakroKette, "Nutzung", Nutzung, FlpMakroKette.Width / 5 * 4 - 20, 30, Color.LightGray, True, "-x-")

                Case "Command"
                    'Check MakroKetteNamePub correkt 
                    If MakroKetteNamePub <> NodeTxt(2) Then
                        MessageBox.Show("MakroketteNamePub und MakroKetteName stimmen nicht!!!")
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    Try
                        ' A non-numeric index field stops the handler with a message showing the
                        ' raw field, instead of falling through to the general catch.
                        NodIndex = CInt(NodeTxt(1))
                    Catch ex As Exception
                        MessageBox.Show("Command: NodTxt(1)   " & NodeTxt(1))
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End Try

                    ' Fields 4 to 6 are joined back with ÷ to form the MaccComm key shown to the
                    ' user. Field 7 becomes the editable Sort box.
                    MaccCommText = NodeTxt(4) & "÷" & NodeTxt(5) & "÷" & NodeTxt(6)
                    MakroKetteText = CStr(NodeTxt(7))
                    'Add Lable and Text Box to MakroKette
                    AddLabelflpButt(FlpMakroKette, "LblID", "ID", FlpMakroKette.Width / 5 - 10, 30, Color.White, "-x-")      'DbNodeType
                    AddTextBoxflpButt(FlpMakroKette, "ID", CStr(NodIndex), FlpMakroKette.Width / 5 * 4 - 20, 30, Color.LightGray, True, "-x-")
                    AddLabelflpButt(FlpMakroKette, "LblMakroKetteName", "MakroKetteName", FlpMakroKette.Width / 5 - 10, 30, Color.White, "-x-")      'DbNodeType
                    AddTextBoxflpButt(FlpMakroKette, "MakroKetteName", MakroKetteNamePub, FlpMakroKette.Width / 5 * 4 - 20, 30, Color.LightGray, True, "-x-")
                    AddLabelflpButt(FlpMakroKette, "LblBefehlName", "BefehlName", FlpMakroKette.Width / 5 - 10, 30, Color.White, "-x-")      'DbNodeText
                    AddTextBoxflpButt(FlpMakroKette, "BefehlName", SelBoxTxt, FlpMakroKette.Width / 5 * 4 - 20, 30, Color.LightGray, True, "-x-")
                    AddLabelflpButt(FlpMakroKette, "LblMaccCommId", "MaccCommId", FlpMakroKette.Width / 5 - 10, 30, Color.White, "-x-")     'DbMaccComm
                    AddTextBoxflpButt(FlpMakroKette, "MaccCommId", MaccCommText, FlpMakroKette.Width / 5 * 4 - 20, 30, Color.LightGray, True, "-x-")
                    AddLabelflpButt(FlpMakroKette, "LblSort", "Sort", FlpMakroKette.Width / 5 - 10, 30, Color.White, "-x-")      'MakroKetteText
                    AddTextBoxflpButt(FlpMakroKette, "Sort", MakroKetteText, FlpMakroKette.Width / 5 * 4 - 20, 30, Color.White, False, "TxtSaveAfterChange")

                Case "Enum"
                    'Check MakroKetteNamePub correkt 
                    If MakroKetteNamePub <> NodeTxt(2) Then
                        MessageBox.Show("MakroketteNamePub und MakroKetteName stimmen nicht!!!")
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    Try
                        NodIndex = CInt(NodeTxt(1))
                    Catch ex As Exception
                        MessageBox.Show("Command: NodTxt(1)   " & NodeTxt(1))
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End Try
                    Try
                        ' The part after the dot in field 0 is the ID passed to
                        ' ArrEnumWertDefault. For "3.12" the ID is 12. A missing dot part or a
                        ' non-number ends the handler here.
                        arrMaccCommText = Split(CStr(NodeTxt(0)), ".")
                        ID = CInt(arrMaccCommText(1))
                    Catch ex As Exception
                        MessageBox.Show("Command: NodTxt(1)   " & NodeTxt(1))
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End Try
                    Try
                        arrMaccCommText = Split(CStr(NodeTxt(2)), "÷")
                        EnumTxt = CStr(NodeTxt(3))
                    Catch ex As Exception
                        MessageBox.Show("Command: NodTxt(1)   " & NodeTxt(1))
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End Try

                    ' For enum nodes the MaccComm key comes from fields 2 to 4, not 4 to 6 as for
                    ' commands. The same key is the lookup value in the table query below.
                    MaccCommText = NodeTxt(2) & "÷" & NodeTxt(3) & "÷" & NodeTxt(4)
                    CommandName = CStr(NodeTxt(3))
                    MakroKetteText = CStr(NodeTxt(5))
                    ValCombo = CStr(NodeTxt(6))
                    EnumWertTxt = CStr(NodeTxt(7))

                    'Add Lable and Text Box to MakroKette
                    AddTextBoxflpButt(FlpMakroKette, "ID", CStr(NodIndex), FlpMakroKette.Width - 10, 30, Color.LightGray, True, "-x-")  'DbNodeType
                    AddTextBoxflpButt(FlpMakroKette, "MaccCommId", MaccCommText, FlpMakroKette.Width - 10, 30, Color.LightGray, True, "-x-")
                    AddTextBoxflpButt(FlpMakroKette, "CommendName", CommandName, FlpMakroKette.Width - 10, 30, Color.LightGray, True, "-x-")
                    AddTextBoxflpButt(FlpMakroKette, "TxtBoxEnum", MakroKetteText, FlpMakroKette.Width - 10, 30, Color.LightGray, True, "-x-")
                    ' The three arrays start as Nothing so that they hold only what
                    ' ArrEnumWertDefault supplies for this node. arrItem becomes the list box
                    ' contents.
                    arrWert = Nothing
                    arrItem = Nothing
                    arrSelBox = Nothing
                    ArrEnumWertDefault(EnumTxt, ID, arrWert, arrItem, arrSelBox)
                    lstBox01 = AddLstBoxflpButt(FlpMakroKette, "LstEnumWert", "LstEnumWert", FlpMakroKette.Width - 10, CLng(FlpMakroKette.Height * 0.7), Color.White, True, "LstBoxDblClick", arrItem)

                    ' Selektier Wert in Lstbox 
                    SelWert = WertStrAuslesen(ConnString, "tblMakroKetteCommandEnum", "MaccComm", MaccCommText, "Enum", CStr(NodeTxt(5)), "EnumWert")
                    Dim k As Integer
                    ' List items may carry extra text after ÷, so only the part before it is
                    ' compared with the stored value. The first match is selected and the loop
                    ' stops.
                    For k = 0 To lstBox01.Items.Count - 1
                        arrEnumText = Split(CStr(lstBox01.Items(k)), "÷")
                        ctlFound = False
                        If arrEnumText(0) = SelWert Then
                            lstBox01.SelectedIndex = k
                            ctlFound = True
                            Exit For
                        End If
                    Next
                    ' Falls SelWert sih nicht in ListBox befindet ein Put SelWert in Lstbox einfügen
                    If ctlFound = False Then
                        lstBox01.Items.Add(SelWert)
                        lstBox01.SelectedIndex = lstBox01.Items.Count - 1
                    End If
                    'Text Box für Makro anzeig aktuelle Editierung
                    EnumTxt = TextBoxEnumText(CStr(NodeTxt(5)))
                    AddTextBoxflpButt(FlpMakroKette, "txtEingabe", EnumTxt, FlpMakroKette.Width - 10, 40, Color.White, False, "TxtSaveAfterChange")

            End Select
            ' The title shows the user, the PC, the active chain and the fourth node field,
            ' whatever the node kind.
            Me.Text = "Hallo " & BenutzerName & " !     Du bist auf:  " & PcName & "     Active MakroKette:  " & MakroKetteNamePub & "     Actives Makro:  " & SelBoxTxt
            ' Both conditions must hold together, so the month test is applied again in every year
            ' after the one named. When they hold, the title is rebuilt with a notice appended.
            If Date.Now.Month > 6 And Date.Now.Year > 2023 Then
                Me.Text = "Hallo " & BenutzerName & " !     Du bist auf:  " & PcName & "     Active MakroKette:  " & MakroKetteNamePub & "     Actives Makro:  " & SelBoxTxt & "Expiry date: 01.08.2024. 'info@mail.example'"
            End If
            ' lstNestSw was cleared at the start. If nothing has been added since, this sets -1,
            ' which leaves no item selected.
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show("TreViewMakroKette_AfterSelect:  " & ex.Message)
        End Try
    End Sub
#End Region


#Region "Control Add"

    ' Add flpButton Button Dynamische
    Private Sub AddNeuMakroKetteflpButt(FlowPan As FlowLayoutPanel, Name As String, Text As String, L As Long, H As Long, frbBack As Color)
        ' Creates one button with the given name, text, colour and size and appends it to the
        ' panel's flow order.
        Dim flpButt As Button
        Dim btn As Button
        Dim Si As Size
        Try
            btn = New Button
            btn.Name = Name
            btn.Text = Text
            btn.Font = New Font("Arial", 9, FontStyle.Regular, GraphicsUnit.Point)
            btn.ForeColor = Color.Black
            btn.BackColor = frbBack
            ' L and H are Long and are narrowed with CInt. A value outside Integer range throws,
            ' the catch shows a message, and no button is added.
            Si = New Size(CInt(L), CInt(H))
            btn.Size = Si
            flpButt = btn
            ' The border width and colour are set through the same button object, which is
            ' referred to as flpButt.
            flpButt.FlatAppearance.BorderSize = 3
            flpButt.FlatAppearance.BorderColor = Color.Blue

            FlowPan.Controls.Add(CType(flpButt, Control))

        Catch ex As Exception
            MessageBox.Show("AddNeuMakroKetteflpButt: " & ex.Message)
        End Try
    End Sub

#End Region

End Class
End Namespace
