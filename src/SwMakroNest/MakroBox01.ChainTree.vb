' Builds and edits a macro-chain editor inside flpNestSw, with a tree on the left two fifths and a
' white scrolling flow panel on the right. Chains, their commands and each command's enum settings
' are read from three tables as parallel column arrays. They are flattened into dotted keys and
' "÷"-joined node texts, and FillMakroKetteTree nests them recursively. Helper methods add labels,
' text boxes and list boxes to a flow panel, choosing handlers by a string code. The list-box
' double-click handler relies on TreeViewMKPub and on controls found by name ("FlpMakroKette",
' "ID", "MaccCommId"), so MakroKetteTreeView must have run first.
Imports System.Data.SqlClient
Imports SwMakroNest.mdlDatBank
Imports SwMakroNest.mdlSQLite
Imports Devart.Data.SQLite
Imports SolidWorks.Interop.sldworks
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D

Namespace SwMakroNest
Partial Public Class MakroBox01
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Rebuilds the whole editor for the chains whose strFieldName column equals strFieldWert,
  ''' discarding any controls already in flpNestSw.
  ''' </summary>
  Private Sub MakroKetteTreeView(ByVal strFieldName As String, ByVal strFieldWert As String)
    flpNestSw.Controls.Clear()

    Dim TV As New TreeView
    flpNestSw.Controls.Add(TV)
    TV.Name = "TreeMakroKette"
    ' Layout example for a 1000-pixel-wide panel: the tree is 1000/5*2-4 = 396 wide, and the flow
    ' panel starts at 408 and is 584 wide.
    TV.Width = flpNestSw.Width / 5 * 2 - 4
    TV.Height = flpNestSw.Height - 12
    TV.Font = New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point)
    TV.ContextMenuStrip = ContextMenuStripTree
    AddHandler TV.AfterSelect, AddressOf TreeViewMakroKette_AfterSelect
    AddHandler TV.MouseDown, AddressOf TreeViewMouseDown

    ' The shared reference is how FillMakroKetteTree and LstBoxDblClick reach this tree.
    TreeViewMKPub = TV

    Dim flp As New FlowLayoutPanel
    flpNestSw.Controls.Add(flp)
    ' LstBoxDblClick finds this panel by this exact name.
    flp.Name = "FlpMakroKette"
    flp.Left = flpNestSw.Width / 5 * 2 + 8
    flp.Top = 4
    flp.Width = flpNestSw.Width / 5 * 3 - 16
    flp.Height = flpNestSw.Height - 12
    flp.BackColor = Color.White
    flp.AutoScroll = True

    Try
      Me.Cursor = Cursors.WaitCursor
      lstNestSw.Items.Clear()
      Dim MakroKetteName As String = ""
      Dim MaccComm As String = ""

      Dim ID As Array
      Dim MakroKetteNameArr As Array
      Dim MakroKetteTextArr As Array
      Dim SldPrt As Array
      Dim SldAsm As Array
      Dim SldDrw As Array
      Dim NutzungArr As Array

      ' These seven reads use the same filter and final argument, and the loop indexes all of them
      ' with the same i, so they must come back equal in length and in the same row order.
      ID = ArrayFillAlles(ConnString, "tblMakroKette", "ID", strFieldName, strFieldWert, "-x-", "-x-", "ID")
      MakroKetteNameArr = ArrayFillAlles(ConnString, "tblMakroKette", "MakroKetteName", strFieldName, strFieldWert, "-x-", "-x-", "ID")
      MakroKetteTextArr = ArrayFillAlles(ConnString, "tblMakroKette", "MakroKetteText", strFieldName, strFieldWert, "-x-", "-x-", "ID")
      SldPrt = ArrayFillAlles(ConnString, "tblMakroKette", "SldPrt", strFieldName, strFieldWert, "-x-", "-x-", "ID")
      SldAsm = ArrayFillAlles(ConnString, "tblMakroKette", "SldAsm", strFieldName, strFieldWert, "-x-", "-x-", "ID")
      SldDrw = ArrayFillAlles(ConnString, "tblMakroKette", "SldDrw", strFieldName, strFieldWert, "-x-", "-x-", "ID")
      NutzungArr = ArrayFillAlles(ConnString, "tblMakroKette", "Nutzung", strFieldName, strFieldWert, "-x-", "-x-", "ID")

      Dim strNr() As String
      ReDim strNr(0)
      For i As Integer = 0 To ID.GetUpperBound(0)
        Dim j As Integer = 0


        MakroKetteName = MakroKetteNameArr(i)
        Dim strArr() As String
        ReDim strArr(0)
        Dim arr1() As String
        ReDim arr1(0)
        arr1(0) = i

        Dim ID1 As Array
        Dim MakroKetteName1 As Array
        Dim CommandName1 As Array
        Dim MacCom1 As Array
        Dim Sort1 As Array
        ' Commands are matched to the chain by its name, not by its ID.
        ID1 = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "ID", "MakroKetteName", MakroKetteName, "-x-", "-x-", "Sort")
        MakroKetteName1 = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "MakroKetteName", "MakroKetteName", MakroKetteName, "-x-", "-x-", "Sort")
        CommandName1 = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "CommandName", "MakroKetteName", MakroKetteName, "-x-", "-x-", "Sort")
        MacCom1 = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "MacCom", "MakroKetteName", MakroKetteName, "-x-", "-x-", "Sort")
        Sort1 = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "Sort", "MakroKetteName", MakroKetteName, "-x-", "-x-", "Sort")
        ' Root node text is ID÷Name÷Text÷SldPrt÷SldAsm÷SldDrw÷Nutzung.
        Dim strWert As String = ID(i) & "÷" & MakroKetteNameArr(i) & "÷" & MakroKetteTextArr(i) & "÷" & SldPrt(i) & "÷" & SldAsm(i) & "÷" & SldDrw(i) & "÷" & NutzungArr(i)
        strArr(0) = strWert

        For p As Integer = 0 To ID1.GetUpperBound(0)
          j = j + 1
          MaccComm = MacCom1(p)

          Dim ID2 As Array
          Dim MaccComm2 As Array
          Dim Enum2 As Array
          Dim EnumWert2 As Array
          Dim EnumBool2 As Array
          ' Enum rows for one command are matched on its MacCom value.
          ID2 = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "ID", "MaccComm", MaccComm, "-x-", "-x-", "ID")
          MaccComm2 = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "MaccComm", "MaccComm", MaccComm, "-x-", "-x-", "ID")
          Enum2 = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "Enum", "MaccComm", MaccComm, "-x-", "-x-", "ID")
          EnumWert2 = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumWert", "MaccComm", MaccComm, "-x-", "-x-", "ID")
          EnumBool2 = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumBool", "MaccComm", MaccComm, "-x-", "-x-", "ID")

          ReDim Preserve arr1(j)
          ' Node keys grow by one dotted segment per level: "i" for the chain, "i.p" for a command
          ' and "i.p.m" for an enum row. arr1 and strArr stay index-aligned through j.
          arr1(j) = i & "." & p

          ReDim Preserve strArr(j)
          strArr(j) = p & "÷" _
                    & ID1(p) & "÷" _
                    & MakroKetteName1(p) & "÷" _
                    & CommandName1(p) & "÷" _
                    & MacCom1(p) & "÷" _
                    & Sort1(p)
          For m As Integer = 0 To ID2.GetUpperBound(0)
            j = j + 1
            ReDim Preserve arr1(j)
            arr1(j) = i & "." & p & "." & m

            ReDim Preserve strArr(j)
            ' Enum node text is p.m÷ID÷MaccComm÷Enum÷EnumWert÷EnumBool, which gives the six fields
            ' LstBoxDblClick later rebuilds.
            strArr(j) = p & "." & m & "÷" _
                      & ID2(m) & "÷" _
                      & MaccComm2(m) & "÷" _
                      & Enum2(m) & "÷" _
                      & EnumWert2(m) & "÷" _
                      & EnumBool2(m)
          Next m
        Next p
        ' strNr holds each key's parent key, obtained by dropping the last segment.
        ReDim Preserve strNr(arr1.GetUpperBound(0))
        Dim arr3() As String
        For k As Integer = 0 To arr1.GetUpperBound(0)
          arr3 = Split(arr1(k), ".")
          strNr(k) = arr3(0)
          ' Example: "0" and "0.2" both yield "0" because the loop body does not run, while
          ' "0.2.1" yields "0.2".
          For l As Integer = 1 To arr3.GetUpperBound(0) - 1
            strNr(k) = strNr(k) & "." & arr3(l)
          Next l
        Next k

        If i >= 0 Then
          ' Starts the recursion at the chain's root. The integer i becomes the root's key "i".
          FillMakroKetteTree(i, strWert, Nothing, MakroKetteNameArr(i), arr1, strNr, strArr)
        End If
      Next i
      lstNestSw.Items.Add("  ")
      lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
      ' Expands only TopNode, the first visible node, and everything beneath it.
      TreeViewMKPub.TopNode.ExpandAll()
    Catch ex As Exception
      MessageBox.Show("MakroKetteTreeView:  " & ex.Message)
    End Try

    Me.Cursor = Cursors.Default

  End Sub

  Private Sub FillMakroKetteTree(ByVal Key As String, ByVal Txt As String, ByVal N As TreeNode, ByVal BgName As String _
                 , ByVal NodeNrArr As Array, ByVal EbeneNodeArr As Array, ByVal NodeTxt As Array)
    Try
      Dim CN As TreeNode
      If N Is Nothing Then
        ' Key serves as both the TreeNode key and the value that children's parent entries are
        ' compared with.
        CN = TreeViewMKPub.Nodes.Add(Key, Txt)
      Else
        CN = N.Nodes.Add(Key, Txt)
      End If
      ' Index 0 is the root, whose parent entry equals its own key. Starting at 1 keeps the root
      ' from adding itself again without end. Example: keys {"0","0.0","0.0.0","0.1"} with parents
      ' {"0","0","0.0","0"} give root 0 the children 0.0 and 0.1, and give 0.0 the child 0.0.0.
      For i As Integer = 1 To NodeNrArr.GetUpperBound(0)
        If EbeneNodeArr(i) = Key Then
          FillMakroKetteTree(NodeNrArr(i), NodeTxt(i), CN, BgName, NodeNrArr, EbeneNodeArr, NodeTxt)
        End If
      Next
    Catch ex As Exception
      MessageBox.Show("FillMakroKetteTree:  " & ex.Message)
    End Try
  End Sub

  Private Sub AddLabelflpButt(ByVal FlowPan As System.Windows.Forms.FlowLayoutPanel, ByVal Name As String _
                         , ByVal Text As String, ByVal L As Long, ByVal H As Long, ByVal frbBack As Color _
                         , ByVal strTextAlign As String)
    Dim mnu As Label
    Try
      mnu = New Label
      mnu.Name = Name
      mnu.Text = Text
      mnu.Font = New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point)
      mnu.ForeColor = Color.Black
      mnu.BackColor = frbBack
      ' CInt throws when L or H is outside the Integer range, and the Catch then reports it.
      mnu.Size = New System.Drawing.Size(CInt(L), CInt(H))
      mnu.AutoSize = False
      ' Text is right-aligned unless strTextAlign is exactly "MiddleCenter".
      mnu.TextAlign = ContentAlignment.MiddleRight
      FlowPan.Controls.Add(mnu)
      If strTextAlign = "MiddleCenter" Then
        mnu.TextAlign = ContentAlignment.MiddleCenter
      End If
    Catch ex As Exception
      MessageBox.Show("AddNeuMakroKetteFlow: " & ex.Message)
    End Try
  End Sub

  Private Sub AddTextBoxflpButt(ByVal FlowPan As System.Windows.Forms.FlowLayoutPanel, ByVal Name As String _
                         , ByVal Text As String, ByVal L As Long, ByVal H As Long, ByVal frbBack As Color _
                         , ByVal bolReadOnly As Boolean, ByVal CodeAdres As String)
    Dim mnu As TextBox
    Try
      mnu = New TextBox
      mnu.Name = Name
      mnu.Text = Text
      mnu.Font = New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point)
      mnu.ForeColor = Color.Black
      mnu.BackColor = frbBack
      mnu.Size = New System.Drawing.Size(CInt(L), CInt(H))
      mnu.AutoSize = True
      mnu.TextAlign = HorizontalAlignment.Center
      mnu.ReadOnly = bolReadOnly
      ' CodeAdres selects the handlers. "YesNoDblClick" attaches both the double-click toggle and
      ' the save on Leave, while any unknown code attaches none.
      If CodeAdres = "YesNoDblClick" Then
        AddHandler mnu.DoubleClick, AddressOf YesNoDblClick
      End If
      If CodeAdres = "YesNoDblClick" Then
        AddHandler mnu.Leave, AddressOf TxtSaveAfterChange
      End If
      If CodeAdres = "TrueFalseDblClick" Then
        AddHandler mnu.DoubleClick, AddressOf TrueFalseDblClick
      End If
      If CodeAdres = "TxtSaveAfterChange" Then
        AddHandler mnu.Leave, AddressOf TxtSaveAfterChange
      End If
      FlowPan.Controls.Add(mnu)
    Catch ex As Exception
      MessageBox.Show("AddTextBoxflpButt: " & ex.Message)
    End Try
  End Sub

  Private Function AddLstBoxflpButt(ByVal FlowPan As System.Windows.Forms.FlowLayoutPanel, ByVal Name As String _
                         , ByVal Text As String, ByVal L As Long, ByVal H As Long, ByVal frbBack As Color _
                         , ByVal bolReadOnly As Boolean, ByVal CodeAdres As String, ByVal arrArToIns As Array) As ListBox
    Dim mnu As ListBox = Nothing
    Try
      mnu = New ListBox
      mnu.Name = Name
      mnu.Text = Text
      mnu.Font = New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point)
      mnu.ForeColor = Color.Black
      mnu.BackColor = frbBack
      mnu.Size = New System.Drawing.Size(CInt(L), CInt(H))
      mnu.AutoSize = False
      ' Enabled takes bolReadOnly directly, so passing True leaves the list usable.
      mnu.Enabled = bolReadOnly
      If CodeAdres = "LstBoxDblClick" Then
        AddHandler mnu.DoubleClick, AddressOf LstBoxDblClick
      End If
      If CodeAdres = "SettingSave" Then
        AddHandler mnu.DoubleClick, AddressOf SettSaveListBox
      End If
      FlowPan.Controls.Add(mnu)

      ' Items are added only after the box has been placed in the panel.
      mnu.Items.AddRange(arrArToIns)

      ' The result is assigned last, so if any earlier step throws, the function returns Nothing
      ' after showing the message.
      AddLstBoxflpButt = mnu
    Catch ex As Exception
      MessageBox.Show("AddLstBoxflpButt: " & ex.Message)
    End Try
  End Function

  Private Sub LstBoxDblClick(ByVal Sender As Object, ByVal e As System.EventArgs)
    Me.Cursor = Cursors.WaitCursor
    Try
      ' Name and Text are read late-bound from the sender. Text is the selected item's text.
      Dim strNameBox As String = Sender.Name
      Dim strSelectBox As String = Sender.Text
      Select Case strNameBox
        Case "LstBefehls"
          Dim EnumArr As Array = Nothing
          Dim EnumDefaultArr As Array = Nothing
          Dim MakName As Array = Nothing
          ' The three arrays start as Nothing, are filled by the call, and are then passed with
          ' MakroKetteNamePub to BefehlInsert to add the chosen command.
          ArrEnumWertDefault(strSelectBox, 0, EnumArr, EnumDefaultArr, MakName)
          BefehlInsert(MakroKetteNamePub, strSelectBox, EnumArr, EnumDefaultArr, MakName)

        Case "LstEnumWert"
          ' Find searches nested controls. Indexing (0) throws if no control has that name, and
          ' the Catch below handles it.
          Dim strMaccComm1 As TextBox = CType(flpNestSw.Controls.Find("MaccCommId", True)(0), TextBox)
          Dim strMaccComm As String = strMaccComm1.Text
          Dim MaccCom() As String = Split(strMaccComm, "÷")
          Dim MaccCommOnly As String = MaccCom(1)

          Dim NodePart() As String = Split(TreeViewMKPub.SelectedNode.Text, "÷")

          Dim FlpMak As FlowLayoutPanel
          FlpMak = CType(flpNestSw.Controls.Find("FlpMakroKette", True)(0), FlowLayoutPanel)
          Dim txtID As TextBox = CType(FlpMak.Controls.Find("ID", True)(0), TextBox)
          ' Assigning the text to a Long fails when the ID box does not hold a number, and that
          ' case also ends in the Catch.
          Dim intID As Long = txtID.Text

          ' Only the part before the first "÷" of the list entry is used as the value, with spaces
          ' trimmed.
          Dim strWertArr() As String = Split(strSelectBox, "÷")
          Dim strWert1 As String = Trim(strWertArr(0))
          Dim strWert6 As String = Strings.Right(strWert1, 6)
          If InStr(strWert1, "÷") Then
            MessageBox.Show("Zeichnen '÷' ist nicht zulässig!")
            Me.Cursor = Cursors.Default
            Exit Sub
          End If

          ' Writes the value to the EnumWert column of the enum row with this ID.
          TextUpdateId(ConnString, "tblMakroKetteCommandEnum", intID, "EnumWert", strWert1)
          ' The node keeps its first six "÷" fields and gets the new value plus a trailing " +"
          ' appended. A node text with fewer than six fields throws here.
          TreeViewMKPub.SelectedNode.Text = NodePart(0) & "÷" &
                  NodePart(1) & "÷" &
                  NodePart(2) & "÷" &
                  NodePart(3) & "÷" &
                  NodePart(4) & "÷" &
                  NodePart(5) & "÷" &
                  strWert1 & "÷ +"

        Case "LstEnumBool"


        Case Else

      End Select
      ' The cursor is reset on each path: here, before the early Exit Sub, and in the Catch.
      Me.Cursor = Cursors.Default
    Catch ex As Exception
      Me.Cursor = Cursors.Default
      MessageBox.Show("LstBoxDblClick:    " & ex.Message)
    End Try
  End Sub

End Class
End Namespace
