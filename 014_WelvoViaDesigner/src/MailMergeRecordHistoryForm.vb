''' <summary>Asks whether to record a history of the merged document sent, and its regarding text.</summary>
Public Class MailMergeRecordHistoryForm

    Public Property Filename As String

    Public ReadOnly Property RecordHistory As Boolean
        Get
            Return chkRecordHistory.Checked
        End Get
    End Property

    Public ReadOnly Property Regarding As String
        Get
            Return txtRegarding.Text
        End Get
    End Property
End Class
