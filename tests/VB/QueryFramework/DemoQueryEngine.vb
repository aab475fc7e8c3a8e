Imports System.IO
Imports Act.Framework
Imports Act.WelvoVia.QueryFramework

''' <summary>
''' A fresh copy of the ACT! stand-in's demo database for one test class, logged on as Admin, with a
''' query engine over it and helpers that build query lines the way the AdvancedQuery dialog does.
''' </summary>
Public Class DemoQueryEngine
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "actdemo-" & Guid.NewGuid.ToString("N"))
    Public ReadOnly ActFwk As New ActFramework
    Public ReadOnly Engine As QueryEngine

    Public Sub New()
        ActFwk.LogOn(MakeDemo.Build(Folder), "Admin", "admin")
        Engine = New QueryEngine(ActFwk)
    End Sub

    Public Function Query(ByVal SQL As String, ByVal ParamArray Lines() As QueryItem) As QueryItemsList
        Dim list As New QueryItemsList
        list.BaseQuery = New BaseQuery With {.Name = "Test", .QuerySQL = SQL, .FinalSQL = SQL}
        For Each item As QueryItem In Lines
            list.Add(item)
        Next
        Return list
    End Function

    Public Function Line(ByVal View As String, ByVal FieldName As String, ByVal OperatorName As String, ByVal Value As String, Optional ByVal NextOperation As String = "AND") As QueryItem
        Dim t As Table = Engine.TableController.GetTable(View)
        Return New QueryItem With {.Table = New QueryTable With {.Table = t, .TableAlias = View}, .Field = t.GetField(FieldName),
                                   .Operator = Engine.Operators.Find(Function(o) o.Name = OperatorName), .Value = Value, .NextOperation = NextOperation}
    End Function

    ''' <summary>Builds and runs the query; returns one column of the results, sorted and joined.</summary>
    Public Function Run(ByVal Query As QueryItemsList, ByVal Column As String) As String
        Dim values As New List(Of String)
        For Each row As DataRow In Engine.ExecuteSQL(Engine.BuildSQLFromQueryItems(Query)).Rows
            values.Add(CStr(row(Column)))
        Next
        values.Sort()
        Return String.Join(", ", values)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ActFwk.LogOff()
        Directory.Delete(Folder, True)
    End Sub
End Class
