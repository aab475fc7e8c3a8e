''' <summary>
''' Declares the handlers an ACT script exposes for logon, logoff and current contact, company,
''' group and opportunity changes. EventTypes names the remaining history, opportunity, activity,
''' view and tab events, which go to ACT_OtherEventOccured.
''' </summary>
Public Interface IACTScript

    Enum EventTypes
        Other
        HistoryCreated
        HistoryDeleted
        OpportunityCreated
        OpportunityDeleted
        ActivityCreated
        ActivityCleared
        ViewLoaded
        TabLoading
    End Enum

#Region "Methods"
    Sub ACT_AfterLogon(ByVal e As ScriptRunEventArgs)

    Sub ACT_BeforeLogOff(ByVal e As ScriptRunEventArgs)

    Sub ACT_CurrentContactChanged(ByVal e As ScriptRunEventArgs)

    Sub ACT_CurrentCompanyChanged(ByVal e As ScriptRunEventArgs)

    Sub ACT_CurrentGroupChanged(ByVal e As ScriptRunEventArgs)

    Sub ACT_CurrentOpportunityChanged(ByVal e As ScriptRunEventArgs)

    Sub ACT_OtherEventOccured(ByVal EventType As EventTypes, ByVal e As ScriptRunEventArgs)

#End Region
End Interface
