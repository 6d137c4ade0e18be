' Builds the macro-chain editor of the form: a tree of chain nodes, flow-panel rows of labels,
' text boxes and list boxes, and the handlers that save edits from those controls. The factory
' methods create controls by name and wire their events according to a code string. The handlers
' later find these controls again by name with Controls.Find. They write the changed value to the
' database through TextUpdateId and then rewrite the selected tree node's "÷"-separated text so
' the tree matches the stored row. All of them share TreeViewMKPub, flpNestSw, ConnString and
' MakroKetteNamePub.
Namespace NestSw
Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Recursively builds the subtree for Key. The three arrays run in parallel: NodeNrArr holds
    ''' node keys, EbeneNodeArr holds each node's parent key and NodeTxt holds its caption. Each
    ''' call scans the whole arrays again, so n nodes cost about n squared comparisons. The parent
    ''' links must not form a cycle, or the recursion never ends.
    ''' </summary>
    Private Sub FillMakroKetteTree(Key As String, Txt As String, N As TreeNode, BgName As String,
                                   NodeNrArr As Array, EbeneNodeArr As Array, NodeTxt As Array)
        Try
            Dim NewTN As TreeNode
            ' With no parent node the new node becomes a root of TreeViewMKPub.
            If N Is Nothing Then
                NewTN = TreeViewMKPub.Nodes.Add(Key, Txt)
            Else
                NewTN = N.Nodes.Add(Key, Txt)

            End If
            ' Index 0 is never visited, so entries are expected from index 1 upward. Example: if
            ' EbeneNodeArr(3) = "7" and Key = "7", entry 3 is added under the node just created
            ' and its own children follow.
            For i = 1 To NodeNrArr.GetUpperBound(0)  ' Fügt alle Subnodes entsprechen dem Eintrag der Ebene ein
                If EbeneNodeArr(i) = Key Then
                    FillMakroKetteTree(NodeNrArr(i), NodeTxt(i), NewTN, BgName, NodeNrArr, EbeneNodeArr, NodeTxt)
                End If
            Next
        Catch ex As Exception
            MessageBox.Show("FillMakroKetteTree:  " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a fixed-size, non-autosizing Arial 10 label to FlowPan. Text is right-aligned unless
    ''' strTextAllign is exactly "MiddleCenter".
    ''' </summary>
    Private Sub AddLabelflpButt(FlowPan As FlowLayoutPanel, Name As String, Text As String,
                                L As Long, H As Long, frbBack As System.Drawing.Color, strTextAllign As String)
        Try
            Dim LblProperty As Label
            LblProperty = New Label
            LblProperty.Name = Name
            LblProperty.Text = Text
            LblProperty.Font = New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Regular,
                                                       System.Drawing.GraphicsUnit.Point)
            LblProperty.ForeColor = System.Drawing.Color.Black
            LblProperty.BackColor = frbBack
            LblProperty.Size = New System.Drawing.Size(L, H)
            LblProperty.AutoSize = False
            LblProperty.TextAlign = ContentAlignment.MiddleRight
            FlowPan.Controls.Add(LblProperty)
            If strTextAllign = "MiddleCenter" Then LblProperty.TextAlign = ContentAlignment.MiddleCenter
        Catch ex As Exception
            MessageBox.Show("AddNeuMakroKetteFlow: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds an Arial 10 text box with centred text to FlowPan. CodeAdres selects the event wiring:
    ''' "YesNoDblClick" gets both the double-click toggle and save-on-leave, "TrueFalseDblClick"
    ''' gets only the toggle, and "TxtSaveAfterChange" gets only save-on-leave. Any other value
    ''' leaves the box without handlers.
    ''' </summary>
    Private Sub AddTextBoxflpButt(FlowPan As FlowLayoutPanel, Name As String, Text As String,
                                  L As Long, H As Long, frbBack As System.Drawing.Color,
                                  bolReadOnly As Boolean, CodeAdres As String)
        Try
            Dim TxtBox As TextBox
            TxtBox = New TextBox
            TxtBox.Name = Name
            TxtBox.Text = Text
            TxtBox.Font = New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Regular,
                                                  System.Drawing.GraphicsUnit.Point)
            TxtBox.ForeColor = System.Drawing.Color.Black
            TxtBox.BackColor = frbBack
            TxtBox.Size = New System.Drawing.Size(L, H)
            TxtBox.AutoSize = True
            TxtBox.TextAlign = HorizontalAlignment.Center
            TxtBox.ReadOnly = bolReadOnly
            ' The Leave handler saves through TxtSaveAfterChange, which acts only on the names it
            ' recognises, so the Name given here decides what gets stored.
            If CodeAdres = "YesNoDblClick" Then
                AddHandler TxtBox.DoubleClick, AddressOf YesNoDblClick
            End If
            If CodeAdres = "YesNoDblClick" Then AddHandler TxtBox.Leave, AddressOf TxtSaveAfterChange

            If CodeAdres = "TrueFalseDblClick" Then
                AddHandler TxtBox.DoubleClick, AddressOf TrueFalseDblClick
            End If
            If CodeAdres = "TxtSaveAfterChange" Then
                AddHandler TxtBox.Leave, AddressOf TxtSaveAfterChange
            End If

            FlowPan.Controls.Add(TxtBox)

        Catch ex As Exception
            MessageBox.Show("AddTextBoxflpButt: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a list box filled with arrArToIns and returns it so the caller can keep working with
    ''' it. On an exception it shows a message and returns Nothing, so callers must allow for that.
    ''' </summary>
    Private Function AddLstBoxflpButt(FlowPan As FlowLayoutPanel, Name As String, Text As String,
                                      L As Long, H As Long, frbBack As System.Drawing.Color,
                                      bolReadOnly As Boolean, CodeAdres As String,
                                      arrArToIns As Array) As ListBox
        AddLstBoxflpButt = Nothing
        Try
            Dim LstBox As ListBox
            LstBox = New ListBox
            LstBox.Name = Name
            LstBox.Text = Text
            LstBox.Font = New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Regular,
                                                  System.Drawing.GraphicsUnit.Point)
            LstBox.ForeColor = System.Drawing.Color.Black
            LstBox.BackColor = frbBack
            LstBox.Size = New System.Drawing.Size(L, H)
            LstBox.AutoSize = False
            LstBox.Enabled = bolReadOnly
            ' "LstBoxDblClick" routes double-clicks to LstBoxDblClick, which branches on the Name;
            ' "SettingSave" routes them to SettSaveListBox.
            If CodeAdres = "LstBoxDblClick" Then
                AddHandler LstBox.DoubleClick, AddressOf LstBoxDblClick
            End If
            If CodeAdres = "SettingSave" Then
                AddHandler LstBox.DoubleClick, AddressOf SettSaveListBox
            End If
            FlowPan.Controls.Add(LstBox)
            ' Items are added after the box is placed on the panel. A null arrArToIns throws here
            ' and the function returns Nothing.
            LstBox.Items.AddRange(arrArToIns)

            Return LstBox

        Catch ex As Exception
            MessageBox.Show("AddLstBoxflpButt: " + ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Sender is used late-bound through .Name and .Text, so any control with those members works.
    ''' Text is the selected item's text.
    ''' </summary>
    Private Sub LstBoxDblClick(Sender As Object, e As EventArgs)
        Me.Cursor = Cursors.WaitCursor
        Try

            Dim LstName As String = Sender.Name
            Dim LstText As String = Sender.Text

            Select Case LstName
                ' For a chosen command, the default enum arrays are fetched for it and the command
                ' is inserted into the current chain MakroKetteNamePub.
                Case "LstBefehls"
                    Dim Enum1Arr As Array = Nothing
                    Dim Enum2Arr As Array = Nothing
                    Dim Enum3Arr As Array = Nothing
                    ArrEnumWertDefault(LstText, 0, Enum1Arr, Enum2Arr, Enum3Arr)
                    BefehlInsert(MakroKetteNamePub, LstText, Enum1Arr, Enum2Arr, Enum3Arr)
                ' Writes the chosen list entry as the new value of the enum row whose ID is shown
                ' in the "ID" text box of FlpMakroKette. Any Find that returns nothing makes the
                ' (0) index throw, which the Catch reports.
                Case "LstEnumWert"
                    Dim mytxtIDArr() As Control
                    Dim myIDTxtBox As TextBox
                    Dim strID As String
                    Dim strIDArr() As String
                    Dim strNodeID As String
                    mytxtIDArr = flpNestSw.Controls.Find("MaccCommId", True)
                    myIDTxtBox = DirectCast(mytxtIDArr(0), TextBox)
                    strID = myIDTxtBox.Text
                    strIDArr = Split(strID, "÷")
                    strNodeID = strIDArr(1)
                    ' The selected node text must have at least six "÷"-separated fields, because
                    ' indices 0 to 5 are copied back below.
                    Dim TreeString() As String = Split(TreeViewMKPub.SelectedNode.Text, "÷")

                    '-------Aktualisiert Textbox---------
                    Dim myFlpMKArr() As Control
                    Dim myFlpMKPan As FlowLayoutPanel
                    myFlpMKArr = flpNestSw.Controls.Find("FlpMakroKette", True)
                    myFlpMKPan = DirectCast(myFlpMKArr(0), FlowLayoutPanel)

                    Dim myIDTxtArr() As Control
                    Dim myIDTxt As TextBox
                    myIDTxtArr = myFlpMKPan.Controls.Find("ID", True)
                    myIDTxt = DirectCast(myIDTxtArr(0), TextBox)

                    ' Implicit conversion from the box text; non-numeric text throws and ends in
                    ' the Catch.
                    Dim ID As Long = myIDTxt.Text
                    Dim strEnumWert() As String = Split(LstText, "÷")
                    ' Only the part before the first "÷" of the list entry is stored, trimmed.
                    ' Example: "Ja ÷ Beschreibung" gives "Ja".
                    Dim NewEnumWert As String = Trim(strEnumWert(0))
                    Dim EnumWertChar6 As String = Strings.Right(NewEnumWert, 6)
                    If InStr(NewEnumWert, "÷") <> 0 Then
                        MessageBox.Show("Zeichnen '÷' ist nicht zulässig!")
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    TextUpdateId(ConnString, "tblMakroKetteCommandEnum", ID, "EnumWert", NewEnumWert)

                    ' Fields 0 to 5 are kept, field 6 becomes the new value and " +" is appended
                    ' as the last field. Example: "a÷12÷b÷c÷d÷Prefix÷old÷ +" becomes
                    ' "a÷12÷b÷c÷d÷Prefix÷Ja÷ +".
                    TreeViewMKPub.SelectedNode.Text = TreeString(0) & "÷" & TreeString(1) & "÷" & TreeString(2) & "÷" & TreeString(3) & "÷" & TreeString(4) & "÷" & TreeString(5) & "÷" &
                                                      NewEnumWert & "÷" & " +"
                Case "LstEnumBool"


                Case Else
            End Select

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show("LstBoxDblClick:    " + ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Leave handler that stores a text box value according to the box's Name. Without a tree there
    ''' is no selected node to update, so it returns at once.
    ''' </summary>
    Private Sub TxtSaveAfterChange(Sender As Object, e As EventArgs)
        Me.Cursor = Cursors.WaitCursor
        Try
            If IsNothing(TreeViewMKPub) Then
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            Dim TxtBoxName As String = Sender.Name
            Dim TxtBoxText As String = Sender.Text

            Select Case TxtBoxName

                ' The four chain-level fields go to tblMakroKette, using the column named like the
                ' box.
                Case "MakroKetteText", "SldPrt", "SldAsm", "SldDrw"   '   tblMakroKette
                    Dim myFlpMKArr() As Control
                    Dim myFlpMKPan As FlowLayoutPanel
                    myFlpMKArr = flpNestSw.Controls.Find("FlpMakroKette", True)
                    myFlpMKPan = DirectCast(myFlpMKArr(0), FlowLayoutPanel)
                    Dim myIDTxtArr() As Control
                    Dim myIDTxt As TextBox
                    myIDTxtArr = myFlpMKPan.Controls.Find("ID", True)
                    myIDTxt = DirectCast(myIDTxtArr(0), TextBox)
                    Dim ID As Long = myIDTxt.Text
                    TextUpdateId(ConnString, "tblMakroKette", ID, TxtBoxName, TxtBoxText)

                    ' The node caption is rebuilt from all four boxes rather than only the edited
                    ' one. Fields 0, 1 and 6 are kept, and fields 2 to 5 become text, part,
                    ' assembly and drawing in that order.
                    Dim NodeTextArr() As String = Split(TreeViewMKPub.SelectedNode.Text, "÷")
                    myIDTxtArr = myFlpMKPan.Controls.Find("MakroKetteText", True)
                    myIDTxt = DirectCast(myIDTxtArr(0), TextBox)
                    Dim TxtTree As String = myIDTxt.Text
                    myIDTxtArr = myFlpMKPan.Controls.Find("SldPrt", True)
                    myIDTxt = DirectCast(myIDTxtArr(0), TextBox)
                    Dim SldPrtTree As String = myIDTxt.Text
                    myIDTxtArr = myFlpMKPan.Controls.Find("SldAsm", True)
                    myIDTxt = DirectCast(myIDTxtArr(0), TextBox)
                    Dim SldAsmTree As String = myIDTxt.Text
                    myIDTxtArr = myFlpMKPan.Controls.Find("SldDrw", True)
                    myIDTxt = DirectCast(myIDTxtArr(0), TextBox)
                    Dim SldDrwTree As String = myIDTxt.Text
                    TreeViewMKPub.SelectedNode.Text = NodeTextArr(0) & "÷" & NodeTextArr(1) & "÷" &
                                                      TxtTree & "÷" & SldPrtTree & "÷" & SldAsmTree & "÷" & SldDrwTree _
                                                      & "÷" & NodeTextArr(6)

                Case "Sort"
                    Dim myFlpMKArr() As Control
                    Dim myFlpMKPan As FlowLayoutPanel
                    myFlpMKArr = flpNestSw.Controls.Find("FlpMakroKette", True)
                    myFlpMKPan = DirectCast(myFlpMKArr(0), FlowLayoutPanel)
                    Dim myIDTxtArr() As Control
                    Dim myIDTxt As TextBox
                    myIDTxtArr = myFlpMKPan.Controls.Find("ID", True)
                    myIDTxt = DirectCast(myIDTxtArr(0), TextBox)
                    Dim ID As Long = myIDTxt.Text
                    ' The sort value goes to tblMakroKetteCommand. The whole tree is then
                    ' reloaded, because a changed sort value can move nodes, which editing one
                    ' caption cannot show.
                    TextUpdateId(ConnString, "tblMakroKetteCommand", ID, TxtBoxName, TxtBoxText)

                    MakroKetteTreeView("MakroKetteName", MakroKetteNamePub)

                Case "txtEingabe"
                    ' InStr returns 0 when nothing is found, otherwise a position of at least 1.
                    ' The bitwise Or of the two results is therefore non-zero exactly when either
                    ' "÷" or "0~0" occurs. Example: 0 Or 4 = 4 gives True.
                    If CBool(InStr(TxtBoxText, "÷") Or InStr(TxtBoxText, "0~0")) Then
                        MessageBox.Show("Zeichnen '÷' und '0~0' sind nicht zulässig!")
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If

                    ' Here the row ID comes from field 1 of the node caption, not from the panel,
                    ' and field 5 names the parameter being edited.
                    Dim NodeTextArr() As String = Split(TreeViewMKPub.SelectedNode.Text, "÷")
                    Dim TnID As Long = CLng(NodeTextArr(1))
                    Dim FeldName As String = NodeTextArr(5)
                    ' Each listed parameter name stores the text as EnumWert and rewrites field 6
                    ' the same way as in LstBoxDblClick. Names not listed are neither saved nor
                    ' shown.
                    Select Case FeldName

                        Case "Eigenschaften Name", "Konfigurationen", "Text1", "Text2", "Text3", "Text4", "Anzeigestatus 1", "Anzeigestatus 2", "Anzeigestatus 3"
                            TextUpdateId(ConnString, "tblMakroKetteCommandEnum", TnID, "EnumWert", TxtBoxText)
                            TreeViewMKPub.SelectedNode.Text = NodeTextArr(0) & "÷" & NodeTextArr(1) & "÷" &
                                                              NodeTextArr(2) & "÷" & NodeTextArr(3) & "÷" &
                                                              NodeTextArr(4) & "÷" & NodeTextArr(5) & "÷" &
                                                              TxtBoxText & "÷" & " +"
                        Case "Anpassung A0", "Anpassung A1", "Anpassung A2", "Anpassung A3", "Anpassung A4", "Nur Text", "Prefix", "Suffix"
                            TextUpdateId(ConnString, "tblMakroKetteCommandEnum", TnID, "EnumWert", TxtBoxText)
                            TreeViewMKPub.SelectedNode.Text = NodeTextArr(0) & "÷" & NodeTextArr(1) & "÷" & NodeTextArr(2) & "÷" & NodeTextArr(3) & "÷" & NodeTextArr(4) & "÷" & NodeTextArr(5) & "÷" &
                                                              TxtBoxText & "÷" & " +"
                        Case "Text unten", "Text oben"
                            TextUpdateId(ConnString, "tblMakroKetteCommandEnum", TnID, "EnumWert", TxtBoxText)
                            TreeViewMKPub.SelectedNode.Text = NodeTextArr(0) & "÷" & NodeTextArr(1) & "÷" & NodeTextArr(2) & "÷" & NodeTextArr(3) & "÷" & NodeTextArr(4) & "÷" & NodeTextArr(5) & "÷" &
                                                              TxtBoxText & "÷" & " +"
                        Case "Welle", "Bohrung", "Pos-X", "Pos-Y", "TableTemplate", "AnchorX", "AnchorY", "Blatt Vorlage", "Min Wert", "Max Wert", "Blattname"
                            TextUpdateId(ConnString, "tblMakroKetteCommandEnum", TnID, "EnumWert", TxtBoxText)
                            TreeViewMKPub.SelectedNode.Text = NodeTextArr(0) & "÷" & NodeTextArr(1) & "÷" & NodeTextArr(2) & "÷" & NodeTextArr(3) & "÷" & NodeTextArr(4) & "÷" & NodeTextArr(5) & "÷" &
                                                              TxtBoxText & "÷" & " +"
                        Case Else
                    End Select

            End Select
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show("TxtSaveAfterChange:    " + ex.Message)
        End Try

    End Sub


End Class
End Namespace
