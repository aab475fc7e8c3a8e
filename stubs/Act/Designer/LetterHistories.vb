' Stand-in for ACT!'s history manager (Act.Framework.Histories): the records it finds by ID (such as
' the history CreateHistory makes for the Designer's "Letter Sent" histories) are read with their
' history type, as its lists are.
Namespace Act.Framework.Histories

    Partial Public Class HistoryManager
        Friend Overrides Function NewQuery() As EntityQuery
            Return New EntityQuery(Framework, From, "TBL_HISTORY", "H1.HISTORYID", GetFieldDescriptors)
        End Function
    End Class

End Namespace
