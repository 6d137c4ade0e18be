' Saves a setting whenever the user edits one of the settings controls. The sender's Name decides
' which Settings property receives the TextBox text or the ListBox selection. Each change is
' written as a line to the lstNestSw log, then Settings.Save() is called, a blank separator line
' is appended and the log selects its last entry. Neither handler rethrows an exception: each
' shows it in a message box prefixed with its own name.
Imports SolidWorks.Interop.sldworks
Imports Devart.Data.SQLite
Namespace SwMakroNest
Partial Public Class MakroBox01
    Inherits System.Windows.Forms.Form


    '#########################################################------SETTING------######################################################### 

    Private Sub SettSave(sender As Object, e As EventArgs)
        Try
            ' sender is typed Object, so .name is resolved by late binding at runtime. A sender
            ' without a name member raises an exception that the Catch below reports.
            Dim sBoxName As String = sender.name
            ' CType throws if the sender is not a TextBox, so this handler only works for TextBox
            ' controls. The failure goes to the Catch, before any setting is changed.
            Dim sBox As TextBox = CType(sender, TextBox)
            ' Each Case label is a control's Name. If a control is renamed, or a name matches no
            ' Case, nothing is assigned or logged, but Save and the blank separator line still
            ' run.
            Select Case sBoxName
                ' Template-path boxes use a "txt" prefix, so the Name here is "txtA0" while the
                ' property is VorlageA0.
                Case "txtA0"
                    Settings.VorlageA0 = sBox.Text
                    lstNestSw.Items.Add("Einstellung: VorlageA0 ist geändert zu:" & sBox.Text)
                Case "txtA1"
                    Settings.VorlageA1 = sBox.Text
                    lstNestSw.Items.Add("Einstellung: VorlageA1 ist geändert zu:" & sBox.Text)
                Case "txtA2"
                    Settings.VorlageA2 = sBox.Text
                    lstNestSw.Items.Add("Einstellung: VorlageA2 ist geändert zu:" & sBox.Text)
                Case "txtA3"
                    Settings.VorlageA3 = sBox.Text
                    lstNestSw.Items.Add("Einstellung: VorlageA3 ist geändert zu:" & sBox.Text)
                Case "txtA4_H"
                    Settings.VorlageA4_H = sBox.Text
                    lstNestSw.Items.Add("Einstellung: VorlageA4_H ist geändert zu:" & sBox.Text)
                Case "txtA4_V"
                    Settings.VorlageA4_V = sBox.Text
                    lstNestSw.Items.Add("Einstellung: VorlageA4_V ist geändert zu:" & sBox.Text)
                ' The three parts-list boxes, txtSlA to txtSlC, map to StListeA to StListeC. Their
                ' log text names the setting in words instead of by its property name.
                Case "txtSlA"
                    Settings.StListeA = sBox.Text
                    lstNestSw.Items.Add("Einstellung:Stückliste A ist geändert zu:" & sBox.Text)
                Case "txtSlB"
                    Settings.StListeB = sBox.Text
                    lstNestSw.Items.Add("Einstellung:Stückliste B ist geändert zu:" & sBox.Text)
                Case "txtSlC"
                    Settings.StListeC = sBox.Text
                    lstNestSw.Items.Add("Einstellung:Stückliste C ist geändert zu:" & sBox.Text)
                ' The property-table boxes have no "txt" prefix. Their Name equals the property
                ' name exactly: three groups (A, B, C) with indices 0 to 9 each, giving 30 cases.
                Case "EigTblA_0"
                    Settings.EigTblA_0 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_0 ist geändert zu:" & sBox.Text)
                Case "EigTblA_1"
                    Settings.EigTblA_1 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_1 ist geändert zu:" & sBox.Text)
                Case "EigTblA_2"
                    Settings.EigTblA_2 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_2 ist geändert zu:" & sBox.Text)
                Case "EigTblA_3"
                    Settings.EigTblA_3 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_3 ist geändert zu:" & sBox.Text)
                Case "EigTblA_4"
                    Settings.EigTblA_4 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_4 ist geändert zu:" & sBox.Text)
                Case "EigTblA_5"
                    Settings.EigTblA_5 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_5 ist geändert zu:" & sBox.Text)
                Case "EigTblA_6"
                    Settings.EigTblA_6 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_6 ist geändert zu:" & sBox.Text)
                Case "EigTblA_7"
                    Settings.EigTblA_7 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_7 ist geändert zu:" & sBox.Text)
                Case "EigTblA_8"
                    Settings.EigTblA_8 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_8 ist geändert zu:" & sBox.Text)
                Case "EigTblA_9"
                    Settings.EigTblA_9 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_9 ist geändert zu:" & sBox.Text)
                Case "EigTblB_0"
                    Settings.EigTblB_0 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_0 ist geändert zu:" & sBox.Text)
                Case "EigTblB_1"
                    Settings.EigTblB_1 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_1 ist geändert zu:" & sBox.Text)
                Case "EigTblB_2"
                    Settings.EigTblB_2 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_2 ist geändert zu:" & sBox.Text)
                Case "EigTblB_3"
                    Settings.EigTblB_3 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_3 ist geändert zu:" & sBox.Text)
                Case "EigTblB_4"
                    Settings.EigTblB_4 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_4 ist geändert zu:" & sBox.Text)
                Case "EigTblB_5"
                    Settings.EigTblB_5 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_5 ist geändert zu:" & sBox.Text)
                Case "EigTblB_6"
                    Settings.EigTblB_6 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_6 ist geändert zu:" & sBox.Text)
                Case "EigTblB_7"
                    Settings.EigTblB_7 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_7 ist geändert zu:" & sBox.Text)
                Case "EigTblB_8"
                    Settings.EigTblB_8 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_8 ist geändert zu:" & sBox.Text)
                Case "EigTblB_9"
                    Settings.EigTblB_9 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_9 ist geändert zu:" & sBox.Text)
                Case "EigTblC_0"
                    Settings.EigTblC_0 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_0 ist geändert zu:" & sBox.Text)
                Case "EigTblC_1"
                    Settings.EigTblC_1 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_1 ist geändert zu:" & sBox.Text)
                Case "EigTblC_2"
                    Settings.EigTblC_2 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_2 ist geändert zu:" & sBox.Text)
                Case "EigTblC_3"
                    Settings.EigTblC_3 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_3 ist geändert zu:" & sBox.Text)
                Case "EigTblC_4"
                    Settings.EigTblC_4 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_4 ist geändert zu:" & sBox.Text)
                Case "EigTblC_5"
                    Settings.EigTblC_5 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_5 ist geändert zu:" & sBox.Text)
                Case "EigTblC_6"
                    Settings.EigTblC_6 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_6 ist geändert zu:" & sBox.Text)
                Case "EigTblC_7"
                    Settings.EigTblC_7 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_7 ist geändert zu:" & sBox.Text)
                Case "EigTblC_8"
                    Settings.EigTblC_8 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_8 ist geändert zu:" & sBox.Text)
                Case "EigTblC_9"
                    Settings.EigTblC_9 = sBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_9 ist geändert zu:" & sBox.Text)
            End Select
            ' Save comes after the log line. If it throws, the log already shows the change, but
            ' the Catch skips the blank separator and the reselect.
            Settings.Save()
            ' The empty entry separates this change from the next one in the log.
            lstNestSw.Items.Add("")
            ' Selecting index Count - 1 scrolls the list to the newest entry. The blank line was
            ' just added, so Count is at least 1 and the index is never -1.
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
        Catch ex As Exception
            ' The prefix names the handler, so a user can tell apart failures from this handler
            ' and from SettSaveListBox.
            MessageBox.Show("SettSave: " & ex.Message)
        End Try
    End Sub
    Private Sub SettSaveListBox(sender As Object, e As EventArgs)
        Try
            ' Uses the same late-bound Name lookup as SettSave, so a sender without a name member
            ' ends in the Catch.
            Dim sBoxName As String = sender.name
            ' This handler only accepts ListBox senders; any other control type throws here and is
            ' reported by the Catch.
            Dim sBox As ListBox = CType(sender, ListBox)
            Select Case sBoxName
                Case "LstBoxSort"
                    ' SelectedItem is an Object, so the assignment converts it implicitly to the
                    ' type of MakroSort. With no selection it is Nothing, and & renders Nothing as
                    ' an empty string in the log line.
                    Settings.MakroSort = sBox.SelectedItem
                    lstNestSw.Items.Add("Einstellung: MakroSort ist geändert zu:" & sBox.SelectedItem)
            End Select
            ' Runs even when the sender is not LstBoxSort, just as in SettSave.
            Settings.Save()
            lstNestSw.Items.Add("")
            ' Re-selects the last log entry, the blank separator, so the newest entry stays
            ' visible.
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
        Catch ex As Exception
            MessageBox.Show("SettSaveListBox: " & ex.Message)
        End Try
    End Sub

End Class
End Namespace
