' Runs a stored macro chain against the active SolidWorks document, and holds two drawing-view
' commands that the chain can dispatch. A click on a chain button reads that chain's commands from
' an SQLite table in Sort order. For each command it then loads the parameter rows as three
' index-aligned arrays (names, values, flags) and calls the routine that matches both the command
' name and the document type. In drawings, a "Bereich" parameter picks the sheets and views that
' later commands act on. The resolved views, their sheet names and the last area are shared
' through form-level fields, which the view routines read and which are cleared when the run ends.
' After the chain, a usage counter and a usage log row are written, and any failure there is
' ignored.
Imports Devart.Data.SQLite
Imports Devart.Data
Imports Devart

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SwMakroNest.basodk

Namespace SwMakroNest
Partial Public Class MakroBox01
    Inherits Form




    ''' <summary>
    ''' Click handler for a macro-chain button. A right click only opens the chain's context menu.
    ''' Any other click runs every command of the chain, whose name is the button's Name. The
    ''' handler checks a cut-off date and a SolidWorks connection first, so it does no database work
    ''' unless both pass.
    ''' </summary>
    Private Sub NeuMakroKette_Code(sender As Object, e As MouseEventArgs)
        ' Compares only the year and month of the current date against a fixed cut-off, and blocks
        ' every chain once that cut-off has passed.
        If (Date.Now.Year > 2024) Or ((Date.Now.Month > 7) And (Date.Now.Year > 2023)) Then
            MessageBox.Show("Espire Date is 01.08.2024. 'kontakt@mail.example'")
            Exit Sub
        End If

        ActivateSolidWorks()
        ' SolidWorksDa is read right after ActivateSolidWorks, so it reflects this activation
        ' attempt. On failure the log list flashes red for about a second as a visual cue, and
        ' then the handler stops.
        If SolidWorksDa = False Then
            MessageBox.Show(" SolidWorks kann nicht aktiviert werden!!!   ")
            Cursor = Cursors.Default
            lstNestSw.BackColor = Color.Red
            lstNestSw.Refresh()
            Wait(1)
            lstNestSw.BackColor = Color.White
            lstNestSw.Refresh()
            Exit Sub
        End If
        ' e.Clicks is an Integer, so any nonzero click count counts as True here.
        If e.Clicks Then
            If e.Button = MouseButtons.Right Then
                ContextMenuMakroKette.Show(Cursor.Position)
                ContextMenuMakroKette.Items.Clear()
                ContextMenuMakroKette.Items.Add("Makro anpassen")
                ContextMenuMakroKette.Items.Add("Makro duplizieren")
                ContextMenuMakroKette.Items.Add("Makro entfernen")
                ' The late-bound Name of the clicked control is kept in a form-level field, so the
                ' context-menu handler knows which chain the chosen item refers to.
                MakroKetteNamePub = sender.name
                Exit Sub
            End If

        End If
        ' These three arrays are parallel: index k holds the display command name, the macro
        ' command key and the sort number of the k-th chain step. They start with one empty slot,
        ' which the read loop fills or grows.
        Dim CommandNameArrLok(0) As String
        Dim MaccCommandArr(0) As String
        ' DirectCast throws if the sender is not a Button. That throw lands outside any Try, so
        ' only Button controls may be wired to this handler.
        Dim btn As Button = DirectCast(sender, Button)
        Dim StrKetteName As String = btn.Name
        Dim targetArr() As String = StrKetteName.Split(CChar("_"))
        Dim MakroKetteName = StrKetteName
        Dim i = 0
        Dim reader As SQLiteDataReader
        Dim commandDb2 As SQLiteCommand
        Dim MaccCommandStr As String
        Dim SortNrArr(0) As String

        Dim connection2 = New SQLiteConnection(ConnString)
        Try
            connection2.Open()
            commandDb2 = connection2.CreateCommand

            ' Use a blank space before the order by
            commandDb2.CommandText = "SELECT * FROM tblMakroKetteCommand WHERE MakroKetteName = :MakroKetteName ORDER By Sort"
            ' The parameter is bound by name without the colon prefix that appears in the SQL
            ' text.
            commandDb2.Parameters.AddWithValue("MakroKetteName", MakroKetteName)
            reader = commandDb2.ExecuteReader
            While reader.Read
                ' Each row grows all three arrays by one slot, so they always keep the same
                ' length. Because the query sorts by Sort, the index order is the chain's
                ' execution order.
                ReDim Preserve CommandNameArrLok(i)
                ReDim Preserve MaccCommandArr(i)
                ReDim Preserve SortNrArr(i)
                CommandNameArrLok(i) = reader("CommandName")
                MaccCommandArr(i) = reader("MacCom")
                SortNrArr(i) = reader("Sort")
                ' After the loop, i equals the number of rows read. The usage log further down
                ' relies on this when no document-type branch runs.
                i += 1
            End While 'reader.Read

            reader.Close()
            connection2.Close()
            If connection2 IsNot Nothing AndAlso connection2.State = ConnectionState.Open Then
                connection2.Close()
            End If
            ' With zero rows the loop never runs, and slot 0 of the initial one-element array
            ' stays Nothing. That is how an empty chain is detected here.
            If IsNothing(CommandNameArrLok(0)) Or (CommandNameArrLok.GetUpperBound(0) < 0) Then
                Me.lstNestSw.Items.Add(" Keine Kommande für dieses MakroKette! ")
                Me.lstNestSw.Items.Add("  ")
                Me.lstNestSw.SelectedIndex = Me.lstNestSw.Items.Count - 1
                Cursor = Cursors.Default
                lstNestSw.BackColor = Color.Red
                lstNestSw.Refresh()
                Wait(1)
                lstNestSw.BackColor = Color.White
                lstNestSw.Refresh()
                Exit Sub
            End If
        Catch ex As Exception
            connection2.Close()
            MessageBox.Show(" NeuMakroKette_Code firstTry:   " & vbCrLf & ex.Message)
            Exit Sub
        End Try

        ' ActDocTyp, which picks one of the three branches below, is read only after this call. A
        ' document type outside drawing, assembly and part matches no branch, so no command runs,
        ' but the finishing steps still run.
        ActivatedDoc(Me.lstNestSw)
        Try
            If ActDocTyp = swDocumentTypes_e.swDocDRAWING Then '"Zeichnung"
                For i = 0 To CommandNameArrLok.GetUpperBound(0)
                    MaccCommandStr = MaccCommandArr(i)
                    Dim ArrEnumName As Array
                    Dim ArrEnumWert As Array
                    Dim ArrEnumbol As Array
                    ' All three lookups use the same filter on the macro command key and the same
                    ' ID ordering. That is what lines up the name, value and flag at the same
                    ' index for one parameter.
                    ArrEnumName = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "Enum", "MaccComm", MaccCommandStr, "-x-", "-x-", "ID")
                    ArrEnumWert = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumWert", "MaccComm", MaccCommandStr, "-x-", "-x-", "ID")
                    ArrEnumbol = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumBool", "MaccComm", MaccCommandStr, "-x-", "-x-", "ID")
                    ' If any step has no parameter rows, the whole remaining chain is abandoned.
                    ' Steps already applied stay applied, and the finishing steps, including the
                    ' usage logging, are skipped.
                    If ArrEnumName.GetUpperBound(0) < 0 Then
                        MessageBox.Show("Keine Enumeration !!!")
                        Cursor = Cursors.Default
                        Exit Sub
                    End If

                    ' Three commands run without any view lookup. Every other command is treated
                    ' as view-based and first needs the "Bereich" parameter resolved into views.
                    Select Case CommandNameArrLok(i)
                        Case "Dokument Eigenschaften"
                            Eigenschaften(ArrEnumName, ArrEnumWert, ArrEnumbol)
                        Case "Dokument Eigenschaften aus Tabelle"
                            EigenschaftenAusTabelle(ArrEnumName, ArrEnumWert, ArrEnumbol)
                        Case "Stückliste Einfügen"
                            StueckListeEin(ArrEnumName, ArrEnumWert, ArrEnumbol)
                        Case Else
                            Dim strBereich As String = ""
                            Dim m, n As Integer
                            ' If "Bereich" appears more than once, the last row in ID order wins.
                            ' If it is absent, strBereich stays empty.
                            For m = 0 To ArrEnumName.GetUpperBound(0)
                                If ArrEnumName(m) = "Bereich" Then
                                    strBereich = ArrEnumWert(m)
                                End If
                            Next
                            ' strBereichPub caches the last resolved area across the steps of one
                            ' chain. Views are gathered again only when a step names a different
                            ' area, so consecutive steps on the same area reuse ArrViews and
                            ' strBlatt.
                            If strBereich <> strBereichPub Then
                                strBereichPub = strBereich
                                ' The model is assigned to the drawing interface before the views
                                ' are gathered, so drawing calls act on the currently active
                                ' document.
                                IswDrawing = IswModel
                                GetViewsArray(strBereich)
                                Me.lstNestSw.Items.Add(strBereichPub)
                                If Not IsNothing(ArrViews) And Not IsNothing(strBlatt) Then
                                    ' ArrViews and strBlatt are read as a pair by index n: each
                                    ' view is listed together with the sheet name stored at the
                                    ' same position.
                                    For n = 0 To ArrViews.GetUpperBound(0)
                                        If Not IsNothing(ArrViews(n)) And Not IsNothing(strBlatt(n)) Then
                                            Me.lstNestSw.Items.Add("Blatt: " & strBlatt(n) & "  view: " & ArrViews(n).Name)
                                            Me.lstNestSw.SelectedIndex = Me.lstNestSw.Items.Count - 1
                                        End If
                                    Next
                                End If
                            End If
                            ' If the view lookup left no views or sheet names, the step is only
                            ' logged as skipped, and the chain continues with the next step.
                            If IsNothing(strBlatt) Or IsNothing(ArrViews) Or IsNothing(ArrEnumName) Or IsNothing(ArrEnumWert) Or IsNothing(ArrEnumbol) Then
                                Me.lstNestSw.Items.Add("Ansicht bereinigen:   strBlatt or ArrViews ist nothing !!!!!!!!!!!!!!!")
                                Me.lstNestSw.Items.Add(" ")
                                Me.lstNestSw.SelectedIndex = Me.lstNestSw.Items.Count - 1
                            Else
                                ' The view-based commands are matched by exact name. A name that
                                ' matches none of them is logged and does nothing else.
                                Me.lstNestSw.Items.Add(CommandNameArrLok(i) & "------------------------")
                                If CommandNameArrLok(i) = "Ansicht bereinigen" Then
                                    AnsichtBereinigen(ArrEnumName, ArrEnumWert, ArrEnumbol)
                                End If
                                If CommandNameArrLok(i) = "Ansicht Tangentiale Kante" Then
                                    AnsichtTangentialeKante(ArrEnumName, ArrEnumWert, ArrEnumbol)
                                End If
                                If CommandNameArrLok(i) = "Bemaßung Genauigkeit" Then
                                    BemassungGenauigkeit(ArrEnumName, ArrEnumWert, ArrEnumbol)
                                End If
                                If CommandNameArrLok(i) = "Bemaßung Text zentrieren" Then
                                    BemassungTextZentrieren(ArrEnumName, ArrEnumWert, ArrEnumbol)
                                End If
                                If CommandNameArrLok(i) = "Bemaßung Pfeilseite" Then
                                    BemaßungPfeilseiteEinstellen(ArrEnumName, ArrEnumWert, ArrEnumbol)
                                End If
                                If CommandNameArrLok(i) = "Bemaßung Pfeile Typ" Then
                                    BemassungPfeileTyp(ArrEnumName, ArrEnumWert, ArrEnumbol)
                                End If
                                If CommandNameArrLok(i) = "Bemaßung Text" Then
                                    BemassungText(ArrEnumName, ArrEnumWert, ArrEnumbol)
                                End If
                                If CommandNameArrLok(i) = "Bemaßung Toleranz" Then
                                    BemassungToleranz(ArrEnumName, ArrEnumWert, ArrEnumbol)
                                End If
                                If CommandNameArrLok(i) = "Dokument Einblenden Alles" Then
                                    DisplayAllTypes(ArrEnumName, ArrEnumWert, ArrEnumbol)
                                End If
                                If CommandNameArrLok(i) = "Dokument ausblenden einblenden" Then
                                    Call SetDisplay(ArrEnumName, ArrEnumWert, ArrEnumbol)
                                End If
                                If CommandNameArrLok(i) = "Dokument Einblenden Alles" Then
                                    DisplayAllTypes(ArrEnumName, ArrEnumWert, ArrEnumbol)
                                End If
                                If CommandNameArrLok(i) = "Dokument Zeichnung Struktur" Then
                                    BlattAnsichtStueckliste(ArrEnumName, ArrEnumWert, ArrEnumbol)
                                End If
                                If CommandNameArrLok(i) = "Dokument Blatt einstellen" Then
                                    SheetSetup(ArrEnumName, ArrEnumWert, ArrEnumbol)
                                End If
                                If CommandNameArrLok(i) = "Stückliste mit Ansichten verbinden" Then
                                    AnsichteAnStueckliste(ArrEnumName, ArrEnumWert, ArrEnumbol)
                                End If
                            End If

                    End Select
                Next i
            End If

            ' Assembly documents accept only this set of command names. Steps named for drawings
            ' or parts are skipped silently.
            If ActDocTyp = swDocumentTypes_e.swDocASSEMBLY Then 'Baugruppe
                For i = 0 To CommandNameArrLok.GetUpperBound(0)
                    MaccCommandStr = MaccCommandArr(i)
                    Dim ArrEnumName As Array
                    Dim ArrEnumWert As Array
                    Dim ArrEnumbol As Array
                    ArrEnumName = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "Enum", "MaccComm", MaccCommandStr, "-x-", "-x-", "ID")
                    ArrEnumWert = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumWert", "MaccComm", MaccCommandStr, "-x-", "-x-", "ID")
                    ArrEnumbol = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumBool", "MaccComm", MaccCommandStr, "-x-", "-x-", "ID")
                    If ArrEnumName.GetUpperBound(0) < 0 Then
                        MessageBox.Show("Keine Enumeration !!!")
                        Cursor = Cursors.Default
                        Exit Sub
                    End If
                    If CommandNameArrLok(i) = "Dokument Anzeigestatus Normteile" Then
                        AnzeigestatusNormteile(ArrEnumName, ArrEnumWert, ArrEnumbol)
                    End If
                    If CommandNameArrLok(i) = "Dokument Einblenden Alles" Then
                        DisplayAllTypes(ArrEnumName, ArrEnumWert, ArrEnumbol)
                    End If
                    If CommandNameArrLok(i) = "Dokument ausblenden einblenden" Then
                        Call SetDisplay(ArrEnumName, ArrEnumWert, ArrEnumbol)
                    End If
                    If CommandNameArrLok(i) = "Dokument Eigenschaften" Then
                        Eigenschaften(ArrEnumName, ArrEnumWert, ArrEnumbol)
                    End If
                    If CommandNameArrLok(i) = "Dokument Eigenschaften aus Tabelle" Then
                        EigenschaftenAusTabelle(ArrEnumName, ArrEnumWert, ArrEnumbol)
                    End If

                Next i
            End If
            ' Part documents accept only this set of command names. Every other step is skipped
            ' silently.
            If ActDocTyp = swDocumentTypes_e.swDocPART Then 'Teil
                For i = 0 To CommandNameArrLok.GetUpperBound(0)
                    MaccCommandStr = MaccCommandArr(i)
                    Dim ArrEnumName As Array
                    Dim ArrEnumWert As Array
                    Dim ArrEnumbol As Array
                    ArrEnumName = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "Enum", "MaccComm", MaccCommandStr, "-x-", "-x-", "ID")
                    ArrEnumWert = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumWert", "MaccComm", MaccCommandStr, "-x-", "-x-", "ID")
                    ArrEnumbol = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumBool", "MaccComm", MaccCommandStr, "-x-", "-x-", "ID")
                    If ArrEnumName.GetUpperBound(0) < 0 Then
                        MessageBox.Show("Keine Enumeration !!!")
                        Cursor = Cursors.Default
                        Exit Sub
                    End If
                    If CommandNameArrLok(i) = "Dokument Einblenden Alles" Then
                        DisplayAllTypes(ArrEnumName, ArrEnumWert, ArrEnumbol)
                    End If
                    If CommandNameArrLok(i) = "Dokument ausblenden einblenden" Then
                        Call SetDisplay(ArrEnumName, ArrEnumWert, ArrEnumbol)
                    End If

                    If CommandNameArrLok(i) = "Dokument ExcludeFromCutList" Then
                        Call ExcludeFromCutListe(ArrEnumName, ArrEnumWert, ArrEnumbol)
                    End If
                    If CommandNameArrLok(i) = "Dokument Eigenschaften" Then
                        Eigenschaften(ArrEnumName, ArrEnumWert, ArrEnumbol)
                    End If
                    If CommandNameArrLok(i) = "Dokument Eigenschaften aus Tabelle" Then
                        EigenschaftenAusTabelle(ArrEnumName, ArrEnumWert, ArrEnumbol)
                    End If
                Next i
            End If

            ' The cached area is reset to a marker value, so the next chain run gathers its views
            ' again even when it uses the same area name.
            strBereichPub = "-x-"
            ArrViews = Nothing
            strBlatt = Nothing
            Cursor = Cursors.Default
            ' The return value of SolidWorksSetNothing is written to the log list as part of the
            ' finish message.
            Me.lstNestSw.Items.Add("SolidWorksSetNothing = " & SolidWorksSetNothing())
            Me.lstNestSw.Items.Add(" ------------ Fertig ------------")
            Me.lstNestSw.Items.Add("  ")
            Me.lstNestSw.SelectedIndex = Me.lstNestSw.Items.Count - 1

            Try
                '-------------------------- tblMakroKette Nutzung 
                Dim Nutzung As String = WertStrAuslesen(ConnString, "tblMakroKette", "MakroKetteName", StrKetteName, "-x-", "-x-", "Nutzung")
                ' The usage counter is read as text and converted with CInt, then written back by
                ' row ID. A missing row or a non-numeric value throws, and the empty Catch then
                ' skips the increment without affecting the run's result.
                Dim ID As Integer = CInt(WertLongAuslesen(ConnString, "tblMakroKette", "MakroKetteName", StrKetteName, "-x-", "-x-", "ID"))
                Dim NutzungInt As Integer = CInt(Nutzung)
                NutzungInt += 1
                TextUpdateId(ConnString, "tblMakroKette", ID, "Nutzung", NutzungInt)
            Catch ex As Exception

            End Try
            Try
                '-------------------------- tblNutzung 
                Dim arr(3) As String
                arr(0) = BenutzerName
                arr(1) = StrKetteName
                ' Assigning the Integer year to a String element gives the four-digit year text,
                ' which the next two lines extend into a zero-padded year-month-day.
                arr(2) = DateAndTime.Now.Year

                ' When this line is reached, i equals the number of chain steps: either the For
                ' loop has run past its last index, or no branch ran and the value from the read
                ' loop is still there. So i - 1 is the last step. Example: three steps give i = 3,
                ' and the logged name is CommandNameArrLok(2).
                arr(3) = CommandNameArrLok(i - 1)
                ' Month and day are padded to two digits. For example, month 3 and day 7 add "-03"
                ' and "-07", so the dates in the log sort correctly as text.
                If DateAndTime.Now.Month < 10 Then arr(2) += "-0" & DateAndTime.Now.Month Else arr(2) += "-" & DateAndTime.Now.Month
                If DateAndTime.Now.Day < 10 Then arr(2) += "-0" & DateAndTime.Now.Day Else arr(2) += "-" & DateAndTime.Now.Day

                InsertInTable(ConnString, "tblNutzung", arr)
            Catch ex As Exception

            End Try

            ' All shared state used by the view commands is cleared, so the next run, or another
            ' handler, cannot pick up views or sheets from this chain.
            Cursor = Cursors.Default
            SolidWorksSetNothing()
            If Not IsNothing(swApp) Then swApp = Nothing
            If Not IsNothing(strBereichPub) Then strBereichPub = Nothing
            If Not IsNothing(ArrViews) Then ArrViews = Nothing
            If Not IsNothing(strBlatt) Then strBlatt = Nothing
            If Not IsNothing(strBlattAkt) Then strBlattAkt = Nothing
            If Not IsNothing(strBomName) Then strBomName = Nothing
            If Not IsNothing(CommandNameArr) Then CommandNameArr = Nothing


        Catch ex As Exception
            ' The same shared state is cleared on an unexpected failure. The error is only logged,
            ' so a partly applied chain is not rolled back.
            If Not IsNothing(strBereichPub) Then strBereichPub = Nothing
            If Not IsNothing(ArrViews) Then ArrViews = Nothing
            If Not IsNothing(strBlatt) Then strBlatt = Nothing
            If Not IsNothing(strBlattAkt) Then strBlattAkt = Nothing
            If Not IsNothing(strBomName) Then strBomName = Nothing
            If Not IsNothing(CommandNameArr) Then CommandNameArr = Nothing
            If Not IsNothing(swApp) Then swApp = Nothing
            lstNestSw.Items.Add("MakroKette: ::::::::::::::::::::::::::::::  " & ex.Message)
        End Try
        Cursor = Cursors.Default


    End Sub

    ''' <summary>
    ''' Deletes center marks and center lines in every view gathered for the current area. The
    ''' "Mittelkreuze" parameter controls center marks and "Mittellinie" controls center lines. The
    ''' value "True" selects all of them, "Ungebundene" selects only detached ones, and any other
    ''' value selects none of that kind.
    ''' </summary>
    Private Sub AnsichtBereinigen(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)
        Dim booSuccess As Boolean
        Dim ActiveView As IView

        If Not ActDocTyp = swDocumentTypes_e.swDocDRAWING Then
            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If
        ' Assigning the model to the drawing interface is valid only for drawings, which is why
        ' the document type is checked first.
        IswDrawing = IswModel
        ' This routine depends on ArrViews and strBlatt having been filled by the chain's area
        ' lookup. Called without them, it only logs and returns.
        If IsNothing(strBlatt) Or IsNothing(ArrViews) Or IsNothing(ArrEnumName) Or IsNothing(ArrEnumWert) Or IsNothing(ArrEnumbol) Then
            lstNestSw.Items.Add("strBlat or ArrViews ist nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If
        'Anmerkungen bereinigen!
        If ArrEnumName.GetUpperBound(0) < 0 Then
            MessageBox.Show("Keine Enumeration !!!")
            Cursor = Cursors.Default
            Exit Sub
        End If

        Dim MCcrossAnnNo As String = ""
        Dim MCLineAnnNo As String = ""


        Dim i As Integer
        ' If either name appears more than once, the last value in the array wins. A missing name
        ' leaves an empty string, and then no annotations of that kind are selected.
        For i = 0 To ArrEnumName.GetUpperBound(0)
            If ArrEnumName(i) = "Mittelkreuze" Then
                MCcrossAnnNo = ArrEnumWert(i)
            End If
            If ArrEnumName(i) = "Mittellinie" Then
                MCLineAnnNo = ArrEnumWert(i)
            End If
        Next i

        Dim selMgr As SelectionMgr
        Dim selData As SelectData
        ' A single selection manager and one SelectData are reused for every Select3 call in all
        ' views.
        selMgr = IswModel.SelectionManager
        selData = selMgr.CreateSelectData
        Dim Ext As IModelDocExtension
        Ext = IswModel.Extension

        Try
            For i = 0 To ArrViews.GetUpperBound(0)
                ' Each view's own sheet must be active before the view can be activated.
                ' strBlatt(i) holds that sheet for ArrViews(i).
                IswDrawing.ActivateSheet(strBlatt(i))
                ' booSuccess doubles as the append flag for Select3. It is reset for each view, so
                ' the first selection in a view replaces the previous selection, and every later
                ' one adds to it.
                booSuccess = False
                If IswDrawing.ActivateView(ArrViews(i).GetName2()) Then
                    ActiveView = IswDrawing.ActiveDrawingView
                    Me.lstNestSw.Items.Add(" ActView.GetName2:   " & ActiveView.GetName2())
                    Dim swCenterMark As ICenterMark
                    Dim swAnn2 As IAnnotation
                    Dim swCenterLine As ICenterLine

                    'CenterMarks SLDDRW
                    swCenterMark = ActiveView.GetFirstCenterMark
                    While Not swCenterMark Is Nothing
                        swAnn2 = swCenterMark.GetAnnotation

                        Select Case MCcrossAnnNo
                            Case "True"
                                ' After the first selection succeeds, the flag becomes True, so
                                ' the following annotations are added to the selection instead of
                                ' replacing it.
                                If swAnn2.Select3(booSuccess, selData) Then
                                    booSuccess = True
                                End If
                            Case "Ungebundene"
                                ' IsDetached is called with 0 and decides whether this center mark
                                ' counts under the "Ungebundene" setting.
                                If swCenterMark.IsDetached(0) Then
                                    If swAnn2.Select3(booSuccess, selData) Then
                                        booSuccess = True
                                    End If
                                End If
                            Case Else
                        End Select
                        swCenterMark = swCenterMark.GetNext()
                    End While

                    'CenterLines  SLDDRW
                    swCenterLine = ActiveView.GetFirstCenterLine
                    While Not swCenterLine Is Nothing
                        swAnn2 = swCenterLine.GetAnnotation

                        Select Case MCLineAnnNo
                            Case "True"
                                If swAnn2.Select3(booSuccess, selData) Then
                                    booSuccess = True
                                End If
                            Case "Ungebundene"
                                If swCenterLine.IsDetached(0) Then
                                    If swAnn2.Select3(booSuccess, selData) Then
                                        booSuccess = True
                                    End If
                                End If
                            Case Else
                        End Select
                        swCenterLine = swCenterLine.GetNext()
                    End While
                Else
                    Me.lstNestSw.Items.Add(ArrViews(i).GetName2() & "  ist nicht activieret!!!")
                End If
                ' Whatever is selected at this point is deleted once per view, after both
                ' annotation loops have built the selection.
                IswModel.EditDelete()
            Next i
            ' After all views are processed, the sheet named in strBlattAkt is activated again.
            IswDrawing.ActivateSheet(strBlattAkt)
        Catch ex As Exception
            ' An exception in any view stops the remaining views and skips reactivating the sheet.
            ' The error is only logged, and the chain goes on with its next step.
            lstNestSw.Items.Add("AnsichtBereinigen: ::::::::::::::::::::::::::::::  " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Sets the tangent-edge display of every view gathered for the current area. The "KantenTyp"
    ''' parameter supplies the value for SetDisplayTangentEdges2, and "LinieTyp" supplies the value
    ''' for a document preference that is set before each view is changed.
    ''' </summary>
    Private Sub AnsichtTangentialeKante(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)

        If Not ActDocTyp = swDocumentTypes_e.swDocDRAWING Then
            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If
        IswDrawing = IswModel
        If IsNothing(strBlatt) Or IsNothing(ArrViews) Or IsNothing(ArrEnumName) Or IsNothing(ArrEnumWert) Or IsNothing(ArrEnumbol) Then
            lstNestSw.Items.Add("strBlat or ArrViews ist nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If
        Dim ActiveView As IView
        Dim booStatus As Boolean
        Try
            Dim i As Integer
            ' Both settings default to the text "1000" when their parameter is absent. Each value
            ' is converted with CInt, so a non-numeric entry throws and is logged by the Catch
            ' below.
            Dim Status As String = "1000"
            Dim LinieTyp As String = "1000"
            ' If a parameter name is repeated, the last value in the array wins.
            For i = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(i) = "KantenTyp" Then
                    Status = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "LinieTyp" Then
                    LinieTyp = ArrEnumWert(i)
                End If
            Next i
            Dim kant As Integer = CInt(Status)
            Dim kantLinie As Integer = CInt(LinieTyp)

            For i = 0 To ArrViews.GetUpperBound(0)
                IswDrawing.ActivateSheet(strBlatt(i))
                If IswDrawing.ActivateView(ArrViews(i).GetName2()) Then
                    ActiveView = IswDrawing.ActiveDrawingView
                    Me.lstNestSw.Items.Add(" ActView.GetName2:   " & ActiveView.GetName2())
                    ' The preference is written again for every activated view with the same
                    ' value. The Boolean it returns is stored and not checked.
                    booStatus = IswModel.Extension.SetUserPreferenceInteger(70, 0, kantLinie)
                    ActiveView.SetDisplayTangentEdges2(kant)
                Else
                    Me.lstNestSw.Items.Add(ArrViews(i).GetName2() & "  ist nicht activieret!!!")
                End If

            Next i
            ' After all views are processed, the sheet named in strBlattAkt is activated again. An
            ' exception anywhere above skips this step and is only logged.
            IswDrawing.ActivateSheet(strBlattAkt)
        Catch ex As Exception
            lstNestSw.Items.Add("AnsichtTangentialeKante: ::::::::::::::::::::::::::::::  " & ex.Message)
        End Try

    End Sub

End Class

End Namespace
