Imports System.Data.SQLite
Imports System.Reflection
Imports NestSw
Imports SolidWorks.Interop.sldworks

''' <summary>
''' What the tests share: a fresh working directory with the database the program's start makes,
''' SQL on it, the real form and its private members, and answers to its modal boxes.
''' </summary>
Public Module TestSupport
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    ''' <summary>A new working directory whose NestSwData.db is made by the program's start code.</summary>
    Public Sub NewWorkDir()
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "nestsw-" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Environment.CurrentDirectory = dir
        GetType(FormNest01).Assembly.GetType("My.MyApplication").GetMethod("CreateDatabase", Flags).Invoke(Nothing, Nothing)
    End Sub

    ''' <summary>A new settings object of the program (late-bound: the class is Friend), as after a restart.</summary>
    Public Function NewSettings() As Object
        Return Activator.CreateInstance(GetType(FormNest01).Assembly.GetType("My.MySettings"), True)
    End Function

    Public Function Sql(query As String, ParamArray values() As Object) As List(Of Object())
        Dim rows As New List(Of Object())
        Using connection As New SQLiteConnection("Data Source=NestSwData.db;Version=3"), command As New SQLiteCommand(query, connection)
            For i = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & i, values(i))
            Next
            connection.Open()
            Using reader = command.ExecuteReader()
                While reader.Read()
                    Dim row(reader.FieldCount - 1) As Object
                    reader.GetValues(row)
                    rows.Add(row)
                End While
            End Using
        End Using
        Return rows
    End Function

    ''' <summary>A chain row as the program names it ("MakroKette ID"); returns that name.</summary>
    Public Function AddChain(text As String, prt As String, asm As String, drw As String, Optional nutzung As Integer = 0) As String
        Dim id = CLng(Sql("INSERT INTO tblMakroKette (MakroKetteName, MakroKetteText, SldPrt, SldAsm, SldDrw, Nutzung) VALUES ('', @p0, @p1, @p2, @p3, @p4); SELECT last_insert_rowid();", text, prt, asm, drw, nutzung)(0)(0))
        Sql("UPDATE tblMakroKette SET MakroKetteName = 'MakroKette ' || ID WHERE ID = @p0", id)
        Return "MakroKette " & id
    End Function

    ''' <summary>A command of a chain with its option rows "Label÷Value÷Third"; returns its MacCom.</summary>
    Public Function AddCommand(chain As String, command As String, sort As Integer, ParamArray options() As String) As String
        Dim id = CLng(Sql("INSERT INTO tblMakroKetteCommand (MakroKetteName, CommandName, MacCom, Sort) VALUES (@p0, @p1, '', @p2); SELECT last_insert_rowid();", chain, command, sort)(0)(0))
        Dim macCom = chain & "÷" & command & "÷" & id
        Sql("UPDATE tblMakroKetteCommand SET MacCom = @p0 WHERE ID = @p1", macCom, id)
        For Each opt In options
            Dim parts = opt.Split("÷"c)
            Sql("INSERT INTO tblMakroKetteCommandEnum (MaccComm, Enum, EnumWert, EnumBool) VALUES (@p0, @p1, @p2, @p3)", macCom, parts(0), parts(1), parts(2))
        Next
        Return macCom
    End Function

    ''' <summary>Makes doc the one open and active document of the CAD stand-in.</summary>
    Public Sub Activate(doc As IModelDoc2)
        ISldWorks.Documents.Clear()
        Dim app As New SldWorks With {.ActiveDoc = doc}
    End Sub

    ''' <summary>
    ''' Runs one command as NeuMakroKette_Code does behind its expiry check: the command and its
    ''' options stored in the database, ActivatedDoc, for drawing commands GetViewsArray with the
    ''' command's Bereich ("" without one), then the command's Sub with the option arrays read by
    ''' ArrayFillAlles. Returns the log.
    ''' </summary>
    Public Function RunCommand(form As FormNest01, doc As IModelDoc2, subName As String, command As String, ParamArray options() As String) As List(Of String)
        Activate(doc)
        Dim macCom = AddCommand(AddChain(command, "Yes", "Yes", "Yes"), command, 5, options)
        Dim log = CType(GetField(form, "lstNestSw"), ListBox)
        CallPrivate(form, "ActivatedDoc", log)
        Dim read = Function(column As String) CallPrivate(form, "ArrayFillAlles", "Data Source=NestSwData.db;Version=3", "tblMakroKetteCommandEnum", column, "MaccComm", macCom, "-x-", "-x-", "ID")
        Dim names = read("Enum"), values = read("EnumWert"), thirds = read("EnumBool")
        If doc.GetType = 3 AndAlso Not {"Eigenschaften", "EigenschaftenAusTabelle", "StueckListeEin"}.Contains(subName) Then
            Dim bereich = options.Select(Function(o) o.Split("÷"c)).Where(Function(o) o(0) = "Bereich").Select(Function(o) o(1)).FirstOrDefault
            CallPrivate(form, "GetViewsArray", If(bereich, ""))
        End If
        CallPrivate(form, subName, names, values, thirds)
        Return log.Items.Cast(Of Object).Select(Function(i) CStr(i)).ToList
    End Function

    ''' <summary>
    ''' A drawing of the part Welle (configuration "Standard"): sheet Blatt1 (A3, 1:10, current)
    ''' with the views Ansicht1, Ansicht2 and the hidden Ansicht3, and sheet Blatt2 with Ansicht4.
    ''' </summary>
    Public Function NewDrawing() As IDrawingDoc
        Dim part As New ModelDoc2("C:\Konstruktion\Welle.SLDPRT", 1)
        Dim config As New Configuration(part, "Standard")
        Dim drawing As New IDrawingDoc("C:\Konstruktion\Welle.SLDDRW")
        Dim sheet1 As New ISheet(drawing, "Blatt1")
        sheet1.SetProperties2(8, 8, 1, 10, True, 0, 0, True)
        Dim sheet2 As New ISheet(drawing, "Blatt2")
        For Each view In {New IView(sheet1, "Ansicht1"), New IView(sheet1, "Ansicht2"), New IView(sheet1, "Ansicht3") With {.Visible = False}, New IView(sheet2, "Ansicht4")}
            view.ReferencedDocument = part
            view.ReferencedConfiguration = "Standard"
            view.ScaleRatio = New Double() {1, 10}
        Next
        Return drawing
    End Function

    ''' <summary>Raises a control's event through its protected On... method, as a user's action does.</summary>
    Public Sub Raise(control As Control, handler As String)
        GetType(Control).GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, {EventArgs.Empty})
    End Sub

    ''' <summary>An item of a chain button's menu, clicked for that chain (as the right click sets it).</summary>
    Public Sub ChainMenu(form As FormNest01, chain As String, item As String)
        SetField(form, "MakroKetteNamePub", chain)
        CallPrivate(form, "ContextMenuMakroKette_ItemClicked", Nothing, New ToolStripItemClickedEventArgs(New ToolStripMenuItem(item)))
    End Sub

    Public Function CallPrivate(target As Object, name As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, Flags).Invoke(target, args)
    End Function

    Public Function GetField(target As Object, name As String) As Object
        Dim field = target.GetType().GetField(name, Flags)
        Return If(field IsNot Nothing, field.GetValue(target), target.GetType().GetProperty(name, Flags).GetValue(target))
    End Function

    Public Sub SetField(target As Object, name As String, value As Object)
        target.GetType().GetField(name, Flags).SetValue(target, value)
    End Sub

    ''' <summary>The real main form, loaded and shown; the boxes Load shows are answered OK.</summary>
    Public Function ShowForm(Optional answers As ModalAnswers = Nothing) As FormNest01
        Dim form As New FormNest01
        Using own = If(answers Is Nothing, New ModalAnswers, Nothing)
            form.Show()
            Application.DoEvents()
        End Using
        Return form
    End Function

End Module

''' <summary>
''' Answers the modal message boxes shown while it lives, in order, with the given results (OK
''' when they run out), and keeps their texts.
''' </summary>
Public Class ModalAnswers
    Implements IDisposable
    Public ReadOnly Texts As New List(Of String)
    Private ReadOnly Answers As Queue(Of DialogResult)
    Private WithEvents Clock As New Timer With {.Interval = 30}

    Public Sub New(ParamArray answers() As DialogResult)
        Me.Answers = New Queue(Of DialogResult)(answers)
        Clock.Start()
    End Sub

    Private Sub Clock_Tick(sender As Object, e As EventArgs) Handles Clock.Tick
        For Each box In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible).ToList
            Texts.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(box)))
            box.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Clock.Stop()
        Clock.Dispose()
    End Sub
End Class
