' Hosts a SolidWorks macro launcher window. On load it builds its menu strip in code, fills a
' table of command names, and sizes and places itself on a screen. It then connects briefly to the
' running SolidWorks instance to read the active document and picks a macro set by that document's
' type. The SolidWorks reference is held only for the length of a task and then dropped through
' SolidWorksSetNothing, so each top-level menu click starts with no live reference. Fields shared
' between methods keep the name, path, folder, extension and type of the last document read.
' Top-level menu clicks go to MenuStripMakroKette_ItemClicked, and clicks inside drop-downs go to
' Menu_DropDownItemClicked.
Option Strict Off
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports Devart.Data.SQLite

Namespace SwMakroNest
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Public Class MakroBox01
        Inherits System.Windows.Forms.Form

        Public Sub New()
            InitializeComponent()
        End Sub

        'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' The Finally block makes sure the base form is disposed even if disposing the
            ' component container throws.
            Try
                If disposing AndAlso components IsNot Nothing Then
                    components.Dispose()
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        'Wird vom Windows Form Designer benötigt.
        Private components As System.ComponentModel.IContainer

        'Hinweis: Die folgende Prozedur ist für den Windows Form Designer erforderlich.
        'Das Bearbeiten ist mit dem Windows Form Designer möglich.  
        'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
            Me.MenuStripMakroKette = New System.Windows.Forms.MenuStrip()
            Me.ContextMenuMakroKette = New System.Windows.Forms.ContextMenuStrip(Me.components)
            Me.ContextMenuStripTree = New System.Windows.Forms.ContextMenuStrip(Me.components)
            Me.flpNestSw = New System.Windows.Forms.FlowLayoutPanel()
            Me.SuspendLayout()
            '
            'MenuStripMakroKette
            '
            Me.MenuStripMakroKette.BackColor = System.Drawing.SystemColors.ActiveCaption
            Me.MenuStripMakroKette.Font = New System.Drawing.Font("Segoe UI", 11.0!)
            Me.MenuStripMakroKette.ImageScalingSize = New System.Drawing.Size(20, 20)
            Me.MenuStripMakroKette.Location = New System.Drawing.Point(0, 0)
            Me.MenuStripMakroKette.Name = "MenuStripMakroKette"
            Me.MenuStripMakroKette.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
            Me.MenuStripMakroKette.Size = New System.Drawing.Size(1412, 24)
            Me.MenuStripMakroKette.TabIndex = 3
            Me.MenuStripMakroKette.Text = "MenuStripMakroKette"
            '
            'ContextMenuMakroKette
            '
            Me.ContextMenuMakroKette.ImageScalingSize = New System.Drawing.Size(20, 20)
            Me.ContextMenuMakroKette.Name = "ContextMenuButton"
            Me.ContextMenuMakroKette.Size = New System.Drawing.Size(61, 4)
            '
            'ContextMenuStripTree
            '
            Me.ContextMenuStripTree.ImageScalingSize = New System.Drawing.Size(20, 20)
            Me.ContextMenuStripTree.Name = "ContextMenuStripTree"
            Me.ContextMenuStripTree.Size = New System.Drawing.Size(61, 4)
            '
            'flpNestSw
            '
            Me.flpNestSw.BackColor = System.Drawing.SystemColors.MenuBar
            Me.flpNestSw.Dock = System.Windows.Forms.DockStyle.Fill
            Me.flpNestSw.Location = New System.Drawing.Point(0, 24)
            Me.flpNestSw.Margin = New System.Windows.Forms.Padding(2)
            Me.flpNestSw.Name = "flpNestSw"
            Me.flpNestSw.Size = New System.Drawing.Size(1412, 750)
            Me.flpNestSw.TabIndex = 4
            '
            'MakroBox01
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.BackColor = System.Drawing.SystemColors.MenuHighlight
            Me.ClientSize = New System.Drawing.Size(1412, 774)
            Me.Controls.Add(Me.flpNestSw)
            Me.Controls.Add(Me.MenuStripMakroKette)
            Me.Margin = New System.Windows.Forms.Padding(2)
            Me.Name = "MakroBox01"
            Me.Text = "MakroBox01"
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub

#Region "Tool Deklarationen mit Tips "
        Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
        Friend WithEvents MenuStripMakroKette As System.Windows.Forms.MenuStrip
        Friend WithEvents ContextMenuMakroKette As System.Windows.Forms.ContextMenuStrip
        Friend WithEvents ContextMenuStripTree As System.Windows.Forms.ContextMenuStrip
        Friend WithEvents flpNestSw As System.Windows.Forms.FlowLayoutPanel
