Imports System.Xml
Imports Act.Framework
Imports Act.Framework.Lookups

Namespace Global.Act.WelvoVia.QueryFramework

    ''' <summary>
    ''' The lookup criteria of the query components: read back from the text that SaveLookupCriteria
    ''' wrote, and with their relative dates turned into dates before a lookup runs.
    ''' </summary>
    Public Class Query

        ''' <summary>
        ''' Rebuilds the criteria from the saved lookup text; whatever comes before its first "&lt;"
        ''' (the byte-order mark) is skipped.
        ''' </summary>
        Public Shared Function LoadFromXML(ByVal ACTApp As ActFramework, ByVal XML As String) As Criteria()
            Dim Result As New List(Of Criteria)
            Dim Doc As New XmlDocument
            Doc.LoadXml(XML.Substring(XML.IndexOf("<")))
            For Each Line As XmlElement In Doc.DocumentElement.SelectNodes("Criteria")
                Dim Entity As Act.Framework.MetaData.Entity = ACTApp.Lookups.GetEntityByName(Line.GetAttribute("Entity"))
                Dim Column As CriteriaColumn = Nothing
                For Each c As CriteriaColumn In ACTApp.Lookups.GetColumnsByEntity(Entity)
                    If c.DisplayName = Line.GetAttribute("Column") Then Column = c
                Next
                Dim Value As Object = Line.GetAttribute("Value")
                If Line.GetAttribute("ValueType") = "ValueEnum" Then Value = [Enum].Parse(GetType(ValueEnum), Value)
                Result.Add(New Criteria([Enum].Parse(GetType(LogicalOperator), Line.GetAttribute("LogicalOperator")), CByte(Line.GetAttribute("LeftParentheses")), CByte(Line.GetAttribute("RightParentheses")),
                                        Column, [Enum].Parse(GetType(OperatorEnum), Line.GetAttribute("Operator")), Value))
            Next
            Return Result.ToArray
        End Function

        ''' <summary>
        ''' A copy of the criteria in which each relative date (Today, Last 30 Days...) is the date
        ''' it stands for today; the other criteria are the same objects.
        ''' </summary>
        Public Shared Function GetRealDates(ByVal Criteria As Criteria()) As Criteria()
            Dim Result(Criteria.Length - 1) As Criteria
            For i As Integer = 0 To Criteria.Length - 1
                Dim c As Criteria = Criteria(i)
                If TypeOf c.Value Is ValueEnum Then
                    Dim Words As String = c.Value.ToString.Replace("_", " ")
                    ' The end of a range counts to the end of its day.
                    Dim RealDate As Date = Global.WelvoVia.Globals.GetDateFromString(Words, c.Operator <> OperatorEnum.OnOrBefore)
                    c = New Criteria(c.LogicalOperator, c.LeftParentheses, c.RightParentheses, c.Column, c.Operator, RealDate)
                End If
                Result(i) = c
            Next
            Return Result
        End Function

    End Class

End Namespace
