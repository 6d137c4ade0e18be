' Saves edits made in the macro chain editor. One shared text-changed handler writes the edited
' value through TextUpdateId with ConnString, then copies it into the selected TreeViewMKPub node,
' whose text holds ÷-separated fields. The sender's Name decides which table and which node fields
' are touched; for command values, the enum name in field 5 of the node decides whether anything
' is saved. A companion function supplies the prompt or default text for each enum name, and its
' names match those the handler saves as free text.
Imports SolidWorks.Interop.sldworks
Imports Devart.Data.SQLite


Namespace SwMakroNest
Partial Public Class MakroBox01
    Inherits System.Windows.Forms.Form

    '##########################################################################################################################
    '#########################  S P E I C H E R N   N A C H   Ä N D E R U G   D E R   E I G E N S C H A F T E N   ############################
    '##########################################################################################################################

    Private Sub TxtSaveAfterChange(Sender As Object, e As EventArgs)

        ' The cursor is set back to the default on every exit path below, including the early
        ' returns and the Catch block.
        Me.Cursor = Cursors.WaitCursor
        Try
            ' Without a tree there is no selected node to copy the edit into, so nothing is saved.
            If IsNothing(TreeViewMKPub) Then
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

            ' Sender is declared as Object, so Name and Text are resolved late-bound; the Name
            ' chooses the branch and is also passed to TextUpdateId as the column name.
            Dim stSender As String = Sender.Name
            Dim stText As String = Sender.Text

            'Sp.00 Datenbank Updaten

            Select Case stSender
                Case "MakroKetteText", "SldPrt", "SldAsm", "SldDrw"

                    ' The four header fields of a chain are saved to tblMakroKette, in the row
                    ' whose key is shown in the ID text box of the FlpMakroKette panel.
                    Dim flpMakroKette As FlowLayoutPanel = flpNestSw.Controls.Find("FlpMakroKette", True)(0)
                    Dim txtID As TextBox = flpMakroKette.Controls.Find("ID", True)(0)
                    ' The ID text converts implicitly to Long, so non-numeric text throws and ends
                    ' in the Catch message.
                    Dim id As Long = txtID.Text

                    TextUpdateId(ConnString, "tblMakroKette", id, stSender, stText)

                    ' The node text must hold at least seven ÷-separated fields, or reading
                    ' txtSplit(6) throws and is reported by Catch.
                    Dim txtSplit As String() = Split(TreeViewMKPub.SelectedNode.Text, "÷")

                    Dim txt As TextBox
                    txt = flpMakroKette.Controls.Find("MakroKetteText", True)(0)
                    Dim makroText1 As String = txt.Text

                    txt = flpMakroKette.Controls.Find("SldPrt", True)(0)
                    Dim sldPrt As String = txt.Text

                    txt = flpMakroKette.Controls.Find("SldAsm", True)(0)
                    Dim sldAsm As String = txt.Text

                    txt = flpMakroKette.Controls.Find("SldDrw", True)(0)
                    Dim sldDrw As String = txt.Text

                    ' Fields 0, 1 and 6 are kept, and fields 2 to 5 are rebuilt from all four text
                    ' boxes, not just the edited one. E.g. 'K÷5÷a÷b÷c÷d÷x' with SldAsm edited to
                    ' 'z' becomes 'K÷5÷a÷b÷z÷d÷x'.
                    TreeViewMKPub.SelectedNode.Text = txtSplit(0) & "÷" & txtSplit(1) & "÷" & makroText1 & "÷" & sldPrt & "÷" & sldAsm & "÷" & sldDrw & "÷" & txtSplit(6)
                    'Sp.01
                Case "Sort"

                    Dim flpMakroKette As FlowLayoutPanel = flpNestSw.Controls.Find("FlpMakroKette", True)(0)
                    Dim txtID As TextBox = flpMakroKette.Controls.Find("ID", True)(0)
                    Dim id As Long = txtID.Text
                    ' The sort value is written to tblMakroKetteCommand, then the tree is rebuilt
                    ' through MakroKetteTreeView for the chain named in MakroKetteNamePub.
                    TextUpdateId(ConnString, "tblMakroKetteCommand", id, stSender, stText)
                    MakroKetteTreeView("MakroKetteName", MakroKetteNamePub)


                ' The value is stored in the node text itself, so ÷ is refused because it would
                ' add a separator and shift every later field. InStr returns 0 when a substring is
                ' absent and a positive position otherwise, so the Or is nonzero exactly when
                ' either string occurs.
                Case "txtEingabe"
                    'Zeichen Check
                    If (InStr(stText, "÷") Or (InStr(stText, "0~0"))) Then
                        MessageBox.Show("Zeichnen '÷' und '0~0' sind nicht zulässig!")
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    Dim txtSplit As String() = Split(TreeViewMKPub.SelectedNode.Text, "÷")
                    ' For a command-value node, field 1 holds the key of its
                    ' tblMakroKetteCommandEnum row, and field 5 holds the enum name that decides
                    ' whether the value is saved.
                    Dim id As Long = txtSplit(1)

                    ' Every listed name leads to the same action; names not listed save nothing
                    ' and leave the node unchanged.
                    Select Case txtSplit(5)

                        Case "Eigenschaften Name", "Konfigurationen", "Text1", "Text2", "Text3", "Text4", "Anzeigestatus 1", "Anzeigestatus 2", "Anzeigestatus 3" 'TEXT 1-4
                            TextUpdateId(ConnString, "tblMakroKetteCommandEnum", id, "EnumWert", stText)
                            ' Fields 0 to 5 are kept, field 6 becomes the new value and field 7 is
                            ' set to ' +', which drops any fields beyond it.
                            TreeViewMKPub.SelectedNode.Text = txtSplit(0) & "÷" & txtSplit(1) & "÷" & txtSplit(2) & "÷" & txtSplit(3) & "÷" & txtSplit(4) & "÷" & txtSplit(5) & "÷" & stText & "÷" & " +"
                        Case "Anpassung A0", "Anpassung A1", "Anpassung A2", "Anpassung A3", "Anpassung A4"
                            TextUpdateId(ConnString, "tblMakroKetteCommandEnum", id, "EnumWert", stText)
                            TreeViewMKPub.SelectedNode.Text = txtSplit(0) & "÷" & txtSplit(1) & "÷" & txtSplit(2) & "÷" & txtSplit(3) & "÷" & txtSplit(4) & "÷" & txtSplit(5) & "÷" & stText & "÷" & " +"

                        Case "Nur Text", "Prefix", "Suffix"
                            TextUpdateId(ConnString, "tblMakroKetteCommandEnum", id, "EnumWert", stText)
                            TreeViewMKPub.SelectedNode.Text = txtSplit(0) & "÷" & txtSplit(1) & "÷" & txtSplit(2) & "÷" & txtSplit(3) & "÷" & txtSplit(4) & "÷" & txtSplit(5) & "÷" & stText & "÷" & " +"

                        Case "Text unten", "Text oben"
                            TextUpdateId(ConnString, "tblMakroKetteCommandEnum", id, "EnumWert", stText)
                            TreeViewMKPub.SelectedNode.Text = txtSplit(0) & "÷" & txtSplit(1) & "÷" & txtSplit(2) & "÷" & txtSplit(3) & "÷" & txtSplit(4) & "÷" & txtSplit(5) & "÷" & stText & "÷" & " +"


                        Case "Welle", "Bohrung", "Pos-X", "Pos-Y", "TableTemplate", "AnchorX", "AnchorY", "Blatt Vorlage", "Min Wert", "Max Wert", "Blattname"
                            TextUpdateId(ConnString, "tblMakroKetteCommandEnum", id, "EnumWert", stText)
                            ' E.g. node 'a÷12÷b÷c÷d÷Welle÷g6÷ +' edited to 'h7' writes h7 into
                            ' EnumWert of row 12, and the node becomes 'a÷12÷b÷c÷d÷Welle÷h7÷ +'.
                            TreeViewMKPub.SelectedNode.Text = txtSplit(0) & "÷" & txtSplit(1) & "÷" & txtSplit(2) & "÷" & txtSplit(3) & "÷" & txtSplit(4) & "÷" & txtSplit(5) & "÷" & stText & "÷" & " +"

                    End Select
            End Select

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            ' Missing controls, short node text, failed conversions and failed updates all end
            ' here. A database update made before the failure is not undone.
            Me.Cursor = Cursors.Default
            MessageBox.Show("TxtSaveAfterChange:    " & ex.Message)
        End Try
    End Sub

    '############################################################################################################
    '#########################  T E X T   B O X   F Ü R   E N U M   W E R T E   ############################
    '############################################################################################################
    Private Function TextBoxEnumText(strEnumName As String) As String
        ' Names not matched below keep this message, which says the value must be picked from a
        ' list by double-clicking.
        Dim stText As String = "Nur Werte aus der Liste sind zulässig! (DoppeltClick)"
        Try
            ' Most names return themselves as the hint, Anpassung names add '(Nummer)', and the
            ' text-style names ask for the text to be written.
            Select Case strEnumName
                Case "Eigenschaften Name"
                    stText = "Eigenschaften Name"
                Case "Konfigurationen"
                    stText = "KonfName1; KonfName2; KonfName3"
                Case "Text1"
                    stText = "Text1"
                Case "Text2"
                    stText = "Text2"
                Case "Text3"
                    stText = "Text3"
                Case "Text4"
                    stText = "Text4"
                Case "Anzeigestatus 1"
                    stText = "Anzeigestatus 1"
                Case "Anzeigestatus 2"
                    stText = "Anzeigestatus 2"
                Case "Anzeigestatus 3"
                    stText = "Anzeigestatus 3"
                Case "Anpassung A0"
                    stText = "Anpassung A0 (Nummer)"
                Case "Anpassung A1"
                    stText = "Anpassung A1 (Nummer)"
                Case "Anpassung A2"
                    stText = "Anpassung A2 (Nummer)"
                Case "Anpassung A3"
                    stText = "Anpassung A3 (Nummer)"
                Case "Anpassung A4"
                    stText = "Anpassung A4 (Nummer)"
                'Zeichnung oder Umrechnung
                Case "Nur Text"
                    stText = "Text schreiben"
                Case "Prefix"
                    stText = "Prefix schreiben"
                Case "Suffix"
                    stText = "Suffix schreiben"
                Case "Text oben"
                    stText = "Text oben schreiben"
                Case "Text unten"
                    stText = "Text unten schreiben"
                Case "Welle"
                    ' Welle and Bohrung default to the fit tolerance classes h7 for a shaft and H7
                    ' for a hole.
                    stText = "h7"
                Case "Bohrung"
                    stText = "H7"
                Case "Pos-X"
                    stText = "Pos-X"
                Case "Pos-Y"
                    stText = "Pos-Y"
                Case "TableTemplate"
                    stText = "TableTemplate"
                Case "AnchorX"
                    stText = "AnchorX"
                Case "AnchorY"
                    stText = "AnchorY"
                Case "Blatt Vorlage"
                    stText = "Blatt Vorlage"
                Case "Blattname"
                    stText = "Blattname"
                Case "Min Wert"
                    ' Min Wert and Max Wert share the same default.
                    stText = "10"
                Case "Max Wert"
                    stText = "10"
            End Select
        Catch ex As Exception
            MessageBox.Show("TextBoxEnumText: " & ex.Message)
        End Try
        ' stText is replaced only on a match, so the list message is also returned if the Catch
        ' runs before any assignment.
        Return stText
    End Function

End Class
End Namespace
