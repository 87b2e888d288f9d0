''' <summary>The test database of the settings file beside the tests.</summary>
Public Module TestDb
    ''' <summary>
    ''' Takes the connection string from the settings file under the start path, loaded by the
    ''' program's own clsCommDB.
    ''' </summary>
    Public Function ConnectionString() As String
        Dim obj As New clsCommDB With {.mstrPATH = ProgramDriver.StartPath}
        obj.pfc共通開始(Nothing)
        Return obj.Xml初期設定.Xmlオラクル
    End Function

    Public Sub Exec(ByVal strSQL As String)
        Using cnn As New Npgsql.NpgsqlConnection(ConnectionString())
            cnn.Open()
            Using cmd As New Npgsql.NpgsqlCommand(strSQL, cnn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Function Scalar(ByVal strSQL As String) As Object
        Using cnn As New Npgsql.NpgsqlConnection(ConnectionString())
            cnn.Open()
            Using cmd As New Npgsql.NpgsqlCommand(strSQL, cnn)
                ' Returning inside Using still disposes the command and connection; the value is
                ' the first column of the first row.
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function
End Module
