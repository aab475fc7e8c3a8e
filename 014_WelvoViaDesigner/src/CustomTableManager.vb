' Keeps a lazily built, cached list of CustomTable wrappers over the ACT framework's custom
' sub-entities, and creates and deletes those entities through the framework. CustomTables fills
' the list on first read, and only when an edition is set. It wraps just one sub-entity unless the
' MoreThanOneTable feature is present. The name indexer searches that list and, on a miss, wraps
' and caches a new table under the same one-table limit. CreateNewTable and DeleteTable both
' resolve tables through the indexer, and DeleteTable removes dependent calculations,
' relationships and screens before the entity itself.
Imports Act.Framework
Imports Act.Framework.CustomEntities
Imports Act.Framework.Database
Imports WelvoVia.Designer.Frameworks
Imports WelvoVia.Designer.Layout
Imports WelvoVia.Designer.MetaData.Globals

Public Class CustomTableManager
    Inherits ACTTableManager

#Region "Instance Variables"
    ''' <summary>
    ''' Table cache; Nothing until CustomTables is first read, then reused and edited in place by
    ''' the indexer and DeleteTable.
    ''' </summary>
    Dim _Tables As List(Of CustomTable)
#End Region

#Region "Constructors"
    Public Sub New(ByVal MetadataManager As MetadataManager)
        MyBase.New(MetadataManager)
    End Sub
#End Region

#Region "Table Collection"
    Public ReadOnly Property CustomTables() As List(Of CustomTable)
        Get
            If _Tables Is Nothing Then
                _Tables = New List(Of CustomTable)
                ' A missing, empty or "None" edition leaves the list empty, but it is still
                ' cached, so later reads return that empty list without rebuilding.
                If Not MetadataManager.Edition Is Nothing AndAlso MetadataManager.Edition <> "" AndAlso MetadataManager.Edition <> "None" Then

                    Dim SubEntities As CustomEntityDescriptor() = MetadataManager.ActFwk.CustomEntities.GetCustomSubEntities
                    For Each CSE As CustomEntityDescriptor In SubEntities
                        ' Without the feature only the first sub-entity is wrapped; for
                        ' sub-entities A, B and C the list holds just A.
                        If MetadataManager.ContainsFeature(Globals.Features.MoreThanOneTable) Then
                            Dim CT As New CustomTable(Me, CSE.Name)
                            _Tables.Add(CT)
                        ElseIf _Tables.Count = 0 Then
                            Dim CT As New CustomTable(Me, CSE.Name)
                            _Tables.Add(CT)
                        End If
                    Next
                End If


            End If
            Return _Tables
        End Get
    End Property

    Default Public ReadOnly Property CustomTable(ByVal Name As String) As CustomTable
        Get
            For Each Table As CustomTable In CustomTables
                ' Both sides go through LCase, so "Orders" and "orders" find the same table, by
                ' display name or by name.
                If LCase(Table.DisplayName) = LCase(Name) OrElse LCase(Table.Name) = LCase(Name) Then
                    Return Table
                End If
            Next

            If Not MetadataManager.Edition Is Nothing AndAlso MetadataManager.Edition = "" OrElse MetadataManager.Edition = "None" Then
                Return Nothing
            End If

            ' On a miss a new wrapper is built and cached only when several tables are allowed or
            ' none exist yet, the same limit CustomTables applies.
            If MetadataManager.ContainsFeature(Globals.Features.MoreThanOneTable) OrElse CustomTables.Count <= 0 Then
                Dim CT As New CustomTable(Me, Name)
                If CT IsNot Nothing Then
                    ' A wrapper without a Manager is not cached, and the caller gets Nothing.
                    If CT.Manager IsNot Nothing Then
                        CustomTables.Add(CT)
                        Return CT
                    Else
                        Return Nothing
                    End If
                End If
            End If

            Return Nothing

        End Get
    End Property
#End Region

