Imports System.Reflection
Imports NestSw

''' <summary>Settings pages, chain order, window size and Esc.</summary>
Public Class WindowTests
    Private Shared Function OpenSettingsPage(form As FormNest01, item As String) As FlowLayoutPanel
        Dim menu = CType(GetField(form, "TsmEinstellungen"), ToolStripMenuItem)
        menu.DropDownItems(item).PerformClick()
        Return CType(GetField(form, "flpNestSw"), FlowLayoutPanel).Controls.OfType(Of FlowLayoutPanel).Single
    End Function

    ' A sheet template edited on its page is saved when the box is left, and a new settings
    ' object (as after a restart) reads it back, with the other settings as they were.
    <Fact>
    Public Sub SettingsPageSavesAnEditedBoxOnLeave()
        NewWorkDir()
        Dim form = ShowForm()
        Dim page = OpenSettingsPage(form, "TsddBlattFormate")
        Dim box = page.Controls.OfType(Of TextBox).Single(Function(t) t.Name = "txtA3")
        Assert.Equal(NewSettings().VorlageA3, box.Text)
        Dim template = "C:\Vorlagen\a3-" & Guid.NewGuid.ToString("N") & ".slddrt"
        box.Text = template
        Raise(box, "OnLeave")
        Dim restarted = NewSettings()
        Assert.Equal(template, restarted.VorlageA3)
        Assert.Equal(restarted.Properties("VorlageA0").DefaultValue, restarted.VorlageA0)
        Assert.Contains("Einstellung: VorlageA3 ist geändert zu:" & template, CType(GetField(form, "lstNestSw"), ListBox).Items.Cast(Of String))
        form.Dispose()
    End Sub

    ' Error path: a box whose name is no setting changes none, and the log gets only its blank line.
    <Fact>
    Public Sub BoxNamedNoSettingChangesNothing()
        NewWorkDir()
        Dim form = ShowForm()
        OpenSettingsPage(form, "TsddStuecklisteVorlage")
        Dim before = NewSettings().StListeA
        CallPrivate(form, "SettSave", New TextBox With {.Name = "txtSlZ", .Text = "C:\x.sldbomtbt"}, EventArgs.Empty)
        Assert.Equal(before, NewSettings().StListeA)
        Assert.Equal({""}, CType(GetField(form, "lstNestSw"), ListBox).Items.Cast(Of String))
        form.Dispose()
    End Sub

    ' Double-clicking "Nutzung" in the sort list saves it, and the chain buttons then stand in
    ' Nutzung order.
    <Fact>
    Public Sub ChainOrderFollowsTheSavedSort()
        NewWorkDir()
        Dim often = AddChain("A oft", "Yes", "No", "No", 9)
        Dim never = AddChain("B nie", "Yes", "No", "No", 0)
        Dim sometimes = AddChain("C manchmal", "Yes", "No", "No", 3)
        Dim form = ShowForm()
        Dim saved = NewSettings().MakroSort
        Try
            Dim list = OpenSettingsPage(form, "TsddMeineEinstellungen").Controls.OfType(Of ListBox).Single(Function(l) l.Name = "LstBoxSort")
            Assert.Equal(saved, list.SelectedItem)
            list.SelectedItem = "Nutzung"
            Raise(list, "OnDoubleClick")
            Assert.Equal("Nutzung", NewSettings().MakroSort)
            form.Dispose()
            form = ShowForm()
            CallPrivate(form, "MakroKetteEin", "TsmSldPrt")
            Dim buttons = CType(GetField(form, "flpNestSw"), FlowLayoutPanel).Controls.OfType(Of FlowLayoutPanel).Single.Controls.OfType(Of Button)
            Assert.Equal({never, sometimes, often}, buttons.Select(Function(b) b.Name))
        Finally
            Dim settings = NewSettings()
            settings.MakroSort = saved
            settings.Save()
            form.Dispose()
        End Try
    End Sub

    ' Esc pressed while a chain button has the focus reaches the form and asks to exit; No keeps it open.
    <Fact>
    Public Sub EscOnAFocusedButtonAsksToExit()
        NewWorkDir()
        AddChain("Teil", "Yes", "No", "No")
        Dim form = ShowForm()
        Dim button = CType(GetField(form, "flpNestSw"), FlowLayoutPanel).Controls.OfType(Of FlowLayoutPanel).First.Controls.OfType(Of Button).First
        button.Focus()
        Dim key = Message.Create(button.Handle, &H100, New IntPtr(Keys.Escape), IntPtr.Zero)
        Using answers As New ModalAnswers(DialogResult.No)
            GetType(Control).GetMethod("ProcessKeyMessage", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(button, {key})
            Assert.Equal({"Do you want to exit?"}, answers.Texts)
        End Using
        Assert.False(form.IsDisposed)
        form.Dispose()
    End Sub

    ' The start places the window 20 px inside the next screen's working area (one screen:
    ' the first), and "Grosse 1920x1080" sets it back to 1880 x 1000.
    <Fact>
    Public Sub WindowPlacedAndSized()
        NewWorkDir()
        Dim form = ShowForm()
        Dim area = Screen.AllScreens(0).WorkingArea
        Assert.Equal(area.X + 20, form.Left)
        Assert.Equal(area.Y + 20, form.Top)
        form.Size = New Drawing.Size(700, 500)
        CallPrivate(form, "StandardGrosse", Nothing, Nothing)
        Assert.Equal(New Drawing.Size(1880, 1000), form.Size)
        form.Dispose()
    End Sub
End Class
