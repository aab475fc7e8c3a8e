''' <summary>
''' Receives script callbacks from the host application. The constructor hands the framework, UI and
''' metadata manager to the base class. The host then calls the overrides around logon and logoff,
''' view loading, and tab loading. It also calls them when the current contact, company, group or
''' opportunity changes, with a Changing call before and a Changed call after, and when histories,
''' opportunities and activities are created, deleted or cleared. Every override here has an empty
''' body, so each event is received but has no effect.
''' </summary>
Public Class ACT_Script_Script
    Inherits ACTScriptBaseClass

#Region "IScript implementation"

    Public Overrides Sub AfterLogon()

    End Sub

    Public Overrides Sub BeforeLogOff()

    End Sub

    Public Overrides Sub ViewLoaded()

    End Sub

    Public Overrides Sub CurrentContactChanging(ByVal Contact As Act.Framework.Contacts.Contact)

    End Sub

    Public Overrides Sub CurrentContactChanged(ByVal Contact As Act.Framework.Contacts.Contact)

    End Sub

    Public Overrides Sub CurrentCompanyChanging(ByVal Company As Act.Framework.Companies.Company)

    End Sub

    Public Overrides Sub CurrentCompanyChanged(ByVal Company As Act.Framework.Companies.Company)

    End Sub

    Public Overrides Sub CurrentGroupChanging(ByVal [Group] As Act.Framework.Groups.Group)

    End Sub

    Public Overrides Sub CurrentGroupChanged(ByVal [Group] As Act.Framework.Groups.Group)

    End Sub

    Public Overrides Sub CurrentOpportunityChanging(ByVal Opportunity As Act.Framework.Opportunities.Opportunity)

    End Sub

    Public Overrides Sub CurrentOpportunityChanged(ByVal Opportunity As Act.Framework.Opportunities.Opportunity)

    End Sub

    Public Overrides Sub HistoryCreated(ByVal History As Act.Framework.Histories.History)

    End Sub

    Public Overrides Sub HistoryDeleted()

    End Sub

    Public Overrides Sub OpportunityCreated(ByVal Opportunity As Act.Framework.Opportunities.Opportunity)

    End Sub

    Public Overrides Sub OpportunityDeleted()

    End Sub

    Public Overrides Sub ActivityCreated(ByVal Activity As Act.Framework.Activities.IActivity)

    End Sub

    Public Overrides Sub ActivityCleared(ByVal Activity As Act.Framework.Activities.IActivity)

    End Sub

    Public Overrides Sub TabLoading(Tab As ACTTabPage)

    End Sub

#End Region

#Region " Ctors "

    Public Sub New(ByVal ACTFwk As Act.Framework.ActFramework, ByVal ACTUI As Act.UI.ActApplication, ByVal MetadataManager As MetaDataManager)
        ' The class keeps no fields of its own; the three objects go only to the base constructor.
        MyBase.New(ACTFwk, ACTUI, MetadataManager)

    End Sub

#End Region

End Class
