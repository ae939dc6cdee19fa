Namespace ClsPromotions

    Public Class ClsPromotion

        'The levels of a price group (SubPriceGroupID -1: all), with ActivePermission, the Activated value that the activation button sets
        Public Shared Function GetPromotionLevels(ByVal objCnn As MySqlConnection, ByVal objDB As CDBUtil, ByVal PriceGroupID As Integer, ByVal SubPriceGroupID As Integer) As DataTable
            ' @p1 is used twice, so SubPriceGroupID -1 makes the OR true for every row of the
            ' group; ActivePermission is 1 - Activated, so a row with Activated 1 gets 0, the
            ' value that turns it off.
            Return objDB.List("SELECT *, 1 - Activated AS ActivePermission FROM PromotionLevel WHERE PriceGroupID=@p0 AND (@p1=-1 OR SubPriceGroupID=@p1) ORDER BY PromotionLevelID", objCnn, PriceGroupID, SubPriceGroupID)
        End Function

        Public Shared Sub DeletePromotion(ByVal objCnn As MySqlConnection, ByVal objDB As CDBUtil, ByVal SubPriceGroupID As Integer)
            ' Removes every PromotionLevel row with this SubPriceGroupID, whatever its
            ' PriceGroupID; when no row matches, nothing changes.
            objDB.SqlExecute("DELETE FROM PromotionLevel WHERE SubPriceGroupID=@p0", objCnn, SubPriceGroupID)
        End Sub

        Public Shared Sub ActivatePromotion(ByVal objCnn As MySqlConnection, ByVal objDB As CDBUtil, ByVal SubPriceGroupID As Integer, ByVal Value As Integer)
            ' Values bind by position, so SubPriceGroupID becomes @p0 and Value becomes @p1, the
            ' reverse of their order in the SQL text.
            objDB.SqlExecute("UPDATE PromotionLevel SET Activated=@p1 WHERE SubPriceGroupID=@p0", objCnn, SubPriceGroupID, Value)
        End Sub

    End Class

End Namespace
