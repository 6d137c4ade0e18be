' Builds the macro-chain view: it clears flpNestSw, loads chains from the SQLite table
' tblMakroKette and shows them as rows of buttons grouped by their part/assembly/drawing flags,
' then fills the remaining height with a list box. MakroKetteEin picks which flag groups to show
' from the menu item name it is given. For each group it runs one query, collects names and texts
' into shared arrays, sizes a panel from the row count and calls AddNeuMakroKetteFlow once per
' chain. AddNeuMakroKetteFlow makes the button, runs its own query on tblMakroKetteCommandEnum to
' build the tooltip listing that chain's commands, and wires up the shared context menu and
' MouseDown handler. Option Strict Off permits the late-bound string concatenation of reader
' values and the implicit Double-to-Long conversions used for sizes.
Option Strict Off
Option Explicit On

Imports System.Data.SQLite
Imports System.Data

Namespace NestSw
Partial Public Class FormNest01
	Inherits System.Windows.Forms.Form

	'MakroKette function
	Private Sub MakroKetteEin(ByVal strAcsName As Object)

		' The wait cursor is reset both at the end of the Try block and in the Catch block, so
		' either path returns the normal cursor.
		Me.Cursor = Cursors.WaitCursor

		Dim command As SQLiteCommand
		Dim myConnection As New SQLiteConnection(ConnString)
		Dim strSql As String
		Dim H As Long
		Dim W As Long

		' Clearing first means each call replaces the whole view rather than appending to it. The
		' tooltips of the discarded buttons are dropped along with them.
		flpNestSw.Controls.Clear()
		ToolTip1.RemoveAll()

		'fenster höhe und breite
		W = flpNestSw.Width - 16
		' H is a height budget: each group panel subtracts its own height plus 8, and whatever is
		' left becomes the list box height at the end.
		H = flpNestSw.Height - 16

		Try

			Dim MakroKetteHeight As Long
			' Settings.MakroSort is used as a column name in ORDER BY, so it is wrapped in double
			' quotes with any embedded quote doubled, keeping it a single quoted SQL identifier.
			Dim MakroKetteSort As String = """" & Replace(Settings.MakroSort, """", """""") & """"

			Dim i As Integer = 0
			' The same two arrays are refilled by every query. On the first row, ReDim Preserve to
			' index 0 cuts the array back to one slot, then it grows by one per row.
			Dim MacName(0), MacText(0) As String
			Dim MakroMac(0), MakroText(0), MakroBipFile(0), MakroPath(0) As String

			' Every group panel is SkyBlue. Buttons of chains bound to a single document type are
			' white, while those of chains flagged for more than one type are LightGray.
			Dim farbeBgTlAsm As Color = Color.SkyBlue
			Dim farbeBgTl As Color = Color.White
			Dim farbeBgAsm As Color = Color.White
			Dim farbeBgDrw As Color = Color.White
			Dim farbeBgTlTl As Color = Color.LightGray

			Dim FlpTeil As FlowLayoutPanel
			Dim FlpTeilBg As FlowLayoutPanel
			Dim FlpBg As FlowLayoutPanel
			Dim FlpBgZei As FlowLayoutPanel
			Dim FlpZei As FlowLayoutPanel
			Dim FlpZeiTeil As FlowLayoutPanel


			' "TsmMakro" builds seven panels, one for each Yes combination of SldPrt, SldAsm and
			' SldDrw. The other three cases build one panel for a single flag. Any other value
			' builds no panel, only the list box.
			Select Case strAcsName
				Case "TsmMakro"
					'Anzahl der MakroKette ermitteln
					strSql = "Select * FROM tblMakroKette WHERE SldPrt = 'Yes' AND SldAsm = 'No' AND SldDrw = 'No' ORDER By " & MakroKetteSort & " ASC;"
					' The flags are stored as the text 'Yes'/'No'. This first query takes the
					' chains that are valid for parts only. The one connection object is opened
					' and closed again around each of the queries.
					myConnection.Open()
					command = myConnection.CreateCommand
					command.CommandText = strSql
					Dim reader1 As SQLiteDataReader = command.ExecuteReader()
					While reader1.Read()

						ReDim Preserve MacName(i)
						ReDim Preserve MacText(i)

						MacName(i) = CType(reader1.Item("MakroKetteName"), String)
						MacText(i) = CType(reader1.Item("MakroKetteText"), String)

						i += 1
					End While
					' After the loop, i holds the last filled index (row count minus one), which
					' is what the height formula below expects.
					i = i - 1
					reader1.Close() '
					myConnection.Close()

					If Not myConnection Is Nothing Then
						If myConnection.State = System.Data.ConnectionState.Open Then
							myConnection.Close()
						End If
					End If

					' Buttons sit six to a row at 38 pixels per row. For example, 13 rows give i =
					' 12, so Int(2) + 1 = 3 rows and a height of 114. For 6 rows, i = 5, Int(0.83)
					' + 1 = 1 row and a height of 38. For no rows, i = -1, Int(-0.17) = -1, and
					' the height is 0.
					MakroKetteHeight = (Int(i / 6) + 1) * 38
					H = H - (MakroKetteHeight + 8)

					' AutoScroll lets a panel scroll if its buttons need more room than the
					' computed height gives them.
					FlpTeil = New FlowLayoutPanel
					flpNestSw.Controls.Add(FlpTeil)
					FlpTeil.Name = "FlpTeil"
					FlpTeil.Width = W
					FlpTeil.Height = MakroKetteHeight
					FlpTeil.BackColor = farbeBgTlAsm
					FlpTeil.AutoScroll = True
					FlpTeil.Controls.Clear()
					FlpTeil.BorderStyle = BorderStyle.FixedSingle
					' W / 6 is a Double and is narrowed to the Long parameter. For example, W =
					' 784 gives 130.67 - 8 = 122.67, which is passed as 123, so six buttons with
					' their margins fit across one row.
					For i = 0 To MacName.GetUpperBound(0)
						AddNeuMakroKetteFlow(FlpTeil, MacName(i), MacText(i), ((W / 6) - 8), 30, farbeBgTl)
					Next

					' The remaining groups follow in a fixed top-to-bottom order:
					' parts+assemblies, assemblies only, assemblies+drawings, drawings only,
					' parts+drawings, and finally all three.
					strSql = "Select * FROM tblMakroKette WHERE SldPrt = 'Yes' AND SldAsm = 'Yes' AND SldDrw = 'No' ORDER By " & MakroKetteSort & " ASC;"
					myConnection.Open()
					command = myConnection.CreateCommand
					command.CommandText = strSql
					i = 0
					Dim reader2 As SQLiteDataReader = command.ExecuteReader()
					While reader2.Read()

						ReDim Preserve MacName(i)
						ReDim Preserve MacText(i)

						MacName(i) = CType(reader2.Item("MakroKetteName"), String)
						MacText(i) = CType(reader2.Item("MakroKetteText"), String)

						i += 1
					End While
					i = i - 1
					reader2.Close() '
					myConnection.Close()

					If Not myConnection Is Nothing Then
						If myConnection.State = System.Data.ConnectionState.Open Then
							myConnection.Close()
						End If
					End If

					MakroKetteHeight = (Int(i / 6) + 1) * 38
					H = H - (MakroKetteHeight + 8)

					FlpTeilBg = New FlowLayoutPanel
					flpNestSw.Controls.Add(FlpTeilBg)
					FlpTeilBg.Name = "FlpTeilBg"
					FlpTeilBg.Width = W
					FlpTeilBg.Height = MakroKetteHeight
					FlpTeilBg.BackColor = farbeBgTlAsm
					FlpTeilBg.AutoScroll = True
					FlpTeilBg.Controls.Clear()
					FlpTeilBg.BorderStyle = BorderStyle.FixedSingle
					For i = 0 To MacName.GetUpperBound(0)
						AddNeuMakroKetteFlow(FlpTeilBg, MacName(i), MacText(i), ((W / 6) - 8), 30, farbeBgTlTl)
					Next

					' Assembly-only chains get white buttons via farbeBgAsm.
					strSql = "Select * FROM tblMakroKette WHERE SldPrt = 'No' AND SldAsm = 'Yes' AND SldDrw = 'No' ORDER By " & MakroKetteSort & " ASC;"
					myConnection.Open()
					command = myConnection.CreateCommand
					command.CommandText = strSql
					i = 0
					Dim reader3 As SQLiteDataReader = command.ExecuteReader()
					While reader3.Read()

						ReDim Preserve MacName(i)
						ReDim Preserve MacText(i)

						MacName(i) = CType(reader3.Item("MakroKetteName"), String)
						MacText(i) = CType(reader3.Item("MakroKetteText"), String)

						i += 1
					End While
					i = i - 1
					reader3.Close() '
					myConnection.Close()

					If Not myConnection Is Nothing Then
						If myConnection.State = System.Data.ConnectionState.Open Then
							myConnection.Close()
						End If
					End If

					MakroKetteHeight = (Int(i / 6) + 1) * 38
					H = H - (MakroKetteHeight + 8)

					FlpBg = New FlowLayoutPanel
					flpNestSw.Controls.Add(FlpBg)
					FlpBg.Name = "FlpBg"
					FlpBg.Width = W
					FlpBg.Height = MakroKetteHeight
					FlpBg.BackColor = farbeBgTlAsm
					FlpBg.AutoScroll = True
					FlpBg.Controls.Clear()
					FlpBg.BorderStyle = BorderStyle.FixedSingle
					For i = 0 To MacName.GetUpperBound(0)
						AddNeuMakroKetteFlow(FlpBg, MacName(i), MacText(i), ((W / 6) - 8), 30, farbeBgAsm)
					Next

					strSql = "Select * FROM tblMakroKette WHERE SldPrt = 'No' AND SldAsm = 'Yes' AND SldDrw = 'Yes' ORDER By " & MakroKetteSort & " ASC;"
					myConnection.Open()
					command = myConnection.CreateCommand
					command.CommandText = strSql
					i = 0
					Dim reader4 As SQLiteDataReader = command.ExecuteReader()
					While reader4.Read()

						ReDim Preserve MacName(i)
						ReDim Preserve MacText(i)

						MacName(i) = CType(reader4.Item("MakroKetteName"), String)
						MacText(i) = CType(reader4.Item("MakroKetteText"), String)

						i += 1
					End While
					i = i - 1
					reader4.Close() '
					myConnection.Close()

					If Not myConnection Is Nothing Then
						If myConnection.State = System.Data.ConnectionState.Open Then
							myConnection.Close()
						End If
					End If

					MakroKetteHeight = (Int(i / 6) + 1) * 38
					H = H - (MakroKetteHeight + 8)

					FlpBgZei = New FlowLayoutPanel
					flpNestSw.Controls.Add(FlpBgZei)
					FlpBgZei.Name = "FlpBgZei"
					FlpBgZei.Width = W
					FlpBgZei.Height = MakroKetteHeight
					FlpBgZei.BackColor = farbeBgTlAsm
					FlpBgZei.AutoScroll = True
					FlpBgZei.Controls.Clear()
					FlpBgZei.BorderStyle = BorderStyle.FixedSingle
					For i = 0 To MacName.GetUpperBound(0)
						AddNeuMakroKetteFlow(FlpBgZei, MacName(i), MacText(i), ((W / 6) - 8), 30, farbeBgTlTl)
					Next

					' Drawing-only chains use farbeBgDrw, which is also white.
					strSql = "Select * FROM tblMakroKette WHERE SldPrt = 'No' AND SldAsm = 'No' AND SldDrw = 'Yes' ORDER By " & MakroKetteSort & " ASC;"
					myConnection.Open()
					command = myConnection.CreateCommand
					command.CommandText = strSql
					i = 0
					Dim reader5 As SQLiteDataReader = command.ExecuteReader()
					While reader5.Read()

						ReDim Preserve MacName(i)
						ReDim Preserve MacText(i)

						MacName(i) = CType(reader5.Item("MakroKetteName"), String)
						MacText(i) = CType(reader5.Item("MakroKetteText"), String)

						i += 1
					End While
					i = i - 1
					reader5.Close() '
					myConnection.Close()

					If Not myConnection Is Nothing Then
						If myConnection.State = System.Data.ConnectionState.Open Then
							myConnection.Close()
						End If
					End If

					MakroKetteHeight = (Int(i / 6) + 1) * 38
					H = H - (MakroKetteHeight + 8)

					FlpZei = New FlowLayoutPanel
					flpNestSw.Controls.Add(FlpZei)
					FlpZei.Name = "FlpZei"
					FlpZei.Width = W
					FlpZei.Height = MakroKetteHeight
					FlpZei.BackColor = farbeBgTlAsm
					FlpZei.AutoScroll = True
					FlpZei.Controls.Clear()
					FlpZei.BorderStyle = BorderStyle.FixedSingle
					For i = 0 To MacName.GetUpperBound(0)
						AddNeuMakroKetteFlow(FlpZei, MacName(i), MacText(i), ((W / 6) - 8), 30, farbeBgDrw)
					Next

					strSql = "Select * FROM tblMakroKette WHERE SldPrt = 'Yes' AND SldAsm = 'No' AND SldDrw = 'Yes' ORDER By " & MakroKetteSort & " ASC;"
					myConnection.Open()
					command = myConnection.CreateCommand
					command.CommandText = strSql
					i = 0
					Dim reader6 As SQLiteDataReader = command.ExecuteReader()
					While reader6.Read()

						ReDim Preserve MacName(i)
						ReDim Preserve MacText(i)

						MacName(i) = CType(reader6.Item("MakroKetteName"), String)
						MacText(i) = CType(reader6.Item("MakroKetteText"), String)

						i += 1
					End While
					i = i - 1
					reader6.Close() '
					myConnection.Close()

					If Not myConnection Is Nothing Then
						If myConnection.State = System.Data.ConnectionState.Open Then
							myConnection.Close()
						End If
					End If

					MakroKetteHeight = (Int(i / 6) + 1) * 38
					H = H - (MakroKetteHeight + 8)

					FlpZeiTeil = New FlowLayoutPanel
					flpNestSw.Controls.Add(FlpZeiTeil)
					FlpZeiTeil.Name = "FlpZeiTeil"
					FlpZeiTeil.Width = W
					FlpZeiTeil.Height = MakroKetteHeight
					FlpZeiTeil.BackColor = farbeBgTlAsm
					FlpZeiTeil.AutoScroll = True
					FlpZeiTeil.Controls.Clear()
					FlpZeiTeil.BorderStyle = BorderStyle.FixedSingle
					For i = 0 To MacName.GetUpperBound(0)
						AddNeuMakroKetteFlow(FlpZeiTeil, MacName(i), MacText(i), ((W / 6) - 8), 30, farbeBgTlTl)
					Next

					strSql = "Select * FROM tblMakroKette WHERE SldPrt = 'Yes' AND SldAsm = 'Yes' AND SldDrw = 'Yes' ORDER By " & MakroKetteSort & " ASC;"
					myConnection.Open()
					command = myConnection.CreateCommand
					command.CommandText = strSql
					i = 0
					Dim reader7 As SQLiteDataReader = command.ExecuteReader()
					While reader7.Read()

						ReDim Preserve MacName(i)
						ReDim Preserve MacText(i)

						MacName(i) = CType(reader7.Item("MakroKetteName"), String)
						MacText(i) = CType(reader7.Item("MakroKetteText"), String)

						i += 1
					End While
					i = i - 1
					reader7.Close() '
					myConnection.Close()

					If Not myConnection Is Nothing Then
						If myConnection.State = System.Data.ConnectionState.Open Then
							myConnection.Close()
						End If
					End If

					MakroKetteHeight = (Int(i / 6) + 1) * 38
					H = H - (MakroKetteHeight + 8)

					' The all-three panel reuses the FlpZeiTeil variable and Name. The earlier
					' parts+drawings panel stays in flpNestSw but is no longer held by the
					' variable.
					FlpZeiTeil = New FlowLayoutPanel
					flpNestSw.Controls.Add(FlpZeiTeil)
					FlpZeiTeil.Name = "FlpZeiTeil"
					FlpZeiTeil.Width = W
					FlpZeiTeil.Height = MakroKetteHeight
					FlpZeiTeil.BackColor = farbeBgTlAsm
					FlpZeiTeil.AutoScroll = True
					FlpZeiTeil.Controls.Clear()
					FlpZeiTeil.BorderStyle = BorderStyle.FixedSingle
					For i = 0 To MacName.GetUpperBound(0)
						AddNeuMakroKetteFlow(FlpZeiTeil, MacName(i), MacText(i), ((W / 6) - 8), 30, farbeBgTlTl)

					Next

				' Here chains are selected on SldPrt alone, so a chain flagged for several types
				' appears as well. i is still 0 from its declaration, so no reset is needed before
				' the loop.
				Case "TsmSldPrt"

					'Anzahl der MakroKette ermitteln
					strSql = "Select * FROM tblMakroKette WHERE SldPrt = 'Yes' ORDER By " & MakroKetteSort & " ASC;"
					myConnection.Open()
					command = myConnection.CreateCommand
					command.CommandText = strSql
					Dim reader1 As SQLiteDataReader = command.ExecuteReader()
					While reader1.Read()

						ReDim Preserve MacName(i)
						ReDim Preserve MacText(i)

						MacName(i) = CType(reader1.Item("MakroKetteName"), String)
						MacText(i) = CType(reader1.Item("MakroKetteText"), String)

						i += 1
					End While
					i = i - 1
					reader1.Close() '
					myConnection.Close()

					If Not myConnection Is Nothing Then
						If myConnection.State = System.Data.ConnectionState.Open Then
							myConnection.Close()
						End If
					End If

					MakroKetteHeight = (Int(i / 6) + 1) * 38
					H = H - (MakroKetteHeight + 8)

					FlpTeil = New FlowLayoutPanel
					flpNestSw.Controls.Add(FlpTeil)
					FlpTeil.Name = "FlpTeil"
					FlpTeil.Width = W
					FlpTeil.Height = MakroKetteHeight
					FlpTeil.BackColor = farbeBgTlAsm
					FlpTeil.AutoScroll = True
					FlpTeil.Controls.Clear()
					FlpTeil.BorderStyle = BorderStyle.FixedSingle
					For i = 0 To MacName.GetUpperBound(0)
						AddNeuMakroKetteFlow(FlpTeil, MacName(i), MacText(i), ((W / 6) - 8), 30, farbeBgTl)
					Next

				' All chains with SldAsm = 'Yes' are shown in one panel, whatever their other
				' flags.
				Case "TsmSldAsm"

					'Anzahl der MakroKette ermitteln
					strSql = "Select * FROM tblMakroKette WHERE SldAsm = 'Yes' ORDER By " & MakroKetteSort & " ASC;"
					myConnection.Open()
					command = myConnection.CreateCommand
					command.CommandText = strSql
					i = 0
					Dim reader2 As SQLiteDataReader = command.ExecuteReader()
					While reader2.Read()

						ReDim Preserve MacName(i)
						ReDim Preserve MacText(i)

						MacName(i) = CType(reader2.Item("MakroKetteName"), String)
						MacText(i) = CType(reader2.Item("MakroKetteText"), String)

						i += 1
					End While
					i = i - 1
					reader2.Close() '
					myConnection.Close()

					If Not myConnection Is Nothing Then
						If myConnection.State = System.Data.ConnectionState.Open Then
							myConnection.Close()
						End If
					End If

					MakroKetteHeight = (Int(i / 6) + 1) * 38
					H = H - (MakroKetteHeight + 8)

					FlpBg = New FlowLayoutPanel
					flpNestSw.Controls.Add(FlpBg)
					FlpBg.Name = "FlpBg"
					FlpBg.Width = W
					FlpBg.Height = MakroKetteHeight
					FlpBg.BackColor = farbeBgTlAsm
					FlpBg.AutoScroll = True
					FlpBg.Controls.Clear()
					FlpBg.BorderStyle = BorderStyle.FixedSingle
					For i = 0 To MacName.GetUpperBound(0)
						AddNeuMakroKetteFlow(FlpBg, MacName(i), MacText(i), ((W / 6) - 8), 30, farbeBgAsm)
					Next

				' All chains with SldDrw = 'Yes' are shown in one panel. The button colour is
				' farbeBgAsm, which has the same white value as farbeBgDrw.
				Case "TsmSldDrw"

					'Anzahl der MakroKette ermitteln
					strSql = "Select * FROM tblMakroKette WHERE SldDrw = 'Yes' ORDER By " & MakroKetteSort & " ASC;"
					myConnection.Open()
					command = myConnection.CreateCommand
					command.CommandText = strSql
					i = 0
					Dim reader2 As SQLiteDataReader = command.ExecuteReader()
					While reader2.Read()

						ReDim Preserve MacName(i)
						ReDim Preserve MacText(i)

						MacName(i) = CType(reader2.Item("MakroKetteName"), String)
						MacText(i) = CType(reader2.Item("MakroKetteText"), String)

						i += 1
					End While
					i = i - 1
					reader2.Close() '
					myConnection.Close()

					If Not myConnection Is Nothing Then
						If myConnection.State = System.Data.ConnectionState.Open Then
							myConnection.Close()
						End If
					End If

					MakroKetteHeight = (Int(i / 6) + 1) * 38
					H = H - (MakroKetteHeight + 8)

					FlpZei = New FlowLayoutPanel
					flpNestSw.Controls.Add(FlpZei)
					FlpZei.Name = "FlpZei"
					FlpZei.Width = W
					FlpZei.Height = MakroKetteHeight
					FlpZei.BackColor = farbeBgTlAsm
					FlpZei.AutoScroll = True
					FlpZei.Controls.Clear()
					FlpZei.BorderStyle = BorderStyle.FixedSingle
					For i = 0 To MacName.GetUpperBound(0)
						AddNeuMakroKetteFlow(FlpZei, MacName(i), MacText(i), ((W / 6) - 8), 30, farbeBgAsm)
					Next

			End Select

			' The list box is added last, so the FlowLayoutPanel places it below the group panels.
			' Its height is whatever the panels left of H.
			Dim lstTlView As New ListBox()
			flpNestSw.Controls.Add(lstTlView)
			lstTlView.Name = "lstNestSw"
			' The form field lstNestSw is pointed at this new instance on every call, so other
			' code that uses the field reaches the box now on screen.
			lstNestSw = lstTlView
			lstTlView.Width = (flpNestSw.Width) - 16
			lstTlView.Height = H

			Me.Cursor = Cursors.Default

		Catch ex As Exception
			'NACHRICHT schreiben...
			Me.Cursor = Cursors.Default
			' Closing here ends a connection that a failed query left open before the error is
			' reported.
			myConnection.Close()
			MessageBox.Show("MakroKetteEin: " & ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Creates one chain button of size L x H and adds it to FlowPan. The button's Name holds the
	''' chain name and its Text holds the chain text. Its tooltip lists the commands stored for that
	''' chain, and an error anywhere in the method is reported in a message box instead of being
	''' thrown.
	''' </summary>
	Private Sub AddNeuMakroKetteFlow(ByVal FlowPan As FlowLayoutPanel, ByVal Name As String, ByVal Text As String, ByVal L As Long, ByVal H As Long, ByVal frbBack As System.Drawing.Color)
		Try
			Dim frb As Button
			Dim frbNew As New Button()

			frbNew.Name = Name
			frbNew.Text = Text
			' Each button gets its own Arial 9 pt font object.
			frbNew.Font = New Font("Arial", 9, FontStyle.Regular, GraphicsUnit.Point)
			frbNew.ForeColor = Color.Black
			frbNew.BackColor = frbBack
			frbNew.Size = New System.Drawing.Size(L, H)
			frb = frbNew

			' Every button opens its own connection and runs one query, so a panel of n chains
			' costs n extra queries.
			Dim myconn As New SQLiteConnection(ConnString)
			myconn.Open()
			Dim mycomm As SQLiteCommand = myconn.CreateCommand()
			' The name and its "÷" separator are a prefix match, so chain "A1" does not collect the
			' commands of "A10". A % or _ in the name acts as a wildcard, even though the value is
			' bound as a parameter.
			mycomm.CommandText = "SELECT * FROM tblMakroKetteCommandEnum WHERE MaccComm LIKE @Name || '%' ORDER By ID;"
			' The "÷" appended to the name is the separator between the chain name and the command
			' part in MaccComm.
			mycomm.Parameters.AddWithValue("@Name", Name & "÷")
			Dim strEnumName(0) As String
			Dim u As Integer = 0
			Try
				Dim enumReader As SQLiteDataReader = mycomm.ExecuteReader()
				While enumReader.Read()
					ReDim Preserve strEnumName(u)
					' For example, MaccComm "A1÷Save" splits into "A1" and "Save", and the tooltip
					' line becomes "Save  -  Enum  -  EnumWert  -  EnumBool" built from the row's
					' values. Only segment 1 is used, so any text after a second "÷" is left out.
					Dim strTextSpl() As String = Split(enumReader.Item("MaccComm"), "÷")
					If strTextSpl.GetUpperBound(0) > 0 Then
						strEnumName(u) = strTextSpl(1) & "  -  " & enumReader.Item("Enum") & "  -  " & enumReader.Item("EnumWert") & "  -  " & enumReader.Item("EnumBool")
					Else
						strEnumName(u) = enumReader.Item("Enum") & "  -  " & enumReader.Item("EnumWert") & "  -  " & enumReader.Item("EnumBool")
					End If

					u += 1
				End While
				enumReader.Close()
				myconn.Close()
				If Not myconn Is Nothing Then
					If myconn.State = System.Data.ConnectionState.Open Then
						myconn.Close()
					End If
				End If
			Catch ex As Exception
				myconn.Close()
				'NACHRICHT schreiben...
				MessageBox.Show("MakroKetteEin: " & ex.Message)

			End Try

			' strEnumName(0) is read before u is checked. Its value only matters when at least one
			' row was read.
			Dim MakAct As String
			MakAct = strEnumName(0)
			' u stays 0 when no command rows match, or when the query fails before the first row.
			' In both cases the tooltip shows the German "no command enumeration" notice.
			If u = 0 Then
				MakAct = "Keine MakroKette-Command Enumeration!!!"
			Else
				' The lines are joined in ID order with line breaks. For example, three rows give
				' a tooltip of three lines, starting with strEnumName(0).
				For u = 1 To strEnumName.GetUpperBound(0)
					MakAct = MakAct & vbNewLine & strEnumName(u)
				Next
			End If

			ToolTip1.SetToolTip(frb, MakAct)
			' All chain buttons share the one ContextMenuMakroKette and the same
			' NeuMakroKette_Code MouseDown handler.
			frb.ContextMenuStrip = ContextMenuMakroKette
			frb.FlatStyle = System.Windows.Forms.FlatStyle.Flat
			frb.FlatAppearance.BorderSize = 2
			frb.FlatAppearance.BorderColor = Color.Blue
			AddHandler frb.MouseDown, AddressOf NeuMakroKette_Code
			FlowPan.Controls.Add(frb)

		Catch ex As Exception
			'NACHRICHT schreiben...
			MessageBox.Show("AddNeuMakroKetteFlow: " & ex.Message)
		End Try
	End Sub

End Class
End Namespace
