Imports Act.Framework

''' <summary>
''' Query access to the ACT! database: runs SQL through the framework's session, as ACTDB does.
''' </summary>
Public Class OLEDB
    Private _ActFwk As ActFramework

    Public Property ActFwk() As ActFramework
        Get
            Return _ActFwk
        End Get
        Set(ByVal value As ActFramework)
            _ActFwk = value
        End Set
    End Property

    ''' <summary>
    ''' Runs a SELECT and returns its rows. A column the reporting views lack raises
    ''' UndefinedColumnNameException, which the maintenance procedures can mend.
    ''' </summary>
    Public Function GetData(ByVal SQL As String) As DataTable
        Dim acdb As New ACTDB(ActFwk)
        Dim ds As New DataSet
        Try
            acdb.CommandProcessor.Execute(acdb.CommandLoader.ConnectionString, SQL, "Results", ds)
        Catch ex As Exception
            If ex.Message.StartsWith("Invalid column name") Then Throw New UndefinedColumnNameException(ex.Message, ex)
            Throw
        End Try
        Return ds.Tables("Results")
    End Function

    ''' <summary>
    ''' The row's value in the column as text; "" for a null.
    ''' </summary>
    Public Function GetValue(ByVal row As DataRow, ByVal column As String) As String
        If row.IsNull(column) Then Return ""
        Return CStr(row(column))
    End Function
End Class
