' Hosts a full-screen macro-chain window that talks to a running SolidWorks through its COM
' interop and shows facts about the active document. The form state ties the methods together.
' SolidWorksSetNothing drops the SolidWorks reference before each menu action. ActivatedDoc
' reconnects through ActivateSolidWorks only while that reference is Nothing, then splits the
' active document's path into the ActDoc* fields that feed the window title. The menu strip colour
' shows the link state, DeepSkyBlue when released and SkyBlue when connected. Load sizes and
' places the window, opens the default chain and fills the command-name table.
Imports System.Data.SqlClient
Imports System.Data.SQLite

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Namespace NestSw
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form

    Dim swApp As SldWorks
    '-------------------------------------------------------------------------
    '      Administration
    '-------------------------------------------------------------------------
    '---Lesen der letzten Einstellungen ---------------------------------------------
    Private Settings As My.MySettings = New My.MySettings
    ''' <summary>
    ''' Connection flag written by ActivateSolidWorks and SolidWorksSetNothing and read by
    ''' ActivatedDoc to decide whether to stop early.
    ''' </summary>
    Private SolidWorksDa As Boolean
    ''' <summary>
    ''' Sizes based on a 1920×1080 screen; Load and StandardGrosse shrink them by 40 and 80 to an
    ''' 1880×1000 window.
    ''' </summary>
    Private ReadOnly FormBreite As Long = 1920, FormHohe As Long = 1080, TabLeft As Long = 10, TabTop As Long = 30, TabBreite As Long = 1910, TabHohe As Long = 995
    ''' <summary>
    ''' Environ returns an empty string when the variable is missing, so the title then shows blanks
    ''' rather than failing.
    ''' </summary>
    Private ReadOnly BenutzerName As String = Environ("USERNAME"), PcName As String = Environ("COMPUTERNAME")
    Private IswModel As IModelDoc2
    Private IswDrawing As IDrawingDoc
    Private swAssy As IAssemblyDoc
    ''' <summary>
    ''' The "-x-" placeholders appear in the title until ActivatedDoc has read a document.
    ''' </summary>
    Private ActDocNameExt As String = "-x-"
    Private ActDocName As String = "-x-"
    Private ActDocPath As String = "-x-"
    Private ActDocOrdner As String = "-x-"
    ''' <summary>
    ''' Receives IModelDoc2.GetType, a swDocumentTypes_e value: 1 part, 2 assembly, 3 drawing.
    ''' </summary>
    Private ActDocTyp As Integer = 0
    Private ActDocExt As String = "-x-"
    '======================================================================================================================
    '       connection zu 'NestSwData.db',
    '       Methoden 
    '             
    '----------------------------------------------------------------------------------------------------------------------
    Private ReadOnly ConnString As String = "Data Source=NestSwData.db;Version=3"

    Dim EigenArr() As String


    Dim bolSaveAsk As Boolean = True

    '--------------------------------------------------------------
    Private lstNestSw As ListBox
    Dim MakroKetteNamePub As String = Nothing
    Private CfName As String = Nothing
    Private CommandNameArr() As String
    Dim TreeViewMKPub As TreeView = Nothing
    Private strBereichPub As String = "-x-"
    Private ArrViews As IView() = Nothing
    Private strBlatt As String() = Nothing, strBlattAkt As String = Nothing
    Private strBomName As String = "-x-"    'Stückliste ImportName

    Private components As System.ComponentModel.IContainer

    Friend WithEvents MenuStripMakroKette As MenuStrip
    Friend WithEvents TsmMakro As ToolStripMenuItem
    Friend WithEvents TsmSldPrt As ToolStripMenuItem
    Friend WithEvents TsmSldAsm As ToolStripMenuItem
    Friend WithEvents flpNestSw As FlowLayoutPanel
    Friend WithEvents ContextMenuMakroKette As ContextMenuStrip
    Friend WithEvents ContextMenuStripTree As ContextMenuStrip
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents TsmSldDrw As ToolStripMenuItem
    Friend WithEvents TsmAnsicht As ToolStripMenuItem

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub FormNest01_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            ' Only shows a notice; loading carries on afterwards.
            If Date.Now.Month > 7 And Date.Now.Year > 2023 Then
                MessageBox.Show("Expiry date: 01.08.2024. " & "'kontakt@mail.example'")
            End If


            AutoScroll = False '"Mit der Bildlaufleiste"
            Left = 20
            Top = 20
            Width = FormBreite - 40
            Height = FormHohe - 80

            ' Only ToolStripMenuItem entries have drop-downs, so separators and other item kinds
            ' are skipped by the type test.
            For Each tsi As ToolStripItem In MenuStripMakroKette.Items
                If TypeOf tsi Is ToolStripMenuItem Then
                    AddHandler DirectCast(tsi, ToolStripMenuItem).DropDownItemClicked, AddressOf Menu_DropDownItemClicked
                End If
            Next

            ' Runs after Left was set to 20, so the window starts on the monitor after the one
            ' containing x = 20.
            GrosseStandard(Nothing, Nothing)
            Call MakroKetteEin("TsmMakro")

            ' Starts with no SolidWorks link, so the first ActivatedDoc call connects and the menu
            ' shows the released colour.
            Call SolidWorksSetNothing()


            ' ReDim to upper bound 17 gives 18 slots, indices 0 to 17, all filled below.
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



        Catch ex As Exception
            MessageBox.Show("MyTowar_Load: " & ex.Message)
        End Try

    End Sub
    Private Sub GrosseStandard(sender As Object, e As EventArgs)
        Try
            Dim MonitorNr As Integer = 0
            ' The fixed arrays hold six monitors, indices 0 to 5.
            Dim MonitorPosX(5) As Long, MonitorPosY(5) As Long, MonitorHoehe(5) As Long, MonitorBreite(5) As Long, MonitorAkt As Integer = 0


            Dim workingRectangle As Rectangle = Screen.PrimaryScreen.WorkingArea
            Dim screens() As Screen = Screen.AllScreens

            For Each monitor As Screen In screens
                workingRectangle = monitor.WorkingArea
                MonitorPosX(MonitorNr) = workingRectangle.X
                MonitorPosY(MonitorNr) = workingRectangle.Y
                MonitorHoehe(MonitorNr) = workingRectangle.Height
                MonitorBreite(MonitorNr) = workingRectangle.Width
                MonitorNr += 1
            Next
            ' Turns the count into the highest valid index, so one monitor gives 0.
            MonitorNr -= 1
            For MonitorAkt2 As Integer = 0 To MonitorNr
                ' Picks the monitor after the one whose horizontal span contains Left. Example:
                ' monitors at X=0 and X=1920, each 1920 wide, with Left=20 gives MonitorAkt 1.
                If Me.Left >= MonitorPosX(MonitorAkt2) And Me.Left < MonitorPosX(MonitorAkt2) + MonitorBreite(MonitorAkt2) Then MonitorAkt = MonitorAkt2 + 1
            Next
            ' Wraps past the last monitor back to the first. With Left=1940 on the example layout,
            ' MonitorAkt 2 exceeds index 1 and becomes 0. If Left lies on no monitor, MonitorAkt
            ' stays 0.
            If MonitorAkt > MonitorNr Then MonitorAkt = 0
            ' Places the window 20 pixels inside the chosen monitor's working area, so repeated
            ' calls cycle it across monitors.
            Me.Left = MonitorPosX(MonitorAkt) + 20
            Me.Top = MonitorPosY(MonitorAkt) + 20


        Catch ex As Exception
            MessageBox.Show("GrosseStandard: " & ex.Message)
        End Try
    End Sub
    Private Sub StandardGrosse(sender As Object, e As EventArgs)
        Try

            ' Restores only the size, leaving position untouched; used by the TsmAnsicht menu
            ' entry.
            Width = FormBreite - 40
            Height = FormHohe - 80
        Catch ex As Exception
            MessageBox.Show("StandardGrosse: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when SolidWorks is reachable and has an active document. On success it
    ''' refreshes the ActDoc* fields and writes them into lstAct.
    ''' </summary>
    Private Function ActivatedDoc(lstAct As ListBox) As Boolean
        ActivatedDoc = False
        Try

            ' Reconnects only when the reference was released, which
            ' MenuStripMakroKette_ItemClicked does before every action.
            If IsNothing(swApp) Then ActivateSolidWorks()
            If SolidWorksDa = False Then

                MessageBox.Show(" SolidWorks kann nicht aktiviert werden!!!   ")
                Me.Cursor = Cursors.Default
                lstNestSw.BackColor = Color.Red
                ' Refresh paints the red flash at once, because Wait spins on the UI thread and no
                ' paint messages run during it.
                lstNestSw.Refresh()
                Wait(1)
                lstNestSw.BackColor = Color.White
                lstNestSw.Refresh()
                ' Skips the title update, so the title keeps the values from the last successful
                ' call.
                GoTo ende01

            End If

            IswModel = swApp.ActiveDoc

            '----------------------------------------------------------------

            Dim connection As New System.Data.SQLite.SQLiteConnection(ConnString)

            If IswModel IsNot Nothing Then
                ActDocPath = IswModel.GetPathName               'Docment Pfad
                ' Example: "C:\a\b\Welle.SLDPRT" splits into four parts, upper bound 3, so
                ' intDocPath is 2 and the folder becomes "C:\a\b". An empty path gives one empty
                ' part, intDocPath -1, no loop pass and an empty folder.
                Dim arrDocPath() As String = ActDocPath.Split("\")
                Dim intDocPath = arrDocPath.GetUpperBound(0) - 1
                ActDocOrdner = arrDocPath(0)
                For ai As Integer = 1 To intDocPath
                    ActDocOrdner += "\" & arrDocPath(ai)
                Next

                ActDocNameExt = arrDocPath(arrDocPath.GetUpperBound(0)) 'Docment Name.Ext
                ' Six characters such as "SLDPRT", without the dot.
                ActDocExt = Strings.Right(ActDocNameExt, 6)             'Document Ext
                ' Drops the dot and the six-character extension, so 12 - 7 = 5 gives "Welle". A
                ' name shorter than seven characters, such as the empty path of an unsaved
                ' document, gives "".
                ActDocName = Strings.Left(ActDocNameExt, Math.Max(Len(ActDocNameExt) - 7, 0))  'Document Name

                ActDocTyp = IswModel.GetType            'Document Typ: Part Assy Drw
                '-------------------------------------------------------------------


                lstAct.Items.Clear()
                lstAct.Items.Add(" ActDocName     = " & ActDocName)

                lstAct.Items.Add(" ActDocPath     = " & ActDocPath)
                lstAct.Items.Add(" ActDocOrdner     = " & ActDocOrdner)

                lstAct.Items.Add(" intActDocPath  = " & intDocPath)
                lstAct.Items.Add(" ActDocTyp      = " & ActDocTyp)

                lstAct.Items.Add(" ActDocExt      = " & ActDocExt)
                lstAct.Items.Add("")
                ' Selecting the trailing blank entry scrolls the list to the newest block.
                lstAct.SelectedIndex = lstAct.Items.Count - 1

                ActivatedDoc = True
            End If
            ' Also runs when no document is active, so the title then shows the previous
            ' document's name.
            Me.Text = "Hallo " & BenutzerName & " !" & "     Du bist auf:  " & PcName & "     Actives Document ist:  " & ActDocName & "     " & ActDocExt

            If Date.Now.Month > 6 And Date.Now.Year > 2023 Then Me.Text = "Hallo " & BenutzerName & " !" & "     Du bist auf:  " & PcName & "     Actives Document ist:  " & ActDocName & "     " & ActDocExt & "Expiry date: 01.08.2024. " & "'kontakt@mail.example'"
ende01:
        Catch ex As Exception
            MessageBox.Show("ActiveDoc: " & ex.Message)
        End Try

    End Function
    Private Function ActivateSolidWorks() As Boolean
        ActivateSolidWorks = False
        Try
            ' TryCast yields Nothing if the returned object is not an ISldWorks. A failing
            ' GetObject throws and is reported by the Catch.
            swApp = TryCast(GetObject("", "SldWorks.Application"), ISldWorks)

            swApp.Visible = True
            ' SolidWorks læuft manchmal Invisible
            If IsNothing(swApp) Then

                swApp.Visible = True
                ActivateSolidWorks = False
                SolidWorksDa = False
                ' The colour pair is the visible connection indicator shared with
                ' SolidWorksSetNothing.
                flpNestSw.BackColor = Color.DeepSkyBlue
                MenuStripMakroKette.BackColor = Color.DeepSkyBlue
            Else
                ActivateSolidWorks = True
                SolidWorksDa = True
                flpNestSw.BackColor = Color.SkyBlue
                MenuStripMakroKette.BackColor = Color.SkyBlue
            End If


        Catch ex As Exception
            MessageBox.Show(" ActivateSolidWorks: " & ex.Message)
        End Try
    End Function
    Private Function SolidWorksSetNothing() As Boolean
        SolidWorksSetNothing = False
        Try
            ' Only drops this form's reference. The next ActivatedDoc call must fetch a new one.
            If IsNothing(swApp) = False Then swApp = Nothing
            If IsNothing(swApp) Then
                'Gefahr ein Prozess SolidWork läuft weiter bis zum Schliesen
                SolidWorksDa = False
                SolidWorksSetNothing = True
                flpNestSw.BackColor = Color.DeepSkyBlue
                MenuStripMakroKette.BackColor = Color.DeepSkyBlue
            Else
                SolidWorksDa = True
                flpNestSw.BackColor = Color.SkyBlue
                MenuStripMakroKette.BackColor = Color.SkyBlue
            End If
            ' Rebuilds the title from the current ActDoc* fields without the extra notice text
            ' that ActivatedDoc may add.
            Me.Text = "Hallo " & BenutzerName & " !" & "     Du bist auf:  " & PcName & "     Actives Document ist:  " & ActDocName & "     " & ActDocExt
        Catch ex As Exception
            MessageBox.Show(" SolidWorksSetNothing: " & ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Busy-waits by polling Now, blocking the UI thread for the whole period and processing no
    ''' input or painting. Zero or negative seconds return at once.
    ''' </summary>
    Private Sub Wait(Seconds As Double)
        Dim SecondsOnTimer As Date
        SecondsOnTimer = Now.AddSeconds(Seconds)
        Me.Cursor = Cursors.WaitCursor
        Do Until Now > SecondsOnTimer
        Loop
        Me.Cursor = Me.DefaultCursor
    End Sub
    Private Sub MenuStripMakroKette_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles MenuStripMakroKette.ItemClicked
        Me.Cursor = Cursors.WaitCursor
        ' Released first so the next ActivatedDoc call picks up whichever document SolidWorks has
        ' active now.
        Call SolidWorksSetNothing()

        ' Unlike Load, this check ends the handler before any menu entry is dispatched.
        If Date.Now.Month > 7 And Date.Now.Year > 2023 Then
            MessageBox.Show("Expiry date: 01.08.2024. " & "'kontakt@mail.example'")
            Exit Sub
        End If


        Try
            ' TreeView vor neustart schlissen
            TreeViewMKPub = Nothing

            ' Dispatches on the clicked item's Name, so renaming a menu item in the designer
            ' silently routes it to Case Else.
            Select Case e.ClickedItem.Name
                Case "TsmMakro"
                    MakroKetteEin("TsmMakro")
                Case "TsmSldPrt"
                    MakroKetteEin("TsmSldPrt")
                Case "TsmSldAsm"
                    MakroKetteEin("TsmSldAsm")
                Case "TsmSldDrw"
                    MakroKetteEin("TsmSldDrw")
                Case "TsmAnsicht"
                    StandardGrosse(Nothing, Nothing)

                Case "TsmBasicMakros"
                    ' After the basic macros are created, the TsmMakro chain is reopened so the
                    ' new entries appear.
                    BasicMakrosErstellen()
                    '-----Makro start
                    MakroKetteEin("TsmMakro")
                Case Else
                    '------ nichts ausführen
            End Select
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ' Resets the cursor on failure as well, since the success path resets it only after
            ' the Select.
            Me.Cursor = Cursors.Default
            MessageBox.Show("MenuStripMakroKette_ItemClicked: " & ex.Message)
        End Try
    End Sub


End Class
End Namespace