#Region "Table Management Methods"
    Public Function CreateNewTable(ByVal Name As String, ByVal DisplayName As String, ByVal ParentEntities As ParentEntity) As CustomTable
        Try

            ' Uses the same one-table limit as the indexer; past it, FeatureNotAvailable is called
            ' and nothing is created.
            If MetadataManager.ContainsFeature(Globals.Features.MoreThanOneTable) OrElse CustomTables.Count <= 0 Then
                MetadataManager.ActFwk.CustomEntities.CreateCustomSubEntity(Name, DisplayName, ParentEntities, True)
                MetadataManager.ActFwk.Fields.RefreshSchema(False)
            Else
                FeatureNotAvailable()
            End If
        Catch ex As Exception
            ' Errors are logged and not rethrown, so the method still falls through to the lookup
            ' below.
            Log.WriteToLog("There was an error creating the table.", ex, Log.DiagnosticLevel.ErrorLog)
        End Try
        ' Resolves through the indexer, which finds or wraps and caches the table under Name.
        Return Me(Name)
    End Function

    Public Sub DeleteTable(ByVal Name As String)
        Dim Table As CustomTable = Me(Name)
        If Table.Relationships IsNot Nothing AndAlso Table.Relationships.Count > 0 Then

            ' Each pass takes Relationships(0), deletes its calculations and then the
            ' relationship; the pass count is fixed by the count read at the start.
            For k As Integer = 0 To Table.Relationships.Count - 1
                Dim rel As Relationship = Table.Relationships(0)

                ' Walks calculations from the end so deleting one does not shift the indexes still
                ' to be visited.
                For x As Integer = MetadataManager.Calculations.Count - 1 To 0 Step -1
                    Dim calc As Calculation = MetadataManager.Calculations(x)
                    If calc.Relationship.RelationshipName = rel.RelationshipName Then
                        MetadataManager.DeleteCalculation(calc)
                    End If

                Next

                MetadataManager.DeleteRelationship(rel)
            Next
        End If
        If Table.Screens IsNot Nothing AndAlso Table.Screens.Count > 0 Then
            For Each s As Screen In Table.Screens
                MetadataManager.LayoutManager.RemoveScreen(s)
            Next
        End If
        Dim CEDesc As CustomEntityDescriptor = GetCustomEntityDescriptor(Name)
        Try
            MetadataManager.ActFwk.CustomEntities.DeleteCustomEntity(CEDesc)
        Catch ex As Exception
            ' The known DeleteEntity failure is only logged; any other failure is logged and also
            ' shown to the user.
            If ex.Message.Contains("Failed to execute 'DeleteEntity'") Then
                Log.WriteToLog("ACT! was unable to delete the table due to an internal error.  This issue can usually be resolved by detaching your database and reattaching it by opening the ADF file.  Please contact your ACT! Administrator.", ex, Log.DiagnosticLevel.ErrorLog)
            Else
                Log.WriteToLog("Error deleting table", ex, Log.DiagnosticLevel.ErrorLog)
                MsgBox("There was an issue deleting the table.  Usually this means that the table was properly deleted, however there was a problem afterward.  Restart ACT! to complete the delete procedure.")
            End If
        Finally
            ' Runs whether or not the delete succeeded, so the table always leaves the cache.
            CustomTables.Remove(CustomTable(Name))
        End Try
    End Sub

    Public Function GetCustomEntityDescriptor(ByVal Name As String) As Act.Framework.CustomEntities.CustomEntityDescriptor
        ' Without a framework there is nothing to query, so Nothing is returned.
        If MetadataManager.ActFwk IsNot Nothing Then
            Return MetadataManager.ActFwk.CustomEntities.GetCustomEntityDescriptor(Name)
        End If
        Return Nothing
    End Function
    Public Function GetCustomEntityManager(ByVal Descriptor As CustomEntityDescriptor) As CustomEntityManager(Of CustomSubEntity)
        ' A Nothing descriptor returns Nothing instead of calling the framework.
        If Descriptor Is Nothing Then
            Return Nothing
        End If
        Return MetadataManager.ActFwk.CustomEntities.GetSubEntityManager(Of CustomSubEntity)(Descriptor)
    End Function
#End Region


End Class
