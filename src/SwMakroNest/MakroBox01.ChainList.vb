' Builds the macro-chain button area of the form from a SQLite database. MakroKetteEin chooses, by
' menu command name, which groups of chains to show; it reads each group from tblMakroKette by its
' SldPrt, SldAsm and SldDrw flags and sizes one FlowLayoutPanel per group to hold rows of six
' buttons. Each chain is handed to AddNeuMakroKetteFlow, which makes the button and builds its
' tooltip from the matching rows of tblMakroKetteCommandEnum. The height left over goes to a list
' box added last to flpNestSw and kept in lstNestSw. Both methods open their own connections from
' ConnString, and each call clears flpNestSw and the tooltips first, so the area is rebuilt from
' scratch.
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Text
Imports SolidWorks.Interop.sldworks
Imports System.ComponentModel
Imports Devart.Data.SQLite
Imports System.Data
Imports Devart.Data

Namespace SwMakroNest
Partial Public Class MakroBox01

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills flpNestSw with one panel per group of chains, then a list box below them. Panels are
    ''' added to the flow container in the order they are built, which is their on-screen order.
    ''' </summary>
    Private Sub MakroKetteEin(ByVal strComName As String)
        'strComName: Befehlsname (aus MenuBez) der Befehle aus Menüs/Symbolleiste
        Me.Cursor = Cursors.WaitCursor

        ' L is the usable width for every panel; H starts as the usable height and is reduced by
        ' each panel, so the list box at the end gets what remains.
        Dim L, H As Long
        Dim intButton As Integer
        Dim con As New SQLiteConnection(ConnString) 'Database
        Dim cmd As SQLiteCommand
        Dim dr As SQLiteDataReader

        ' Clearing first lets a repeated call replace the earlier panels instead of stacking new
        ' ones below them. ToolTip1 is cleared because AddNeuMakroKetteFlow sets a tooltip on
        ' every new button.
        flpNestSw.Controls.Clear()
        ToolTip1.RemoveAll()
        ' A 16 pixel margin is kept on both axes inside flpNestSw.
        L = flpNestSw.Width - 16
        H = flpNestSw.Height - 16

        Try
            Dim strSql As String
            ' The sort setting is pasted into each ORDER BY as text, so it must name a column of
            ' tblMakroKette for the queries to run.
            Dim strSort As String = Settings.MakroSort
            ' Only this line zeroes the counter before the first query of TsmMakro and before the
            ' TsmSldPrt query; the later groups reset it themselves.
            intButton = 0
            Dim ButtonName(0), ButtonText(0), strDb(0), ButtonBez(0), ButtonText2(0), strQuell(0) As String
            Dim intRow As Long
            Dim FlpTeil, FlpTeilBg, FlpBg, FlpBgZei, FlpZei, FlpZeiTeil, FlpZeiTeilBg As FlowLayoutPanel
            ' Panels all get the c0 background. Buttons of chains meant for one document type are
            ' white (c2, c3, c4), and buttons of chains flagged for two or three types are light
            ' gray (c5).
            Dim c0 As Color = Color.SkyBlue 'Hintergrund Panels
            Dim c2 As Color = Color.White 'Makros Teil
            Dim c3 As Color = Color.White 'Makros Background
            Dim c4 As Color = Color.White 'Makros Background Zeichnung
            Dim c5 As Color = Color.LightGray 'Makros Background Teil


            ' A command name matching no case builds no panels, so the list box gets the whole
            ' height.
            Select Case strComName

                ' Shows seven groups, one for each combination of the three flags except all 'No'.
                ' The flags are compared to the exact strings 'Yes' and 'No', so a row holding any
                ' other value in a flag lands in no group.
                Case "TsmMakro"
                    '----------------------------------------------------------
                    strSql = "Select * FROM tblMakroKette WHERE SldPrt = 'Yes' AND SldAsm = 'No' AND SldDrw = 'No' ORDER By " & strSort & " ASC;"
                    con.Open()
                    cmd = con.CreateCommand()
                    cmd.CommandText = strSql
                    ' Each group starts with empty arrays, so a group without rows shows no button.
                    ReDim ButtonName(-1), ButtonText(-1)
                    ' Arrays grow by one per row, so after the loop they hold exactly the rows
                    ' read, in the sort order.
                    dr = cmd.ExecuteReader()
                    While dr.Read()
                        ReDim Preserve ButtonName(intButton)
                        ReDim Preserve ButtonText(intButton)
                        ButtonName(intButton) = dr("MakroKetteName")
                        ButtonText(intButton) = dr("MakroKetteText")
                        intButton = intButton + 1
                    End While
                    ' Turns the count into the last index: 0 rows gives -1, 1 row gives 0. The row
                    ' arithmetic below depends on this.
                    intButton = intButton - 1
                    dr.Close()
                    con.Close()
                    If Not con Is Nothing AndAlso con.State = ConnectionState.Open Then
                        con.Close()
                    End If


                    ' Panel height is 38 pixels per row of six buttons. With 7 buttons the last
                    ' index is 6, Int(6/6)+1 = 2 rows, 76 pixels; with 6 buttons Int(5/6)+1 = 1
                    ' row, 38 pixels; with none, Int(-1/6) rounds down to -1, so the height is 0.
                    intRow = 38 * (Int(intButton / 6) + 1)
                    ' The extra 8 pixels cover the gap between panels in the flow container.
                    H = H - (intRow + 8)

                    ' First group: chains flagged for SldPrt only.
                    FlpTeil = New FlowLayoutPanel()
                    flpNestSw.Controls.Add(FlpTeil)
                    FlpTeil.Name = "FlpTeil"
                    FlpTeil.Width = L
                    FlpTeil.Height = intRow
                    FlpTeil.BackColor = c0
                    FlpTeil.AutoScroll = True
                    FlpTeil.Controls.Clear()
                    FlpTeil.BorderStyle = BorderStyle.FixedSingle
                    ' When the group is empty the upper bound is -1 and the loop does not run.
                    For intButton = 0 To ButtonName.GetUpperBound(0)
                        ' Button width is a sixth of the panel less 8 pixels, so six fit in a row
                        ' with their margins; for L = 600 each button is 92 wide. The loop leaves
                        ' intButton one past the last index.
                        AddNeuMakroKetteFlow(FlpTeil, ButtonName(intButton), ButtonText(intButton), L / 6 - 8, 30, c2)
                    Next

                    '----------------------------------------------------------
                    strSql = "Select * FROM tblMakroKette WHERE SldPrt = 'Yes' AND SldAsm = 'Yes' AND SldDrw = 'No' ORDER By " & strSort & " ASC;"
                    ' Second group: chains flagged for SldPrt and SldAsm but not SldDrw.
                    con.Open()
                    cmd = con.CreateCommand()
                    cmd.CommandText = strSql
                    ' The counter must go back to 0 here because the For loop above left it past
                    ' the last index, and ReDim Preserve would otherwise start beyond element 0.
                    intButton = 0
                    ReDim ButtonName(-1), ButtonText(-1)
                    dr = cmd.ExecuteReader()
                    While dr.Read()
                        ReDim Preserve ButtonName(intButton)
                        ReDim Preserve ButtonText(intButton)
                        ButtonName(intButton) = dr("MakroKetteName")
                        ButtonText(intButton) = dr("MakroKetteText")
                        intButton = intButton + 1
                    End While
                    intButton = intButton - 1
                    dr.Close()
                    con.Close()
                    If Not con Is Nothing AndAlso con.State = ConnectionState.Open Then
                        con.Close()
                    End If

                    intRow = 38 * (Int(intButton / 6) + 1)
                    H = H - (intRow + 8)

                    FlpTeilBg = New FlowLayoutPanel()
                    flpNestSw.Controls.Add(FlpTeilBg)
                    FlpTeilBg.Name = "FlpTeilBg"
                    FlpTeilBg.Width = L
                    FlpTeilBg.Height = intRow
                    FlpTeilBg.BackColor = c0
                    FlpTeilBg.AutoScroll = True
                    FlpTeilBg.Controls.Clear()
                    FlpTeilBg.BorderStyle = BorderStyle.FixedSingle

                    For intButton = 0 To ButtonName.GetUpperBound(0)
                        ' Two-type chains use the gray c5 to set them apart from the single-type
                        ' groups.
                        AddNeuMakroKetteFlow(FlpTeilBg, ButtonName(intButton), ButtonText(intButton), L / 6 - 8, 30, c5)
                    Next

                    '----------------------------------------------------------
                    strSql = "Select * FROM tblMakroKette WHERE SldPrt = 'No' AND SldAsm = 'Yes' AND SldDrw = 'No' ORDER By " & strSort & " ASC;"
                    ' Third group: chains flagged for SldAsm only.
                    con.Open()
                    cmd = con.CreateCommand()
                    cmd.CommandText = strSql
                    intButton = 0
                    ReDim ButtonName(-1), ButtonText(-1)
                    dr = cmd.ExecuteReader()
                    While dr.Read()
                        ReDim Preserve ButtonName(intButton)
                        ReDim Preserve ButtonText(intButton)
                        ButtonName(intButton) = dr("MakroKetteName")
                        ButtonText(intButton) = dr("MakroKetteText")
                        intButton = intButton + 1
                    End While
                    intButton = intButton - 1
                    dr.Close()
                    con.Close()
                    If Not con Is Nothing AndAlso con.State = ConnectionState.Open Then
                        con.Close()
                    End If

                    intRow = 38 * (Int(intButton / 6) + 1)
                    H = H - (intRow + 8)

                    FlpBg = New FlowLayoutPanel()
                    flpNestSw.Controls.Add(FlpBg)
                    FlpBg.Name = "FlpBg"
                    FlpBg.Width = L
                    FlpBg.Height = intRow
                    FlpBg.BackColor = c0
                    FlpBg.AutoScroll = True
                    FlpBg.Controls.Clear()
                    FlpBg.BorderStyle = BorderStyle.FixedSingle

                    For intButton = 0 To ButtonName.GetUpperBound(0)
                        AddNeuMakroKetteFlow(FlpBg, ButtonName(intButton), ButtonText(intButton), L / 6 - 8, 30, c3)
                    Next

                    '----------------------------------------------------------
                    'MakroKette für Background, Zeichnung
                    strSql = "Select * FROM tblMakroKette WHERE SldPrt = 'No' AND SldAsm = 'Yes' AND SldDrw = 'Yes' ORDER By " & strSort & " ASC;"
                    ' Fourth group: chains flagged for SldAsm and SldDrw but not SldPrt.
                    con.Open()
                    cmd = con.CreateCommand()
                    cmd.CommandText = strSql
                    intButton = 0
                    ReDim ButtonName(-1), ButtonText(-1)
                    dr = cmd.ExecuteReader()
                    While dr.Read()
                        ReDim Preserve ButtonName(intButton)
                        ReDim Preserve ButtonText(intButton)
                        ButtonName(intButton) = dr("MakroKetteName")
                        ButtonText(intButton) = dr("MakroKetteText")
                        intButton = intButton + 1
                    End While
                    intButton = intButton - 1
                    dr.Close()
                    con.Close()
                    If Not con Is Nothing AndAlso con.State = ConnectionState.Open Then
                        con.Close()
                    End If

                    intRow = 38 * (Int(intButton / 6) + 1)
                    H = H - (intRow + 8)

                    FlpBgZei = New FlowLayoutPanel()
                    flpNestSw.Controls.Add(FlpBgZei)
                    FlpBgZei.Name = "FlpBgZei"
                    FlpBgZei.Width = L
                    FlpBgZei.Height = intRow
                    FlpBgZei.BackColor = c0
                    FlpBgZei.AutoScroll = True
                    FlpBgZei.Controls.Clear()
                    FlpBgZei.BorderStyle = BorderStyle.FixedSingle

                    For intButton = 0 To ButtonName.GetUpperBound(0)
                        AddNeuMakroKetteFlow(FlpBgZei, ButtonName(intButton), ButtonText(intButton), L / 6 - 8, 30, c5)
                    Next

                    '----------------------------------------------------------
                    'MakroKette nur für Zeichnung
                    strSql = "Select * FROM tblMakroKette WHERE SldPrt = 'No' AND SldAsm = 'No' AND SldDrw = 'Yes' ORDER By " & strSort & " ASC;"
                    ' Fifth group: chains flagged for SldDrw only.
                    con.Open()
                    cmd = con.CreateCommand()
                    cmd.CommandText = strSql
                    intButton = 0
                    ReDim ButtonName(-1), ButtonText(-1)
                    dr = cmd.ExecuteReader()
                    While dr.Read()
                        ReDim Preserve ButtonName(intButton)
                        ReDim Preserve ButtonText(intButton)
                        ButtonName(intButton) = dr("MakroKetteName")
                        ButtonText(intButton) = dr("MakroKetteText")
                        intButton = intButton + 1
                    End While
                    intButton = intButton - 1
                    dr.Close()
                    con.Close()
                    If Not con Is Nothing AndAlso con.State = ConnectionState.Open Then
                        con.Close()
                    End If

                    intRow = 38 * (Int(intButton / 6) + 1)
                    H = H - (intRow + 8)

                    FlpZei = New FlowLayoutPanel()
                    flpNestSw.Controls.Add(FlpZei)
                    FlpZei.Name = "FlpZei"
                    FlpZei.Width = L
                    FlpZei.Height = intRow
                    FlpZei.BackColor = c0
                    FlpZei.AutoScroll = True
                    FlpZei.Controls.Clear()
                    FlpZei.BorderStyle = BorderStyle.FixedSingle

                    For intButton = 0 To ButtonName.GetUpperBound(0)
                        AddNeuMakroKetteFlow(FlpZei, ButtonName(intButton), ButtonText(intButton), L / 6 - 8, 30, c4)
                    Next

                    '----------------------------------------------------------
                    'MakroKette für Teil, Background, Zeichnung, aber nicht Baugruppe
                    strSql = "Select * FROM tblMakroKette WHERE SldPrt = 'Yes' AND SldAsm = 'No' AND SldDrw = 'Yes' ORDER By " & strSort & " ASC;"
                    ' Sixth group: chains flagged for SldPrt and SldDrw but not SldAsm.
                    con.Open()
                    cmd = con.CreateCommand()
                    cmd.CommandText = strSql
                    intButton = 0
                    ReDim ButtonName(-1), ButtonText(-1)
                    dr = cmd.ExecuteReader()
                    While dr.Read()
                        ReDim Preserve ButtonName(intButton)
                        ReDim Preserve ButtonText(intButton)
                        ButtonName(intButton) = dr("MakroKetteName")
                        ButtonText(intButton) = dr("MakroKetteText")
                        intButton = intButton + 1
                    End While
                    intButton = intButton - 1
                    dr.Close()
                    con.Close()
                    If Not con Is Nothing AndAlso con.State = ConnectionState.Open Then
                        con.Close()
                    End If

                    intRow = 38 * (Int(intButton / 6) + 1)
                    H = H - (intRow + 8)

                    FlpZeiTeil = New FlowLayoutPanel()
                    flpNestSw.Controls.Add(FlpZeiTeil)
                    FlpZeiTeil.Name = "FlpZeiTeil"
                    FlpZeiTeil.Width = L
                    FlpZeiTeil.Height = intRow
                    FlpZeiTeil.BackColor = c0
                    FlpZeiTeil.AutoScroll = True
                    FlpZeiTeil.Controls.Clear()
                    FlpZeiTeil.BorderStyle = BorderStyle.FixedSingle

                    For intButton = 0 To ButtonName.GetUpperBound(0)
                        AddNeuMakroKetteFlow(FlpZeiTeil, ButtonName(intButton), ButtonText(intButton), L / 6 - 8, 30, c5)
                    Next

                    '----------------------------------------------------------
                    'MakroKette für Teil, Background, Zeichnung, incl. Baugruppe
                    strSql = "Select * FROM tblMakroKette WHERE SldPrt = 'Yes' AND SldAsm = 'Yes' AND SldDrw = 'Yes' ORDER By " & strSort & " ASC;"
                    ' Seventh group: chains flagged for all three types.
                    con.Open()
                    cmd = con.CreateCommand()
                    cmd.CommandText = strSql
                    intButton = 0
                    ReDim ButtonName(-1), ButtonText(-1)
                    dr = cmd.ExecuteReader()
                    While dr.Read()
                        ReDim Preserve ButtonName(intButton)
                        ReDim Preserve ButtonText(intButton)
                        ButtonName(intButton) = dr("MakroKetteName")
                        ButtonText(intButton) = dr("MakroKetteText")
                        intButton = intButton + 1
                    End While
                    intButton = intButton - 1
                    dr.Close()
                    con.Close()
                    If Not con Is Nothing AndAlso con.State = ConnectionState.Open Then
                        con.Close()
                    End If

                    intRow = 38 * (Int(intButton / 6) + 1)
                    H = H - (intRow + 8)

                    FlpZeiTeilBg = New FlowLayoutPanel()
                    flpNestSw.Controls.Add(FlpZeiTeilBg)
                    FlpZeiTeilBg.Name = "FlpZeiTeil"
                    FlpZeiTeilBg.Width = L
                    FlpZeiTeilBg.Height = intRow
                    FlpZeiTeilBg.BackColor = c0
                    FlpZeiTeilBg.AutoScroll = True
                    FlpZeiTeilBg.Controls.Clear()
                    FlpZeiTeilBg.BorderStyle = BorderStyle.FixedSingle

                    For intButton = 0 To ButtonName.GetUpperBound(0)
                        AddNeuMakroKetteFlow(FlpZeiTeilBg, ButtonName(intButton), ButtonText(intButton), L / 6 - 8, 30, c5)
                    Next
                    '-----------------------------------------------------------------------------------------------------------

                Case "TsmSldPrt"
                    ' Unlike TsmMakro, a single panel holds every chain with SldPrt 'Yes',
                    ' whatever its other flags are. The counter was zeroed before the Select.
                    strSql = "Select * FROM tblMakroKette WHERE SldPrt = 'Yes' ORDER By " & strSort & " ASC;"
                    con.Open()
                    cmd = con.CreateCommand()
                    cmd.CommandText = strSql
                    ReDim ButtonName(-1), ButtonText(-1)
                    dr = cmd.ExecuteReader()
                    While dr.Read()
                        ReDim Preserve ButtonName(intButton)
                        ReDim Preserve ButtonText(intButton)
                        ButtonName(intButton) = dr("MakroKetteName")
                        ButtonText(intButton) = dr("MakroKetteText")
                        intButton = intButton + 1
                    End While
                    intButton = intButton - 1
                    dr.Close()
                    con.Close()
                    If Not con Is Nothing AndAlso con.State = ConnectionState.Open Then
                        con.Close()
                    End If

                    intRow = 38 * (Int(intButton / 6) + 1)
                    H = H - (intRow + 8)

                    FlpTeil = New FlowLayoutPanel()
                    flpNestSw.Controls.Add(FlpTeil)
                    FlpTeil.Name = "FlpTeil"
                    FlpTeil.Width = L
                    FlpTeil.Height = intRow
                    FlpTeil.BackColor = c0
                    FlpTeil.AutoScroll = True
                    FlpTeil.Controls.Clear()
                    FlpTeil.BorderStyle = BorderStyle.FixedSingle
                    For intButton = 0 To ButtonName.GetUpperBound(0)
                        AddNeuMakroKetteFlow(FlpTeil, ButtonName(intButton), ButtonText(intButton), L / 6 - 8, 30, c2)
                    Next

                Case "TsmSldAsm"
                    ' A single panel holds every chain with SldAsm 'Yes', whatever its other flags
                    ' are.
                    strSql = "Select * FROM tblMakroKette WHERE SldAsm = 'Yes' ORDER By " & strSort & " ASC;"
                    con.Open()
                    cmd = con.CreateCommand()
                    cmd.CommandText = strSql
                    intButton = 0
                    ReDim ButtonName(-1), ButtonText(-1)
                    dr = cmd.ExecuteReader()
                    While dr.Read()
                        ReDim Preserve ButtonName(intButton)
                        ReDim Preserve ButtonText(intButton)
                        ButtonName(intButton) = dr("MakroKetteName")
                        ButtonText(intButton) = dr("MakroKetteText")
                        intButton = intButton + 1
                    End While
                    intButton = intButton - 1
                    dr.Close()
                    con.Close()
                    If Not con Is Nothing AndAlso con.State = ConnectionState.Open Then
                        con.Close()
                    End If

                    intRow = 38 * (Int(intButton / 6) + 1)
                    H = H - (intRow + 8)

                    FlpBg = New FlowLayoutPanel()
                    flpNestSw.Controls.Add(FlpBg)
                    FlpBg.Name = "FlpBg"
                    FlpBg.Width = L
                    FlpBg.Height = intRow
                    FlpBg.BackColor = c0
                    FlpBg.AutoScroll = True
                    FlpBg.Controls.Clear()
                    FlpBg.BorderStyle = BorderStyle.FixedSingle

                    For intButton = 0 To ButtonName.GetUpperBound(0)
                        AddNeuMakroKetteFlow(FlpBg, ButtonName(intButton), ButtonText(intButton), L / 6 - 8, 30, c3)
                    Next

                Case "TsmSldDrw"
                    ' A single panel holds every chain with SldDrw 'Yes', whatever its other flags
                    ' are.
                    strSql = "Select * FROM tblMakroKette WHERE SldDrw = 'Yes' ORDER By " & strSort & " ASC;"
                    con.Open()
                    cmd = con.CreateCommand()
                    cmd.CommandText = strSql
                    intButton = 0
                    ReDim ButtonName(-1), ButtonText(-1)
                    dr = cmd.ExecuteReader()
                    While dr.Read()
                        ReDim Preserve ButtonName(intButton)
                        ReDim Preserve ButtonText(intButton)
                        ButtonName(intButton) = dr("MakroKetteName")
                        ButtonText(intButton) = dr("MakroKetteText")
                        intButton = intButton + 1
                    End While
                    intButton = intButton - 1
                    dr.Close()
                    con.Close()
                    If Not con Is Nothing AndAlso con.State = ConnectionState.Open Then
                        con.Close()
                    End If

                    intRow = 38 * (Int(intButton / 6) + 1)
                    H = H - (intRow + 8)

                    FlpZei = New FlowLayoutPanel()
                    flpNestSw.Controls.Add(FlpZei)
                    FlpZei.Name = "FlpZei"
                    FlpZei.Width = L
                    FlpZei.Height = intRow
                    FlpZei.BackColor = c0
                    FlpZei.AutoScroll = True
                    FlpZei.Controls.Clear()
                    FlpZei.BorderStyle = BorderStyle.FixedSingle

                    For intButton = 0 To ButtonName.GetUpperBound(0)
                        ' Here the drawing panel uses c3, which is white like the other
                        ' single-type colors.
                        AddNeuMakroKetteFlow(FlpZei, ButtonName(intButton), ButtonText(intButton), L / 6 - 8, 30, c3)
                    Next

            End Select

            '----------------------------------------------------------------------------------------------------------------------------
            Dim lstSw As New ListBox
            ' The list box is added after all panels, so the flow layout places it below them.
            flpNestSw.Controls.Add(lstSw)
            lstSw.Name = "lstNestSw"
            ' Keeping it in lstNestSw gives other members of the form access to the list that was
            ' just rebuilt.
            lstNestSw = lstSw
            lstNestSw.Width = flpNestSw.Width - 16
            ' H is what is left after each panel took its height plus 8; with a 400 pixel usable
            ' height and two one-row panels it is 400 - 46 - 46 = 308.
            lstNestSw.Height = H
            lstNestSw.BackColor = Drawing.Color.LightCyan


            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ' A failure in any group stops the whole build, so panels already added stay and no
            ' list box is made. The cursor is reset and the message names the method.
            Me.Cursor = Cursors.Default
            con.Close()
            MessageBox.Show("MakroKetteEin: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one chain button to FlowPan. The tooltip lists the command rows whose MaccComm begins
    ''' with the chain name, one line per row in ID order. L and H are the button size in pixels,
    ''' and frbBack is its background color.
    ''' </summary>
    Private Sub AddNeuMakroKetteFlow(ByVal FlowPan As FlowLayoutPanel, ByVal Name As String, ByVal Text As String, ByVal L As Long, ByVal H As Long, ByVal frbBack As Color)

        Try

            ' The button's Name is the chain name, the same key used in the lookup below.
            Dim b As New Button
            b.Name = Name
            b.Text = Text
            b.Font = New Font("Arial", 9, FontStyle.Regular, GraphicsUnit.Point)
            b.ForeColor = Color.Black
            b.BackColor = frbBack
            b.Size = New Size(L, H)


            ' Each button opens its own connection. If opening fails, the outer Catch skips the
            ' button entirely, while a failure during the read still adds the button.
            Dim con As New SQLiteConnection(ConnString)
            con.Open()
            Dim cmd As SQLiteCommand
            cmd = con.CreateCommand()
            'der Name in MenuBez
            'wird in MaccComm als Beginn des Strings geführt
            'hier wird nach allen Commands des tBtn (MenuBez) gesucht und nach ID sortiert
            cmd.CommandText = "SELECT * FROM tblMakroKetteCommandEnum WHERE MaccComm LIKE :MaccComm ORDER By ID;"
            ' The name is bound as a parameter, so quotes in a chain name do not change the SQL.
            ' Its "÷" separator keeps chain "A1" from collecting the rows of "A10".
            cmd.Parameters.Add(New SQLiteParameter("MaccComm", Name & "÷%"))
            ' Strtip grows one entry per row read; j counts those rows and then decides which
            ' tooltip is used.
            Dim Strtip(0), StrTxt(), strCom As String
            Dim j As Integer = 0

            Try
                Dim dr As SQLiteDataReader
                dr = cmd.ExecuteReader
                While dr.Read
                    ReDim Preserve Strtip(j)
                    ' MaccComm is split at "÷"; for a value like "K1÷Schritt" element 1 is
                    ' "Schritt". Anything after a second "÷" is not shown.
                    StrTxt = Split(dr("MaccComm"), "÷")
                    ' When there is a text after the separator, it leads the line, followed by
                    ' Enum, EnumWert and EnumBool joined by "  -  ".
                    If StrTxt.GetUpperBound(0) > 0 Then
                        Strtip(j) = StrTxt(1) & "  -  " & dr("Enum") & "  -  " & dr("EnumWert") & "  -  " & dr("EnumBool")
                    Else
                        Strtip(j) = dr("Enum") & "  -  " & dr("EnumWert") & "  -  " & dr("EnumBool")
                    End If

                    j = j + 1
                End While
                dr.Close()
                con.Close()

                If Not con Is Nothing AndAlso con.State = ConnectionState.Open Then
                    con.Close()
                End If
            Catch ex As Exception
                ' A read error is reported here and does not stop the button from being built;
                ' rows gathered before the error still form the tooltip.
                con.Close()
                MessageBox.Show("MakroKetteEin: " & ex.Message)
            End Try

            ' With no rows, Strtip(0) was never filled, so the j = 0 check below replaces it with
            ' a fixed notice.
            strCom = Strtip(0)
            If j = 0 Then
                strCom = "Keine MakroKette-Command Enumeration!!!"
            Else
                ' Joins the remaining entries onto the first, one per line, so a chain with three
                ' commands gives a three-line tooltip.
                For j = 1 To Strtip.GetUpperBound(0)
                    strCom = strCom & vbNewLine & Strtip(j)
                Next
            End If

            ' ToolTip1 is shared by every button on the form, which is why MakroKetteEin clears it
            ' before a rebuild.
            ToolTip1.SetToolTip(b, strCom)
            ' Every chain button shares one context menu.
            b.ContextMenuStrip = ContextMenuMakroKette

            b.FlatStyle = FlatStyle.Flat
            b.FlatAppearance.BorderSize = 2
            b.FlatAppearance.BorderColor = Color.Blue

            ' Each button is wired to the same MouseDown handler, so that handler has to tell the
            ' chains apart through the button it is given.
            AddHandler b.MouseDown, AddressOf NeuMakroKette_Code
            ' Adding the button last means FlowPan shows it fully configured, after the buttons
            ' added before it.
            FlowPan.Controls.Add(b)

        Catch ex As Exception
            ' Errors while making the button are shown under this method's name, and the calling
            ' loop in MakroKetteEin goes on with the next chain.
            MessageBox.Show("AddNeuMakroKetteFlow: " & ex.Message)
        End Try

    End Sub

End Class
End Namespace
