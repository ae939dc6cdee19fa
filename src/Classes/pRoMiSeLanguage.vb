Namespace pRoMiSeLanguage

    Public Class Language_Data
        Public Property Lang As String
    End Class

    Public Class pRoMiSeLanguage

        'The texts of one group of a page in one language, in the order of the file; ItemID -1 takes all items of the group
        Public Shared Function ListLangInfo(ByVal PageID As Integer, ByVal GroupID As Integer, ByVal ItemID As Integer, ByVal LangID As Integer, ByVal Path As String) As List(Of Language_Data)
            Dim Texts As New List(Of Language_Data)
            Dim Doc As New Xml.XmlDocument
            Using Stream As IO.FileStream = IO.File.OpenRead(Path)
                Doc.Load(Stream)
            End Using
            Dim Query As String = "//Item[@PageID=" & PageID & " and @GroupID=" & GroupID & If(ItemID = -1, "", " and @ItemID=" & ItemID) & "]/lang" & LangID
            For Each Node As Xml.XmlNode In Doc.SelectNodes(Query)
                Texts.Add(New Language_Data With {.Lang = Node.InnerText})
            Next
            Return Texts
        End Function

    End Class

End Namespace
