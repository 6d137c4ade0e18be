Imports System.Data.SQLite
Imports System.Reflection
Imports NestSw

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
