Namespace BackOfficeClass.Configuration

    Public Class CPreferences

        Public Function PropertyInfo(ByVal ID As Integer, ByVal objCnn As MySqlConnection) As DataTable
            Return New CDBUtil().List("SELECT * FROM ProgramProperty WHERE PropertyID=@p0", objCnn, ID)
        End Function

        'Returns the languages and puts into LangName one link a language: Url with its ToLangID
        Public Function GetLang(ByRef LangName As String, ByVal Style As String, ByVal Url As String, ByVal Mode As Integer, ByVal Flag As Integer, ByVal Filter As Integer, ByVal Request As HttpRequest, ByVal objCnn As MySqlConnection) As DataTable
            ' LangName is appended to and never cleared, and Style, Mode, Flag, Filter and Request
            ' go unread; with Url "p.aspx?a=1", a row with LangID 2 adds href
            ' "p.aspx?a=1&ToLangID=2".
            Dim dt As DataTable = New CDBUtil().List("SELECT LangID, LangName FROM Languages ORDER BY LangID", objCnn)
            For Each Row As DataRow In dt.Rows
                LangName &= "<a href=""" & Url & "&ToLangID=" & Row.Item("LangID").ToString & """>" & Row.Item("LangName").ToString & "</a> "
            Next
            Return dt
        End Function

    End Class

    Public Class DefaultText
    End Class

End Namespace
