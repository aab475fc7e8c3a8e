''' <summary>
''' Contract for a script object called on host application events: dedicated handlers for logon,
''' logoff and changes of the current company, contact, group or opportunity, plus a catch-all
''' handler given an EventTypes value for other events such as history, activity or view changes.
''' Every handler takes ScriptRunEventArgs.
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
        TabsLoading
        ContactChanging
        CompanyChanging
        GroupChanging
        OpportunityChanging
        CurrentOpportunityChanged
    End Enum

    Sub ACT_AfterLogon(ByVal e As ScriptRunEventArgs)
    Sub ACT_BeforeLogOff(ByVal e As ScriptRunEventArgs)
    Sub ACT_CurrentCompanyChanged(ByVal e As ScriptRunEventArgs)
    Sub ACT_CurrentContactChanged(ByVal e As ScriptRunEventArgs)
    Sub ACT_CurrentGroupChanged(ByVal e As ScriptRunEventArgs)
    Sub ACT_CurrentOpportunityChanged(ByVal e As ScriptRunEventArgs)
    Sub ACT_OtherEventOccured(ByVal EventType As IACTScript.EventTypes, ByVal e As ScriptRunEventArgs)
End Interface
