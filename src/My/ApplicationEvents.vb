Imports System.Data.SQLite

Namespace My

    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            CreateDatabase()
        End Sub

        ''' <summary>
        ''' Creates NestSwData.db in the working directory from the shipped schema when it is missing.
        ''' </summary>
        Friend Shared Sub CreateDatabase()
            If IO.File.Exists("NestSwData.db") Then Exit Sub
            Using connection As New SQLiteConnection("Data Source=NestSwData.db;Version=3"), command As New SQLiteCommand(IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "NestSwData.sql")), connection)
                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Sub
    End Class
End Namespace
