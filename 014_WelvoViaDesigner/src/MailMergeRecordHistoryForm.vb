''' <summary>Asks whether to record a history of the merged document sent, and its regarding text.</summary>
Public Class MailMergeRecordHistoryForm

    ''' <summary>The name (without folder or extension) the merged document is attached under.</summary>
    Public ReadOnly Property Filename As String
        Get
            Return txtFilename.Text
        End Get
    End Property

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
