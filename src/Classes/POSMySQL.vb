Namespace POSMySQL.POSControl

    Public Class CDBUtil

        Public Function EstablishConnection() As MySqlConnection
            ' The connection is opened before it is returned, so the caller gets it open and owns
            ' closing it; if there is no "POSMySQL" entry, ConnectionStrings returns Nothing and
            ' this line throws.
            Dim objCnn As New MySqlConnection(ConfigurationManager.ConnectionStrings("POSMySQL").ConnectionString)
            objCnn.Open()
            Return objCnn
        End Function

        'Runs SQL whose values are the parameters @p0, @p1, ... and returns its rows
        Public Function List(ByVal SQL As String, ByVal objCnn As MySqlConnection, ByVal ParamArray Values() As Object) As DataTable
            Dim dt As New DataTable
            ' If objCnn is closed, Fill opens it and closes it again afterwards; an already open
            ' connection is left open.
            Dim Adapter As New MySqlDataAdapter(NewCommand(SQL, objCnn, Values))
            Adapter.Fill(dt)
            Return dt
        End Function

        Public Function SqlExecute(ByVal SQL As String, ByVal objCnn As MySqlConnection, ByVal ParamArray Values() As Object) As Integer
            ' Unlike List, this needs objCnn to be open already; it returns the number of affected
            ' rows.
            Return NewCommand(SQL, objCnn, Values).ExecuteNonQuery()
        End Function

        Private Function NewCommand(ByVal SQL As String, ByVal objCnn As MySqlConnection, ByVal Values() As Object) As MySqlCommand
            Dim Command As New MySqlCommand(SQL, objCnn)
            ' Each value is named "@p" plus its index, so Values(0) is @p0; the SQL may use one
            ' name several times, as GetPromotionLevels does with @p1.
            For i As Integer = 0 To Values.Length - 1
                Command.Parameters.AddWithValue("@p" & i, Values(i))
            Next
            Return Command
        End Function

    End Class

    Public Class CCategory
    End Class

End Namespace

Namespace POSMySQL.GlobalFunctions

    Public Class UtilityFunction

        Public Function GetCultureByLangID(ByVal LangID As Integer, ByVal objCnn As MySqlConnection) As String
            Dim dt As DataTable = New CDBUtil().List("SELECT Culture FROM Languages WHERE LangID=@p0", objCnn, LangID)
            ' Only the first row is read; an unknown LangID leaves the table empty so Rows(0)
            ' throws, and a NULL Culture makes CStr throw.
            Return CStr(dt.Rows(0).Item("Culture"))
        End Function

    End Class

    Public Class FormatText
    End Class

    Public Class MyDateTime
    End Class

End Namespace
