' Runs a stored macro chain against the active SolidWorks document, and holds two drawing-view
' routines that the chain calls. A click on a chain button loads that chain's commands from SQLite
' in Sort order. For each command it loads the command's option rows and calls the routine that
' matches the command name, with a separate set of commands for drawings, assemblies and parts.
' The drawing view routines share form-level state with the chain: strBereichPub, ArrViews,
' strBlatt and strBlattAkt. The chain fills these once per area and resets them at the end, and
' the routines walk ArrViews with strBlatt as the matching sheet names. After the run it raises a
' usage counter, writes a usage row and releases the SolidWorks references.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swpublished
Imports SolidWorks.Interop.swconst
Imports Functions
Imports System.Data.SQLite
Imports Microsoft.VisualBasic.FileIO
Imports System.Security
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports SolidWorks.Interop.swcommands
Imports SolidWorks.Interop.swdocumentmgr
Imports SolidWorks.Interop

Namespace NestSw
Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form

#Region "Globale Variablen SolidWorks"

#End Region

    ''' <summary>
    ''' Mouse handler for a chain button. The button's Name is the chain key used in every database
    ''' lookup below. A right click opens the chain context menu instead of running the chain.
    ''' </summary>
    Private Sub NeuMakroKette_Code(sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Stops before SolidWorks is touched once the current date reaches a fixed cutoff.
        If DateTime.Now >= New DateTime(2024, 8, 1) Then
            MessageBox.Show("Espire Date is 01.08.2024. 'support@mail.example'")
            Exit Sub
        End If

        ActivateSolidWorks()

        ' When SolidWorks can't be reached, the log list flashes red for about one second and
        ' nothing else runs.
        If SolidWorksDa = False Then
            MessageBox.Show(" SolidWorks kann nicht aktiviert werden!!!   ")
            Me.Cursor = Cursors.Default
            lstNestSw.BackColor = Color.Red
            lstNestSw.Refresh()
            Call Wait(1)
            lstNestSw.BackColor = Color.White
            lstNestSw.Refresh()
            Exit Sub
        End If

        ' Clicks is checked so only a real right click opens the menu. Any other button falls
        ' through and runs the chain.
        If e.Clicks <> 0 Then
            If e.Button = System.Windows.Forms.MouseButtons.Right Then          ' If the right-click button clicked
                ContextMenuMakroKette.Show(Cursor.Position)          ' Show ContextMenuMakroKette
                ' The menu is shown first and then refilled, so each right click rebuilds the same
                ' three entries rather than adding to the old ones.
                ContextMenuMakroKette.Items.Clear()
                ContextMenuMakroKette.Items.Add(("Makro anpassen"))
                ContextMenuMakroKette.Items.Add(("Makro duplizieren"))
                ContextMenuMakroKette.Items.Add(("Makro entfernen"))
                ' Keeps the chain name in MakroKetteNamePub so the menu item handlers know which
                ' chain the right click targeted.
                MakroKetteNamePub = sender.name
                Exit Sub
            End If
        End If

        ' ArrCommand and ArrMacCommand grow together, one slot per command row. The display name
        ' picks the routine to call, and MacCom keys the option lookup for that command.
        Dim ArrCommand(0) As String
        Dim ArrMacCommand(0) As String
        Dim strCM As System.Windows.Forms.Button
        strCM = sender
        Dim strName As String = strCM.Name

        Dim ArrMakroKetteName() As String = strName.Split("_")
        Dim MakroKetteName As String = strName
        Dim Ix As Integer = 0
        Dim ArrMakroKetteSort(0) As String

        Dim ConnSQliteString As SQLiteConnection
        ConnSQliteString = New SQLiteConnection(ConnString)

        Try
            ConnSQliteString.Open()
            Dim swSqliteCommand As SQLiteCommand
            swSqliteCommand = ConnSQliteString.CreateCommand
            ' ORDER BY Sort sets the order in which the commands run. Later commands can depend on
            ' state that earlier ones leave behind.
            swSqliteCommand.CommandText = "SELECT * FROM tblMakroKetteCommand WHERE MakroKetteName = @MakroKetteName ORDER By Sort"
            swSqliteCommand.Parameters.AddWithValue("@MakroKetteName", MakroKetteName)
            Dim sqlReader As SQLiteDataReader
            sqlReader = swSqliteCommand.ExecuteReader
            While sqlReader.Read()
                ' ReDim Preserve grows the arrays by one slot per row. After reading three rows,
                ' Ix is 3 and the arrays span indices 0 to 2.
                ReDim Preserve ArrCommand(Ix)
                ReDim Preserve ArrMacCommand(Ix)
                ReDim Preserve ArrMakroKetteSort(Ix)
                ArrCommand(Ix) = sqlReader("CommandName")
                ArrMacCommand(Ix) = sqlReader("MacCom")
                ArrMakroKetteSort(Ix) = sqlReader("Sort")
                Ix = Ix + 1
            End While
            sqlReader.Close()
            ConnSQliteString.Close()

            If Not ConnSQliteString Is Nothing Then
                If ConnSQliteString.State = ConnectionState.Open Then
                    ConnSQliteString.Close()
                End If
            End If

            ' With no rows, the while loop never runs and slot 0 keeps its initial Nothing. That
            ' is how an empty chain is detected here.
            If IsNothing(ArrCommand(0)) Or ArrCommand.GetUpperBound(0) < 0 Then
                lstNestSw.Items.Add(" Keine Kommande für dieses MakroKette! ")
                lstNestSw.Items.Add("  ")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                Me.Cursor = Cursors.Default
                lstNestSw.BackColor = Color.Red
                lstNestSw.Refresh()
                Call Wait(1)
                lstNestSw.BackColor = Color.White
                lstNestSw.Refresh()
                Exit Sub
            End If

        Catch ex As Exception
            ' A database or reading failure ends the handler before any document is touched.
            MessageBox.Show(" NeuMakroKette_Code firstTry:   " + vbCrLf + ex.Message)

            Exit Sub
        End Try

        ' The three blocks below branch on ActDocTyp and use IswModel as they stand after this
        ' call. A document type other than drawing, assembly or part runs no command.
        ActivatedDoc(lstNestSw)

        Try
            If ActDocTyp = swDocumentTypes_e.swDocDRAWING Then
                For Ix = 0 To ArrCommand.GetUpperBound(0)
                    Dim CommandMacroName As String
                    CommandMacroName = ArrMacCommand(Ix)
                    ' All three lookups use the same table and the same MaccComm key. Below they
                    ' are treated as parallel arrays, so index i in each must belong to the same
                    ' option row.
                    Dim ArrEnumName As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "Enum", "MaccComm", CommandMacroName, "-x-", "-x-", "ID")
                    Dim ArrEnumWert As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumWert", "MaccComm", CommandMacroName, "-x-", "-x-", "ID")
                    Dim ArrEnumbol As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumBool", "MaccComm", CommandMacroName, "-x-", "-x-", "ID")

                    ' A command with no option rows aborts the whole chain, not just that command.
                    ' Commands earlier in the loop have already changed the document.
                    If ArrEnumName.GetUpperBound(0) < 0 Then
                        MessageBox.Show("Keine Enumeration !!!")
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If

                    Select Case ArrCommand(Ix)
                        Case "Dokument Eigenschaften"
                            Call Eigenschaften(ArrEnumName, ArrEnumWert, ArrEnumbol)

                        Case "Dokument Eigenschaften aus Tabelle"
                            Call EigenschaftenAusTabelle(ArrEnumName, ArrEnumWert, ArrEnumbol)

                        Case "Stückliste Einfügen"
                            Call StueckListeEin(ArrEnumName, ArrEnumWert, ArrEnumbol)

                        ' The remaining drawing commands work on a set of views chosen by the
                        ' "Bereich" option. That option is read first, and an empty string is used
                        ' when it is missing.
                        Case Else
                            '------- strBlatt and ArrViews ermittelt  --------
                            Dim strBereich As String
                            strBereich = ""
                            Dim Ixb As Integer
                            For Ixb = 0 To ArrEnumName.GetUpperBound(0)
                                If ArrEnumName(Ixb) = "Bereich" Then strBereich = ArrEnumWert(Ixb)
                            Next
                            ' Views are recomputed only when the area differs from the one already
                            ' loaded. Consecutive commands with the same Bereich reuse ArrViews
                            ' and strBlatt. Because strBereichPub is reset to "-x-" at the end,
                            ' the first such command of every run reloads them.
                            If Not strBereich = strBereichPub Then ''ist schon benutzt
                                strBereichPub = strBereich
                                ' Casting the active model to the drawing interface is needed
                                ' before any sheet or view call on IswDrawing.
                                IswDrawing = IswModel

                                Call GetViewsArray(strBereich)

                                lstNestSw.Items.Add(strBereichPub)          ''Bereichname
                                If Not IsNothing(ArrViews) And Not IsNothing(strBlatt) Then
                                    ' Each view in ArrViews is paired with the sheet name in
                                    ' strBlatt at the same index, so both arrays must have
                                    ' matching bounds.
                                    For Ixv = 0 To ArrViews.GetUpperBound(0)
                                        If Not IsNothing(ArrViews(Ixv)) And Not IsNothing(strBlatt(Ixv)) Then
                                            lstNestSw.Items.Add("Blatt: " + strBlatt(Ixv) + "  view: " + ArrViews(Ixv).Name)
                                            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                                        End If
                                    Next
                                End If


                            End If
                            '-----------------------------

                            If IsNothing(strBlatt) Or IsNothing(ArrViews) Or IsNothing(ArrEnumName) Or IsNothing(ArrEnumWert) Or IsNothing(ArrEnumbol) Then
                                lstNestSw.Items.Add("Ansicht bereinigen:   strBlatt or ArrViews ist nothing !!!!!!!!!!!!!!!")
                                lstNestSw.Items.Add(" ")
                                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                            Else ''execute makro normal
                                ' The header line is logged for any command name here. A name that
                                ' matches none of the If lines below logs only the header and
                                ' changes nothing.
                                lstNestSw.Items.Add(ArrCommand(Ix) + "------------------------")
                                ' Separate If tests rather than a Select, so a name that appears
                                ' twice in the list is dispatched each time it matches.
                                If ArrCommand(Ix) = "Ansicht bereinigen" Then Call AnsichtBereinigen(ArrEnumName, ArrEnumWert, ArrEnumbol)
                                If ArrCommand(Ix) = "Ansicht Tangentiale Kante" Then Call AnsichtTangentialeKante(ArrEnumName, ArrEnumWert, ArrEnumbol)
                                If ArrCommand(Ix) = "Bemaßung Genauigkeit" Then Call BemassungGenauigkeit(ArrEnumName, ArrEnumWert, ArrEnumbol)
                                If ArrCommand(Ix) = "Bemaßung Text zentrieren" Then Call BemassungTextZentrieren(ArrEnumName, ArrEnumWert, ArrEnumbol)
                                If ArrCommand(Ix) = "Bemaßung Pfeilseite" Then Call BemaßungPfeilseiteEinstellen(ArrEnumName, ArrEnumWert, ArrEnumbol)
                                If ArrCommand(Ix) = "Bemaßung Pfeile Typ" Then Call BemassungPfeileTyp(ArrEnumName, ArrEnumWert, ArrEnumbol)
                                If ArrCommand(Ix) = "Bemaßung Text" Then Call BemassungText(ArrEnumName, ArrEnumWert, ArrEnumbol)
                                If ArrCommand(Ix) = "Bemaßung Toleranz" Then Call BemassungToleranz(ArrEnumName, ArrEnumWert, ArrEnumbol)
                                If ArrCommand(Ix) = "Dokument Einblenden Alles" Then Call DisplayAllTypes(ArrEnumName, ArrEnumWert, ArrEnumbol)
                                If ArrCommand(Ix) = "Dokument ausblenden einblenden" Then Call SetDisplay(ArrEnumName, ArrEnumWert, ArrEnumbol)
                                If ArrCommand(Ix) = "Dokument Einblenden Alles" Then Call DisplayAllTypes(ArrEnumName, ArrEnumWert, ArrEnumbol)
                                If ArrCommand(Ix) = "Dokument Zeichnung Struktur" Then Call BlattAnsichtStueckliste(ArrEnumName, ArrEnumWert, ArrEnumbol)
                                If ArrCommand(Ix) = "Dokument Blatt einstellen" Then Call SheetSetup(ArrEnumName, ArrEnumWert, ArrEnumbol)
                                If ArrCommand(Ix) = "Stückliste mit Ansichten verbinden" Then Call AnsichteAnStueckliste(ArrEnumName, ArrEnumWert, ArrEnumbol)
                            End If

                    End Select
                Next
            End If


            ' Assembly chains support a smaller set of commands. Names that match no Case are
            ' skipped silently, with no log line.
            If ActDocTyp = swDocumentTypes_e.swDocASSEMBLY Then
                For Ix = 0 To ArrCommand.GetUpperBound(0)
                    Dim CommandMacroName As String
                    CommandMacroName = ArrMacCommand(Ix)
                    Dim ArrEnumName As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "Enum", "MaccComm", CommandMacroName, "-x-", "-x-", "ID")
                    Dim ArrEnumWert As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumWert", "MaccComm", CommandMacroName, "-x-", "-x-", "ID")
                    Dim ArrEnumbol As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumBool", "MaccComm", CommandMacroName, "-x-", "-x-", "ID")

                    If ArrEnumName.GetUpperBound(0) < 0 Then
                        MessageBox.Show("Keine Enumeration !!!")
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If

                    '---------------------------------
                    Select Case ArrCommand(Ix)

                        Case "Dokument Anzeigestatus Normteile"
                            Call AnzeigestatusNormteile(ArrEnumName, ArrEnumWert, ArrEnumbol)

                        Case "Dokument Einblenden Alles"
                            Call DisplayAllTypes(ArrEnumName, ArrEnumWert, ArrEnumbol)

                            '------------------------------------------------

                        Case "Dokument ausblenden einblenden"
                            Call SetDisplay(ArrEnumName, ArrEnumWert, ArrEnumbol)

                        Case "Dokument Eigenschaften"
                            Call Eigenschaften(ArrEnumName, ArrEnumWert, ArrEnumbol)

                        Case "Dokument Eigenschaften aus Tabelle"
                            Call EigenschaftenAusTabelle(ArrEnumName, ArrEnumWert, ArrEnumbol)
                    End Select
                Next
            End If


            ' Part chains add ExcludeFromCutListe to the common document commands. Names that
            ' match no Case are skipped silently here as well.
            If ActDocTyp = swDocumentTypes_e.swDocPART Then
                For Ix = 0 To ArrCommand.GetUpperBound(0)
                    Dim CommandMacroName As String
                    CommandMacroName = ArrMacCommand(Ix)
                    Dim ArrEnumName As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "Enum", "MaccComm", CommandMacroName, "-x-", "-x-", "ID")
                    Dim ArrEnumWert As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumWert", "MaccComm", CommandMacroName, "-x-", "-x-", "ID")
                    Dim ArrEnumbol As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumBool", "MaccComm", CommandMacroName, "-x-", "-x-", "ID")

                    If ArrEnumName.GetUpperBound(0) < 0 Then
                        MessageBox.Show("Keine Enumeration !!!")
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If

                    '---------------------------------
                    Select Case ArrCommand(Ix)

                        Case "Dokument Einblenden Alles"
                            Call DisplayAllTypes(ArrEnumName, ArrEnumWert, ArrEnumbol)

                            '------------------------------------------------

                        Case "Dokument ausblenden einblenden"
                            Call SetDisplay(ArrEnumName, ArrEnumWert, ArrEnumbol)

                        Case "Dokument ExcludeFromCutList"
                            Call ExcludeFromCutListe(ArrEnumName, ArrEnumWert, ArrEnumbol)

                        Case "Dokument Eigenschaften"
                            Call Eigenschaften(ArrEnumName, ArrEnumWert, ArrEnumbol)

                        Case "Dokument Eigenschaften aus Tabelle"
                            Call EigenschaftenAusTabelle(ArrEnumName, ArrEnumWert, ArrEnumbol)

                    End Select
                Next

            End If

            ' Clearing the area key and the view arrays makes the next chain run rebuild its views
            ' rather than reuse ones from this document.
            strBereichPub = "-x-"
            ArrViews = Nothing
            strBlatt = Nothing
            Me.Cursor = Cursors.Default
            lstNestSw.Items.Add("SolidWorksSetNothing = " & SolidWorksSetNothing())
            lstNestSw.Items.Add(" ------------ Fertig ------------")
            lstNestSw.Items.Add("  ")
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
            '---------------------- nutzung zu tblMakroKette ---------------------
            Try
                Dim strNutzung As String
                ' The usage counter is stored as text, read, converted, raised by one and written
                ' back by row ID. A non-numeric value or a failed lookup throws, and the empty
                ' Catch lets the run finish without the count.
                strNutzung = WertStrAuslesen(ConnString, "tblMakroKette", "MakroKetteName", strName, "-x-", "-x-", "Nutzung")
                Dim MakroKetteID As Integer
                MakroKetteID = WertLongAuslesen(ConnString, "tblMakroKette", "MakroKetteName", strName, "-x-", "-x-", "ID")
                Dim iNutzung As Integer
                iNutzung = CType(strNutzung, Integer)
                iNutzung += 1
                Call TextUpdateId(ConnString, "tblMakroKette", MakroKetteID, "Nutzung", iNutzung)

            Catch ex As Exception

            End Try

            '========== write in datebank tabelle tblNutzung  ==========
            Try
                ' The usage row holds user, chain name, a date string and the last command name.
                Dim DataInTable(3) As String
                DataInTable(0) = BenutzerName
                DataInTable(1) = strName
                DataInTable(2) = Now.Year
                ' After a completed For loop Ix is one past the upper bound, so Ix - 1 is the last
                ' command. With three commands Ix ends at 3 and this reads ArrCommand(2). When no
                ' dispatch block ran, Ix still equals the row count from the read loop, which
                ' gives the same index.
                DataInTable(3) = ArrCommand(Ix - 1)
                ' Month and day are zero-padded into a year-month-day string. Month 3 and day 7
                ' append "-03-07".
                If Now.Month < 10 Then DataInTable(2) &= "-0" & Now.Month Else DataInTable(2) &= "-" & Now.Month
                If Now.Day < 10 Then DataInTable(2) &= "-0" & Now.Day Else DataInTable(2) &= "-" & Now.Day

                Call InsertInTable(ConnString, "tblNutzung", DataInTable)
            Catch ex As Exception

            End Try

            Me.Cursor = Cursors.Default

            Call SolidWorksSetNothing()
            If Not IsNothing(swApp) Then
                ' CommandInProgress is switched back off before swApp is dropped, so SolidWorks
                ' isn't left in batch mode after the chain.
                If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
                swApp = Nothing
            End If

            strBereichPub = "-x-"
            If Not IsNothing(ArrViews) Then ArrViews = Nothing
            If Not IsNothing(strBlatt) Then strBlatt = Nothing
            If Not IsNothing(strBlattAkt) Then strBlattAkt = Nothing
            strBomName = "-x-"

        Catch ex As Exception
            ' The failure path repeats the shared-state reset and the SolidWorks release, but
            ' records no usage. The exception text goes to the log list.
            strBereichPub = "-x-"
            If Not IsNothing(ArrViews) Then ArrViews = Nothing
            If Not IsNothing(strBlatt) Then strBlatt = Nothing
            If Not IsNothing(strBlattAkt) Then strBlattAkt = Nothing
            strBomName = "-x-"

            If Not IsNothing(swApp) Then
                If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
                swApp = Nothing
            End If
            lstNestSw.Items.Add("MakroKette: ::::::::::::::::::::::::::::::  " + ex.Message)

        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Removes center marks and center lines from every view in ArrViews, according to the
    ''' "Mittelkreuze" and "Mittellinie" options. Each view is handled on its own sheet, with a
    ''' select-then-delete pass per view.
    ''' </summary>
    Private Sub AnsichtBereinigen(ByVal ArrEnumName As Array, ByVal ArrEnumWert As Array, ByVal ArrEnumbol As Array)

        If Not ActDocTyp = swDocumentTypes_e.swDocDRAWING Then
            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If
        ' IswDrawing is set again here because this routine can also be called outside the chain.
        IswDrawing = IswModel
        If IsNothing(strBlatt) Or IsNothing(ArrViews) Or IsNothing(ArrEnumName) Or IsNothing(ArrEnumWert) Or IsNothing(ArrEnumbol) Then
            lstNestSw.Items.Add("strBlat or ArrViews ist nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If
        If ArrEnumName.GetUpperBound(0) < 0 Then
            MessageBox.Show("Keine Enumeration !!!")
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        '-----------------  Enumeration -----------
        Dim MittelKreuz As String = ""
        Dim Mittellinie As String = ""

        For i = 0 To ArrEnumName.GetUpperBound(0)
            If ArrEnumName(i) = "Mittelkreuze" Then MittelKreuz = ArrEnumWert(i)
            If ArrEnumName(i) = "Mittellinie" Then Mittellinie = ArrEnumWert(i)
        Next

        Dim IswSelectMgr As SelectionMgr
        Dim IswSelData As SelectData
        Dim swExt As IModelDocExtension
        Dim blnSelect As Boolean

        IswSelectMgr = IswModel.SelectionManager
        IswSelData = IswSelectMgr.CreateSelectData
        swExt = IswModel.Extension
        Try
            ' CommandInProgress stays True for the whole loop and is cleared on both exit paths,
            ' so the many selection and delete calls run as one batch.
            If swApp.CommandInProgress = True Then
            Else
                swApp.CommandInProgress = True
            End If
            Dim swAnn As IAnnotation
            Dim swCenterMark As ICenterMark
            For ViewIx = 0 To ArrViews.GetUpperBound(0)

                ' strBlatt(ViewIx) is the sheet that holds ArrViews(ViewIx). The sheet must be
                ' active before the view on it can be activated.
                IswDrawing.ActivateSheet(strBlatt(ViewIx))

                ' The selection is cleared first, so the per-view delete removes only what was
                ' picked in this view, and nothing when nothing was.
                blnSelect = False
                IswModel.ClearSelection2(True)
                If IswDrawing.ActivateView(ArrViews(ViewIx).GetName2) = True Then
                    Dim IswDrawingView As IView
                    IswDrawingView = IswDrawing.ActiveDrawingView
                    lstNestSw.Items.Add(" ActView.GetName2:   " + IswDrawingView.GetName2)


#Region "1. Mittelkreuze ANZEIGE ENTFERNEN"
                    swCenterMark = IswDrawingView.GetFirstCenterMark
                    Do While Not (swCenterMark Is Nothing)
                        swAnn = swCenterMark.GetAnnotation

                        If MittelKreuz = "True" Then
                            ' Select3 with blnSelect False replaces the selection, and with True
                            ' it appends. After the first successful pick the flag turns True, so
                            ' later marks and lines in the same view add to the selection instead
                            ' of replacing it.
                            If swAnn.Select3(blnSelect, IswSelData) = True Then blnSelect = True
                        Else
                            If MittelKreuz = "Ungebundene" Then
                                ' Only detached items are picked in this mode. Center marks still
                                ' attached to geometry are kept.
                                If swCenterMark.IsDetached(0) = True Then
                                    If swAnn.Select3(blnSelect, IswSelData) = True Then blnSelect = True
                                End If
                            End If
                        End If

                        swCenterMark = swCenterMark.GetNext()
                    Loop

                    ' MittelKreuzArt ende
#End Region

#Region "2. MittelLinie ANZEIGE ENTFERNEN"
                    ' ------------  entfernt die Mittellinien
                    Dim swCenterLine As ICenterLine
                    swCenterLine = IswDrawingView.GetFirstCenterLine

                    Do While Not (swCenterLine Is Nothing)
                        swAnn = swCenterLine.GetAnnotation

                        If Mittellinie = "True" Then
                            If swAnn.Select3(blnSelect, IswSelData) = True Then blnSelect = True
                        Else
                            If Mittellinie = "Ungebundene" Then

                                ' The same attached-or-detached rule as for center marks, applied
                                ' to center lines.
                                If swCenterLine.IsDetached(0) = True Then
                                    If swAnn.Select3(blnSelect, IswSelData) = True Then blnSelect = True
                                End If
                            End If
                        End If
                        swCenterLine = swCenterLine.GetNext()
                    Loop

#End Region

                Else
                    lstNestSw.Items.Add(ArrViews(ViewIx).GetName2 + "  ist nicht activieret!!!")

                End If ''is activated

                ' One EditDelete per view removes everything selected in that view in a single
                ' step.
                IswModel.EditDelete()

            Next ' For ViewIx
            ' After moving between sheets, the sheet named in strBlattAkt is activated again.
            IswDrawing.ActivateSheet(strBlattAkt)
            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False

        Catch ex As Exception
            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
            lstNestSw.Items.Add("AnsichtBereinigen: ::::::::::::::::::::::::::::::  " + ex.Message)

            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Sets how tangent edges are shown on each view in ArrViews, using the "KantenTyp" and
    ''' "LinieTyp" options. Both are converted to integers and passed on to SolidWorks as they are.
    ''' </summary>
    Private Sub AnsichtTangentialeKante(ByVal ArrEnumName As Array, ByVal ArrEnumWert As Array, ByVal ArrEnumbol As Array)

        If Not ActDocTyp = swDocumentTypes_e.swDocDRAWING Then
            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
        Else
            IswDrawing = IswModel
            If IsNothing(strBlatt) Or IsNothing(ArrViews) Or IsNothing(ArrEnumName) Or IsNothing(ArrEnumWert) Or IsNothing(ArrEnumbol) Then
                lstNestSw.Items.Add("strBlat or ArrViews ist nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Else
#Region "1. Tangentiale KANTE ANZEIGE"
                Try
                    If swApp.CommandInProgress = True Then
                    Else
                        swApp.CommandInProgress = True
                    End If

                    ' Both settings default to the string "1000" when their option is absent. A
                    ' non-numeric value makes the CType conversion throw, which goes to the Catch.
                    Dim strKantenTyp = "1000"
                    Dim strLinieTyp = "1000"
                    For i = 0 To ArrEnumName.GetUpperBound(0)
                        If ArrEnumName(i) = "KantenTyp" Then strKantenTyp = ArrEnumWert(i)
                        If ArrEnumName(i) = "LinieTyp" Then strLinieTyp = ArrEnumWert(i)

                    Next

                    Dim KantenTyp As Integer = CType(strKantenTyp, Integer)
                    Dim LinieTyp As Integer = CType(strLinieTyp, Integer)

                    For ViewIx = 0 To ArrViews.GetUpperBound(0)

                        IswDrawing.ActivateSheet(strBlatt(ViewIx))

                        If IswDrawing.ActivateView(ArrViews(ViewIx).GetName2) = True Then

                            Dim IswDrawingView As IView
                            IswDrawingView = IswDrawing.ActiveDrawingView
                            lstNestSw.Items.Add(" ActView.GetName2:   " + IswDrawingView.GetName2)

                            Dim boolstatus As Boolean
                            ' The line-type preference is a document-level setting, so it is
                            ' written again on each view pass with the same value. KantenTyp is
                            ' then applied to the individual view.
                            boolstatus = IswModel.Extension.SetUserPreferenceInteger(swUserPreferenceIntegerValue_e.swDisplayStyleTangentEdgesDrwDisplayType, swUserPreferenceOption_e.swDetailingNoOptionSpecified, LinieTyp)

                            IswDrawingView.SetDisplayTangentEdges2(KantenTyp)
                        Else
                            lstNestSw.Items.Add(ArrViews(ViewIx).GetName2 + "  ist nicht activieret!!!")

                        End If
                    Next

                    ' The sheet named in strBlattAkt is activated again after the per-view sheet
                    ' switches. CommandInProgress is cleared here and in the Catch, so SolidWorks
                    ' leaves batch mode on both paths.
                    IswDrawing.ActivateSheet(strBlattAkt)
                    If swApp.CommandInProgress = True Then swApp.CommandInProgress = False

                Catch ex As Exception
                    If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
                    lstNestSw.Items.Add("AnsichtTangentialeKante: ::::::::::::::::::::::::::::::  " + ex.Message)

                    Exit Sub
                End Try

#End Region

            End If
        End If
    End Sub


End Class
End Namespace
