Imports System.Data
Imports System.Data.SqlClient

''' <summary>The scripts in the database, through SqlClient and the SQL Server stand-in (SQL, which ./test sets, names it).</summary>
Public Module Scripts
    Public Function Query(sql As String, ParamArray parameters As SqlParameter()) As DataTable
        Using connection As New SqlConnection(Environment.GetEnvironmentVariable("SQL")), command As New SqlCommand(sql, connection)
            command.Parameters.AddRange(parameters)
            Dim table As New DataTable()
            connection.Open()
            table.Load(command.ExecuteReader())
            Return table
        End Using
    End Function

    ''' <summary>
    ''' Replaces the scripts with these, by name; every third one (the first, the fourth ...) is inbuilt. Saved grid
    ''' layouts go too.
    ''' </summary>
    Public Sub Reset(ParamArray names As String())
        Query("DELETE FROM GridLayouts; DELETE FROM ResetScripts")
        For index = 0 To names.Length - 1
            Query("INSERT INTO ResetScripts (ScriptName, ScriptDescription, Author, UpdatedBy, LastUpdated, UsageCount, Inbuilt, ScriptBody, DefaultScriptBody) " &
                  "VALUES (@Name, @Description, @Author, 'admin', @LastUpdated, @UsageCount, @Inbuilt, 'changed', 'default')",
                  New SqlParameter("@Name", names(index)), New SqlParameter("@Description", "Resets " & names(index)),
                  New SqlParameter("@Author", "author" & index), New SqlParameter("@LastUpdated", New DateTime(2026, 3, 4, 5, 6, index)),
                  New SqlParameter("@UsageCount", index), New SqlParameter("@Inbuilt", index Mod 3 = 0))
        Next
    End Sub

    Public Function IdOf(name As String) As Integer
        Return CInt(Query("SELECT ScriptID FROM ResetScripts WHERE ScriptName = @Name", New SqlParameter("@Name", name)).Rows(0)(0))
    End Function

    ''' <summary>Scripts "Script 01", "Script 02" ... up to count.</summary>
    Public Sub Reset(count As Integer)
        Reset(Enumerable.Range(1, count).Select(Function(number) "Script " & number.ToString("00")).ToArray())
    End Sub
End Module