#End Region
#Region "Globale Deklarations Allgemein"

        ''' <summary>
        ''' This is set by ActivateSolidWorks and cleared by SolidWorksSetNothing. Code that uses it
        ''' must activate first, because it is Nothing between tasks.
        ''' </summary>
        Dim swApp As SldWorks
        Dim Settings As My.MySettings = New My.MySettings
        ''' <summary>
        ''' This mirrors whether swApp is held. ActivatedDoc reads it to decide whether it can go on
        ''' after an activation attempt.
        ''' </summary>
        Dim SolidWorksDa As Boolean

        ''' <summary>
        ''' This is the assumed full-HD size. The form is sized 40 pixels narrower and 80 pixels
        ''' shorter than it, which gives 1880 by 1000.
        ''' </summary>
        ReadOnly FormBreite As Long = 1920
        ReadOnly FormHohe As Long = 1080
        ReadOnly TabLeft As Long = 10
        ReadOnly TabTop As Long = 30
        ReadOnly TabBreite As Long = 1910
        ReadOnly TabHohe As Long = 995
        ''' <summary>
        ''' These values are read once from the process environment when the form is built. They are
        ''' used only in the window title.
        ''' </summary>
        ReadOnly BenutzerName As String = Environ("USERNAME")
        ReadOnly PcName As String = Environ("COMPUTERNAME")

        Private Sub MakroBox01_Load(sender As Object, e As EventArgs) Handles Me.Load

            If DateTime.Now.Month > 7 And DateTime.Now.Year > 2023 Then
                MessageBox.Show("Expiry date: 01.08.2024. 'kontakt@mail.example'")
            End If

            '##############  Menü Aufbau   ##########################
            Dim TsmMakro As New ToolStripMenuItem
            Dim TsmSldPrt As New ToolStripMenuItem
            Dim TsmSldAsm As New ToolStripMenuItem
            Dim TsmSldDrw As New ToolStripMenuItem
            Dim TsmAnsicht As New ToolStripMenuItem
            Dim TsmBasicMakros As New ToolStripMenuItem
            Dim TsmEinstellungen As New ToolStripMenuItem

            With TsmMakro
                .Name = "TsmMakro"
                .Text = "Makros Alle"
            End With

            With TsmSldPrt
                .Name = "TsmSldPrt"
                .Text = "Makros Teile"
            End With

            With TsmSldAsm
                .Name = "TsmSldAsm"
                .Text = "Makros Baugruppe"
            End With

            With TsmSldDrw
                .Name = "TsmSldDrw"
                .Text = "Makros Zeichnungen"
            End With

            With TsmAnsicht
                .Name = "TsmAnsicht"
                .Text = "Grosse 1920x1080"
            End With

            With TsmBasicMakros
                .Name = "TsmBasicMakros"
                .Text = "Grundmakros Erstellen"
            End With


            With TsmEinstellungen
                .Name = "TsmEinstellungen"
                .Text = "Einstellungen"
            End With

            ' TsmEinstellungen - Undermenü Aufbau
            Dim ts = TsmEinstellungen.DropDownItems.Add("Makro Sortierung")
            ' Only the first settings entry also gets a Tag. All the entries are told apart by
            ' Name.
            ts.Tag = "TsddMeineEinstellungen"
            ts.Name = "TsddMeineEinstellungen"

            ts = TsmEinstellungen.DropDownItems.Add("Blatt Formate")
            ts.Name = "TsddBlattFormate"

            ts = TsmEinstellungen.DropDownItems.Add("Stückliste Vorlage")
            ts.Name = "TsddStuecklisteVorlage"

            ts = TsmEinstellungen.DropDownItems.Add("Eigenschaften A")
            ts.Name = "TsddEigTblA"

            ts = TsmEinstellungen.DropDownItems.Add("Eigenschaften B")
            ts.Name = "TsddEigTblB"

            ts = TsmEinstellungen.DropDownItems.Add("Eigenschaften C")
            ts.Name = "TsddEigTblC"


            ' The order of adding sets the left-to-right order of the top-level menu entries.
            MenuStripMakroKette.Items.Add(TsmMakro)
            MenuStripMakroKette.Items.Add(TsmSldPrt)
            MenuStripMakroKette.Items.Add(TsmSldAsm)
            MenuStripMakroKette.Items.Add(TsmSldDrw)
            MenuStripMakroKette.Items.Add(TsmAnsicht)
            MenuStripMakroKette.Items.Add(TsmBasicMakros)
            MenuStripMakroKette.Items.Add(TsmEinstellungen)

            ' This grows the array to 18 slots, indexes 0 to 17, and keeps any entries it already
            ' held. Each slot is then overwritten with a fixed command caption.
            ReDim Preserve CommandNameArr(17)

            CommandNameArr(0) = "Ansicht bereinigen"
            CommandNameArr(1) = "Ansicht Tangentiale Kante"
            CommandNameArr(2) = "Bemaßung Genauigkeit"
            CommandNameArr(3) = "Bemaßung Pfeilseite"
            CommandNameArr(4) = "Bemaßung Pfeile Typ"
            CommandNameArr(5) = "Bemaßung Text"
            CommandNameArr(6) = "Bemaßung Text zentrieren"
            CommandNameArr(7) = "Bemaßung Toleranz"
            CommandNameArr(8) = "Dokument Anzeigestatus Normteile"
            CommandNameArr(9) = "Dokument Einblenden Alles"
            CommandNameArr(10) = "Dokument ausblenden einblenden"
            CommandNameArr(11) = "Dokument Zeichnung Struktur"
            CommandNameArr(12) = "Dokument Blatt einstellen"
            CommandNameArr(13) = "Dokument ExcludeFromCutList"
            CommandNameArr(14) = "Dokument Eigenschaften"
            CommandNameArr(15) = "Dokument Eigenschaften aus Tabelle"
            CommandNameArr(16) = "Stückliste Einfügen"
            CommandNameArr(17) = "Stückliste mit Ansichten verbinden"

            ' Ereignishandler für die Dropdown-Menüeinträge hinzufügen
            For Each menuItem As ToolStripItem In MenuStripMakroKette.Items
                ' Every top-level entry added above is a ToolStripMenuItem. Of these, only
                ' TsmEinstellungen has drop-down items whose clicks reach the shared handler.
                If TypeOf menuItem Is ToolStripMenuItem Then
                    AddHandler DirectCast(menuItem, ToolStripMenuItem).DropDownItemClicked, AddressOf Menu_DropDownItemClicked
                End If
            Next


            ' Setzt die Größe des Formulars
            Me.AutoScroll = False
            Me.Left = 20
            Me.Top = 20
            ' The form is placed at 20,20 first. GrosseStandard below uses this Left value to find
            ' which screen holds the form.
            Me.Width = FormBreite - 40
            Me.Height = FormHohe - 80
            Dim strDummy As String = ""


            Try

                ' The order matters here. The form is placed on a screen first, and the general
                ' macro set is shown before any SolidWorks call, so the window has content even if
                ' SolidWorks cannot be reached.
                GrosseStandard(Nothing, Nothing)
                MakroKetteEin("TsmMakro")
                ' Clearing the reference here means the Nothing test below is true, so activation
                ' and a fresh document read follow.
                SolidWorksSetNothing()

                ' SolidWorks aktivieren
                If IsNothing(swApp) Then
                    Call ActivateSolidWorks()
                    ' This reads the active document into the shared ActDoc fields. If SolidWorks
                    ' returns no active document, ActDocTyp keeps its previous value, 0 on first
                    ' load, so none of the three type checks below match and the general set
                    ' stays.
                    Call ActivatedDoc(Me.lstNestSw)
                    ' The reference is released right after the document has been read. The type
                    ' checks below use only the cached ActDocTyp.
                    SolidWorksSetNothing()
                    If ActDocTyp = swDocumentTypes_e.swDocPART Then MakroKetteEin("TsmSldPrt")
                    If ActDocTyp = swDocumentTypes_e.swDocASSEMBLY Then MakroKetteEin("TsmSldAsm")
                    If ActDocTyp = swDocumentTypes_e.swDocDRAWING Then MakroKetteEin("TsmSldDrw")

                Else
                    MakroKetteEin("TsmMakro")
                End If


            Catch ex As Exception
                MessageBox.Show("Fehler bei Form Öffnung!")
            End Try


        End Sub
        ''' <summary>
        ''' The sender and e parameters are unused; the method is called with Nothing. It moves the
        ''' form to the screen after the one whose horizontal range holds the form's Left, and wraps
        ''' around to the first screen.
        ''' </summary>
        Private Sub GrosseStandard(sender As Object, e As EventArgs)
            Try
                Dim k As Integer
                Dim ScreenZahl As Integer = 0
                ' The fixed arrays hold six screens. A seventh screen raises an index error, which
                ' the Catch shows as a message.
                Dim ScreenX(5) As Long
                Dim ScreenY(5) As Long
                Dim ScreenH(5) As Long
                Dim ScreenW(5) As Long
#Disable Warning IDE0059 ' Unnötige Zuweisung eines Werts.
                Dim ScreenNummer As Integer = 0
#Enable Warning IDE0059 ' Unnötige Zuweisung eines Werts.
                ' This initial value is overwritten inside the loop for every screen.
                Dim Rec As Rectangle = Screen.PrimaryScreen.WorkingArea

                For Each s In Screen.AllScreens
                    Rec = s.WorkingArea
                    ScreenX(ScreenZahl) = Rec.X
                    ScreenY(ScreenZahl) = Rec.Y
                    ScreenH(ScreenZahl) = Rec.Height
                    ScreenW(ScreenZahl) = Rec.Width
                    ScreenZahl += 1
                Next


                ' After this line ScreenZahl is the last valid index, not the count.
                ScreenZahl = ScreenZahl - 1
                For k = 0 To ScreenZahl
                    ' Only X is tested. If several screens match, the last match wins. Example:
                    ' two screens at X=0 and X=1920, each 1920 wide, and Left=20. Screen 0
                    ' matches, so ScreenNummer becomes 1 and the form moves to 1940 plus 20 from
                    ' the top of that screen.
                    If Me.Left >= ScreenX(k) And Me.Left < ScreenX(k) + ScreenW(k) Then
                        ScreenNummer = k + 1
                    End If
                Next
                ' Starting from the last screen, k+1 is past the end, so this wraps back to screen
                ' 0. If no screen matches, ScreenNummer stays 0.
                If ScreenNummer > ScreenZahl Then ScreenNummer = 0
                Me.Left = ScreenX(ScreenNummer) + 20
                Me.Top = ScreenY(ScreenNummer) + 20
            Catch ex As Exception
                MessageBox.Show("GrosseStandard: " & ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' This only resets the size to the default; the position is left as it is. It runs from
        ''' the TsmAnsicht menu entry.
        ''' </summary>
        Private Sub StandardGrosse(sender As Object, e As EventArgs)

            Try

                Me.Width = FormBreite - 40
                Me.Height = FormHohe - 80


            Catch ex As Exception
                MessageBox.Show("StandardGrosse: " & ex.Message)
            End Try


        End Sub


#End Region
#Region "Globale Deklarations Dokument"
        Dim IswModel As IModelDoc2
        Dim IswDrawing As IDrawingDoc
        Dim swAssy As IAssemblyDoc

        ''' <summary>
        ''' The value "-x-" marks fields that no document read has filled yet. ActivatedDoc
        ''' overwrites them only when an active document exists.
        ''' </summary>
        Dim ActDocNameExt As String = "-x-"
        Dim ActDocName As String = "-x-"
        Dim ActDocPath As String = "-x-"
        Dim ActDocOrdner As String = "-x-"
        ''' <summary>
        ''' This holds the swDocumentTypes_e value from IModelDoc2.GetType. Load compares it against
        ''' the part, assembly and drawing values.
        ''' </summary>
        Dim ActDocTyp As Integer = 0
        Dim ActDocExt As String = "-x-"

        ''' <summary>
        ''' The database file name is relative. It therefore resolves against the process's current
        ''' directory, not against this program's folder.
        ''' </summary>
        ReadOnly ConnString As String = "Data Source=NestSwData.db;Version=3"

        Dim EigenArr() As String
        Dim bolSaveAsk As Boolean = True

        ''' <summary>
        ''' This returns True only when SolidWorks could be reached and has an active document. It
        ''' fills the shared ActDoc fields and lists them in lstAct, and in both cases it rewrites
        ''' the window title from whatever the fields now hold.
        ''' </summary>
        Private Function ActivatedDoc(lstAct As ListBox) As Boolean
            Dim bolOk As Boolean = False
            Dim strTeile() As String
            Dim intTeile As Integer
            Dim Conn As SQLiteConnection
            Dim i As Integer

            Try
                If IsNothing(swApp) Then ActivateSolidWorks()
                ' On failure, the list box is shown red for one second as a visual cue before
                ' returning False. Wait blocks the UI thread for that second.
                If Not SolidWorksDa Then
                    MessageBox.Show(" SolidWorks kann nicht aktiviert werden!!!   ")
                    Me.Cursor = Cursors.Default
                    lstNestSw.BackColor = Color.Red
                    lstNestSw.Refresh()
                    Wait(1)
                    lstNestSw.BackColor = Color.LightCyan
                    lstNestSw.Refresh()
                    Return bolOk
                End If

                IswModel = swApp.ActiveDoc
                Conn = New SQLiteConnection(ConnString)

                If IswModel IsNot Nothing Then
                    ActDocPath = IswModel.GetPathName()
                    ' This splits the path into folder parts. Example: "C:\A\B.SLDPRT" gives C:, A
                    ' and B.SLDPRT, an upper bound of 2, folder "C:\A" and name-with-extension
                    ' "B.SLDPRT". An empty path gives one empty part, so the folder and the name
                    ' are both "".
                    strTeile = ActDocPath.Split("\"c)
                    intTeile = strTeile.GetUpperBound(0)
                    ' The folder is rebuilt from every part except the last by joining them with
                    ' backslashes again.
                    ActDocOrdner = strTeile(0)
                    For i = 1 To intTeile - 1
                        ActDocOrdner = ActDocOrdner & "\" & strTeile(i)
                    Next
                    ActDocNameExt = strTeile(strTeile.GetUpperBound(0))
                    ' Assumes a six-letter extension plus its dot, e.g. "Welle.SLDPRT" gives ext
                    ' "SLDPRT" and name "Welle" (12 - 7 = 5 characters). A path shorter than seven
                    ' characters, such as the empty path of an unsaved document, gives the name "".
                    ActDocExt = Strings.Right(ActDocNameExt, 6)
                    ActDocName = Strings.Left(ActDocNameExt, Math.Max(Len(ActDocNameExt) - 7, 0))
                    ActDocTyp = IswModel.GetType()

                    lstAct.Items.Clear()
                    lstAct.Items.Add(" ActDocName     = " & ActDocName)
                    lstAct.Items.Add(" ActDocPath     = " & ActDocPath)
                    lstAct.Items.Add(" ActDocOrdner     = " & ActDocOrdner)
                    lstAct.Items.Add(" intActDocPath  = " & intTeile)
                    lstAct.Items.Add(" ActDocTyp      = " & ActDocTyp)
                    lstAct.Items.Add(" ActDocExt      = " & ActDocExt)
                    lstAct.Items.Add("")
                    ' Selecting the last, blank line scrolls the list to the end of what was just
                    ' added.
                    lstAct.SelectedIndex = lstAct.Items.Count - 1
                    bolOk = True
                End If

                Me.Text = "Hallo " & BenutzerName & " !     Du bist auf:  " & PcName & "     Actives Document ist:  " & ActDocName & "     " & ActDocExt
                If DateTime.Now.Month > 6 And DateTime.Now.Year > 2023 Then
                    Me.Text = "Hallo " & BenutzerName & " !     Du bist auf:  " & PcName & "     Actives Document ist:  " & ActDocName & "     " & ActDocExt & "Expiry date: 01.08.2024. 'kontakt@mail.example'"
                End If

            Catch ex As Exception
                MessageBox.Show("ActiveDoc: " & ex.Message)
            End Try

            Return bolOk
        End Function

        ''' <summary>
        ''' This binds to an already running SolidWorks through COM by its ProgID. If no instance is
        ''' running, GetObject throws, the Catch shows the message, and the method returns False
        ''' without changing SolidWorksDa.
        ''' </summary>
        Private Function ActivateSolidWorks() As Boolean
            Dim bolOk As Boolean = False
            Try
                swApp = TryCast(GetObject("", "SldWorks.Application"), ISldWorks)
                swApp.Visible = True
                If IsNothing(swApp) Then
                    swApp.Visible = True
                    bolOk = False
                    SolidWorksDa = False
                Else
                    bolOk = True
                    SolidWorksDa = True
                End If
            Catch ex As Exception
                MessageBox.Show(" ActivateSolidWorks: " & ex.Message)
            End Try
            Return bolOk
        End Function

        ''' <summary>
        ''' The reference is always cleared here, so SolidWorksDa ends up False and the result is
        ''' True unless building the title throws. The title is rebuilt from the cached document
        ''' name.
        ''' </summary>
        Private Function SolidWorksSetNothing() As Boolean
            Dim bolOk As Boolean = False
            Try
                If Not IsNothing(swApp) Then swApp = Nothing
                If IsNothing(swApp) Then
                    SolidWorksDa = False
                    bolOk = True
                Else
                    SolidWorksDa = True
                End If

                Me.Text = "Hallo " & BenutzerName & " !     Du bist auf:  " & PcName & "     Actives Document ist:  " & ActDocName
                If DateTime.Now.Month > 6 And DateTime.Now.Year > 2023 Then
                    Me.Text = "Hallo " & BenutzerName & " !     Du bist auf:  " & PcName & "     Actives Document ist:  " & ActDocName & "     " & ActDocExt & "Expiry date: 01.08.2024. 'kontakt@mail.example'"
                End If

            Catch ex As Exception
                MessageBox.Show(" SolidWorksSetNothing: " & ex.Message)
            End Try
            Return bolOk
        End Function

        ''' <summary>
        ''' This spins on the clock until the end time passes and shows the wait cursor meanwhile.
        ''' No messages are processed during that time.
        ''' </summary>
        Private Sub Wait(Seconds As Double)
            Dim Ende As DateTime = Now.AddSeconds(Seconds)
            Me.Cursor = Cursors.WaitCursor
            Do While Now <= Ende
            Loop
            Me.Cursor = Me.DefaultCursor
        End Sub

#End Region
#Region "Tab Beschreibung"

        Private lstNestSw As ListBox

#End Region
#Region "Tab Mein 01   ####################################################################################################"

        ''' <summary>
        ''' Together with the fields below, this is shared state across the macro-chain code. It is
        ''' held on the form so that menu handlers and macro routines can see the same current
        ''' selection.
        ''' </summary>
        Dim MakroKetteNamePub As String = Nothing
        Dim CfName As String = Nothing
        ''' <summary>
        ''' This is filled in Load with 18 command captions. The index of each caption is fixed by
        ''' the order of the assignments there.
        ''' </summary>
        Dim CommandNameArr() As String

        ''' <summary>
        ''' This is reset to Nothing on every top-level menu click before a new macro set is built.
        ''' </summary>
        Dim TreeViewMKPub As TreeView = Nothing

        Dim strBereichPub As String = "-x-"

        Dim ArrViews() As IView = Nothing

        Dim strBlatt() As String = Nothing
        Dim strBlattAkt As String = Nothing

        Dim strBomName As String = "-x-"

        ''' <summary>
        ''' Each click first drops the SolidWorks reference, then dispatches on the clicked item's
        ''' Name. The names must match the Name values set in Load.
        ''' </summary>
        Private Sub MenuStripMakroKette_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles MenuStripMakroKette.ItemClicked
            Me.Cursor = Cursors.WaitCursor
            SolidWorksSetNothing()
            Dim strItemName As String

            If DateTime.Now.Month > 7 And DateTime.Now.Year > 2023 Then
                MessageBox.Show("Expiry date: 01.08.2024. 'kontakt@mail.example'")
            Else
                strItemName = e.ClickedItem.Name
                Try
                    TreeViewMKPub = Nothing
                    ' TsmEinstellungen has no case here, so clicking it only resets the cursor.
                    ' Its entries are handled through the drop-down handler attached in Load.
                    Select Case strItemName
                        Case "TsmMakro"
                            MakroKetteEin(strItemName)
                        Case "TsmSldPrt"
                            MakroKetteEin(strItemName)
                        Case "TsmSldAsm"
                            MakroKetteEin(strItemName)
                        Case "TsmSldDrw"
                            MakroKetteEin(strItemName)
                        Case "TsmAnsicht"
                            StandardGrosse(Nothing, Nothing)
                        Case "TsmBasicMakros"
                            ' After the basic macros are created, the general macro set is shown
                            ' again.
                            BasicMakrosErstellen()
                            MakroKetteEin("TsmMakro")
                    End Select
                    Me.Cursor = Cursors.Default
                Catch ex As Exception
                    Me.Cursor = Cursors.Default
                    MessageBox.Show("MenuStripMakroKette_ItemClicked: " & ex.Message)
                End Try
            End If
        End Sub


#End Region

    End Class
End Namespace
