' Writes values from settings controls on the form back to the matching Settings properties and
' records each change in the lstNestSw log. For each event, a handler casts the sender, picks the
' target property by comparing the control's name against fixed strings, assigns the value and
' appends a German log line. It then calls Settings.Save, appends a blank separator line and
' selects the last log entry. Any exception, including a failed cast, is caught and shown in a
' message box prefixed with the handler's name, so no error leaves the handler.
Namespace NestSw
Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes the standard (sender, EventArgs) signature, so it can serve as the handler for many
    ''' text boxes at once. The sender's Name chooses which Settings property receives the box's
    ''' current Text.
    ''' </summary>
    Private Sub SettSave(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Throws InvalidCastException when the sender is not a TextBox. The Catch block
            ' reports it and nothing is assigned or saved.
            Dim txtBox As TextBox = CType(sender, TextBox)
            ' Reads Name on the Object through late binding rather than through the cast variable.
            ' When no case matches, nothing is assigned, but Settings.Save and the blank log line
            ' below still run.
            Select Case sender.name
                ' Six template cases map a control name to a property by swapping the "txt" prefix
                ' for "Vorlage". For example, "txtA4_H" writes VorlageA4_H.
                Case "txtA0"
                    Settings.VorlageA0 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung: VorlageA0 ist geändert zu:" & txtBox.Text)
                Case "txtA1"
                    Settings.VorlageA1 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung: VorlageA1 ist geändert zu:" & txtBox.Text)
                Case "txtA2"
                    Settings.VorlageA2 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung: VorlageA2 ist geändert zu:" & txtBox.Text)
                Case "txtA3"
                    Settings.VorlageA3 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung: VorlageA3 ist geändert zu:" & txtBox.Text)
                Case "txtA4_H"
                    Settings.VorlageA4_H = txtBox.Text
                    lstNestSw.Items.Add("Einstellung: VorlageA4_H ist geändert zu:" & txtBox.Text)
                Case "txtA4_V"
                    Settings.VorlageA4_V = txtBox.Text
                    lstNestSw.Items.Add("Einstellung: VorlageA4_V ist geändert zu:" & txtBox.Text)

                ' The three parts-list boxes, txtSlA through txtSlC, feed StListeA through
                ' StListeC.
                Case "txtSlA"
                    Settings.StListeA = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:Stückliste A ist geändert zu:" & txtBox.Text)
                Case "txtSlB"
                    Settings.StListeB = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:Stückliste B ist geändert zu:" & txtBox.Text)
                Case "txtSlC"
                    Settings.StListeC = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:Stückliste C ist geändert zu:" & txtBox.Text)


                ' The EigTbl controls carry the same name as their Settings property, so the name
                ' maps to the property unchanged. There are thirty of them, ten each for tables A,
                ' B and C with indexes 0 to 9. A new control of this kind needs its own Case here.
                Case "EigTblA_0"
                    Settings.EigTblA_0 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_0 ist geändert zu:" & txtBox.Text)
                Case "EigTblA_1"
                    Settings.EigTblA_1 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_1 ist geändert zu:" & txtBox.Text)
                Case "EigTblA_2"
                    Settings.EigTblA_2 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_2 ist geändert zu:" & txtBox.Text)
                Case "EigTblA_3"
                    Settings.EigTblA_3 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_3 ist geändert zu:" & txtBox.Text)
                Case "EigTblA_4"
                    Settings.EigTblA_4 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_4 ist geändert zu:" & txtBox.Text)
                Case "EigTblA_5"
                    Settings.EigTblA_5 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_5 ist geändert zu:" & txtBox.Text)
                Case "EigTblA_6"
                    Settings.EigTblA_6 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_6 ist geändert zu:" & txtBox.Text)
                Case "EigTblA_7"
                    Settings.EigTblA_7 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_7 ist geändert zu:" & txtBox.Text)
                Case "EigTblA_8"
                    Settings.EigTblA_8 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_8 ist geändert zu:" & txtBox.Text)
                Case "EigTblA_9"
                    Settings.EigTblA_9 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_9 ist geändert zu:" & txtBox.Text)


                Case "EigTblB_0"
                    Settings.EigTblB_0 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_0 ist geändert zu:" & txtBox.Text)
                Case "EigTblB_1"
                    Settings.EigTblB_1 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_1 ist geändert zu:" & txtBox.Text)
                Case "EigTblB_2"
                    Settings.EigTblB_2 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_2 ist geändert zu:" & txtBox.Text)
                Case "EigTblB_3"
                    Settings.EigTblB_3 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_3 ist geändert zu:" & txtBox.Text)
                Case "EigTblB_4"
                    Settings.EigTblB_4 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_4 ist geändert zu:" & txtBox.Text)
                Case "EigTblB_5"
                    Settings.EigTblB_5 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_5 ist geändert zu:" & txtBox.Text)
                Case "EigTblB_6"
                    Settings.EigTblB_6 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_6 ist geändert zu:" & txtBox.Text)
                Case "EigTblB_7"
                    Settings.EigTblB_7 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_7 ist geändert zu:" & txtBox.Text)
                Case "EigTblB_8"
                    Settings.EigTblB_8 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_8 ist geändert zu:" & txtBox.Text)
                Case "EigTblB_9"
                    Settings.EigTblB_9 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_9 ist geändert zu:" & txtBox.Text)


                Case "EigTblC_0"
                    Settings.EigTblC_0 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_0 ist geändert zu:" & txtBox.Text)
                Case "EigTblC_1"
                    Settings.EigTblC_1 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_1 ist geändert zu:" & txtBox.Text)
                Case "EigTblC_2"
                    Settings.EigTblC_2 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_2 ist geändert zu:" & txtBox.Text)
                Case "EigTblC_3"
                    Settings.EigTblC_3 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_3 ist geändert zu:" & txtBox.Text)
                Case "EigTblC_4"
                    Settings.EigTblC_4 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_4 ist geändert zu:" & txtBox.Text)
                Case "EigTblC_5"
                    Settings.EigTblC_5 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_5 ist geändert zu:" & txtBox.Text)
                Case "EigTblC_6"
                    Settings.EigTblC_6 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_6 ist geändert zu:" & txtBox.Text)
                Case "EigTblC_7"
                    Settings.EigTblC_7 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_7 ist geändert zu:" & txtBox.Text)
                Case "EigTblC_8"
                    Settings.EigTblC_8 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_8 ist geändert zu:" & txtBox.Text)
                Case "EigTblC_9"
                    Settings.EigTblC_9 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_9 ist geändert zu:" & txtBox.Text)
            End Select
            ' Save runs once after the Select, not inside each case, so every event triggers
            ' exactly one save.
            Settings.Save()
            ' The empty item separates one change's log entry from the next.
            lstNestSw.Items.Add("")
            ' The blank line was just added, so Count is at least 1 and the index is never -1. For
            ' example, a log with 5 items grows to 7 and index 6, the newest line, is selected,
            ' which scrolls the log to the end.
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
        Catch ex As Exception
            ' The message names the handler, so a failure here can be told apart from one in
            ' SettSaveListBox.
            MessageBox.Show("SettSave: " & ex.Message())
        End Try
    End Sub

    ''' <summary>
    ''' Works like SettSave but for list boxes, where the value saved is the selected item rather
    ''' than text.
    ''' </summary>
    Private Sub SettSaveListBox(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim lst As ListBox = CType(sender, ListBox)
            ' "LstBoxSort" is the only name handled. Any other list box still causes a save and a
            ' blank log line.
            Select Case sender.name
                Case "LstBoxSort"
                    ' SelectedItem is an Object and is assigned as it is. When nothing is selected
                    ' it is Nothing, and the & concatenation in the log line treats that as an
                    ' empty string.
                    Settings.MakroSort = lst.SelectedItem
                    lstNestSw.Items.Add("Einstellung: MakroSort ist geändert zu:" & lst.SelectedItem)
            End Select
            ' Saves on every call, even when the sender matched no case.
            Settings.Save()
            lstNestSw.Items.Add("")
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
        Catch ex As Exception
            ' The message names this handler, which separates its failures from those reported by
            ' SettSave.
            MessageBox.Show("SettSaveListBox: " & ex.Message())
        End Try
    End Sub


End Class
End Namespace
