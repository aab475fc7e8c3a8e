' Script class that receives application events through overrides of its base class. The events
' cover logon and logoff, view loading, changes of the current contact, company, group or
' opportunity, creation and deletion of histories and opportunities, activity creation and
' clearing, and tab loading. Every override here has an empty body, so none of these events
' triggers any action from this class.
Imports Act.Framework
Imports Act.UI
Imports Act.Shared.ComponentModel
Imports Act.Framework.Core
Imports Act.Framework.Companies

Public Class x_Script
Inherits ACTScriptBaseClass
    ''' <summary>
    ''' The constructor only forwards the framework, UI application and metadata manager to the base
    ''' class, and this class keeps no state of its own.
    ''' </summary>
    Public Sub New(ByVal ACTFwk As Act.Framework.ActFramework, ByVal ACTUI As Act.UI.ActApplication, ByVal MetadataManager As MetaDataManager)
        MyBase.New(ACTFwk, ACTUI, MetadataManager)
    End Sub

    Public Overrides Sub AfterLogon()
    End Sub
    Public Overrides Sub BeforeLogOff()
    End Sub
    Public Overrides Sub ViewLoaded()
    End Sub
    ''' <summary>
    ''' Each Changed handler receives the record that has just become current.
    ''' </summary>
    Public Overrides Sub CurrentContactChanged(ByVal Contact As Act.Framework.Contacts.Contact)
    End Sub
    Public Overrides Sub CurrentCompanyChanged(ByVal Company As Act.Framework.Companies.Company)
    End Sub
    Public Overrides Sub CurrentGroupChanged(ByVal Group As Act.Framework.Groups.Group)
    End Sub
    Public Overrides Sub CurrentOpportunityChanged(ByVal Opportunity As Act.Framework.Opportunities.Opportunity)
    End Sub
    Public Overrides Sub HistoryCreated(ByVal History As Act.Framework.Histories.History)
    End Sub
    ''' <summary>
    ''' The delete handlers take no argument, so the removed record is not passed to them.
    ''' </summary>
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
    ''' <summary>
    ''' This receives the tab page that is loading.
    ''' </summary>
    Public Overrides Sub TabLoading(ByVal Tab As ACTTabPage)
    End Sub
End Class
