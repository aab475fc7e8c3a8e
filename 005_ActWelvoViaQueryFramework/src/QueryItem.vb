Imports System.Text

''' <summary>
''' Represents individual conditions in the query
''' </summary>
Public Class QueryItem
    ''' <summary>
    ''' Stored for callers only; neither IsValid nor SQL reads it.
    ''' </summary>
    Private _Index As Integer
    ''' <summary>
    ''' Gets or sets a index to identify the position of the item in the query
    ''' </summary>
    Public Property [Index]() As Integer
        Get
            Return _Index
        End Get
        Set(ByVal value As Integer)
            _Index = value
        End Set
    End Property

    ''' <summary>
    ''' Supplies the TableAlias handed to the operator's Clause; while it is Nothing, IsValid
    ''' returns False and SQL returns an empty string.
    ''' </summary>
    Private _Table As QueryTable
    ''' <summary>
    ''' Gets or sets the Table property
    ''' </summary>
    Public Property Table() As QueryTable
        Get
            Return _Table
        End Get
        Set(ByVal value As QueryTable)
            _Table = value
        End Set
    End Property

    ''' <summary>
    ''' Its ActDataType decides whether Value is treated as a date, and its FunctionColumn is the
    ''' column expression passed to Clause.
    ''' </summary>
    Private _Field As Field
    ''' <summary>
    ''' Gets or sets the field
    ''' </summary>
    Public Property Field() As Field
        Get
            Return _Field
        End Get
        Set(ByVal value As Field)
            _Field = value
        End Set
    End Property

    ''' <summary>
    ''' Produces the condition text itself through Clause(alias, column, value); like Table and
    ''' Field, it must be set before SQL returns anything.
    ''' </summary>
    Private _Operator As QueryOperator
    ''' <summary>
    ''' Gets or sets the operator to be used by this condition
    ''' </summary>
    Public Property [Operator]() As QueryOperator
        Get
            Return _Operator
        End Get
        Set(ByVal value As QueryOperator)
            _Operator = value
        End Set
    End Property

    ''' <summary>
    ''' Raw text handed to the operator's Clause; for date-type fields, non-numeric text is first
    ''' resolved by GetDateFromString.
    ''' </summary>
    Private _Value As String = ""
    ''' <summary>
    ''' Gets or sets the value
    ''' </summary>
    Public Property Value() As String
        Get
            Return _Value
        End Get
        Set(ByVal value As String)
            _Value = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to AND; the SQL property never appends it, so joining this item to the next one is
    ''' left to the code that combines items.
    ''' </summary>
    Private _NextOperation As String = "AND"
    ''' <summary>
    ''' Gets or sets the next operation to be performed if there is more than 1 condition specified in the query
    ''' </summary>
    Public Property NextOperation() As String
        Get
            Return _NextOperation
        End Get
        Set(ByVal value As String)
            ' Upper-casing first means "or" is accepted and stored as "OR"; any other word throws
            ' and the previous value is kept.
            value = UCase(value)
            If value = "AND" OrElse value = "OR" Then
                _NextOperation = value
            Else
                Throw New ArgumentException("This must be AND or OR")
            End If
        End Set
    End Property

    Private _LParenthesis As String = ""
    ''' <summary>
    ''' Gets or sets the left parenthesis
    ''' </summary>
    Public Property LParenthesis() As String
        Get
            Return _LParenthesis
        End Get
        Set(ByVal value As String)
            ' Every character must be "(", so "((" is accepted but "( " throws; an empty string
            ' passes the loop and clears the parentheses.
            For Each c As Char In value
                If c <> "(" Then
                    Throw New ArgumentException("You must type one or more left parenthesis.")
                End If
            Next
            _LParenthesis = value
        End Set
    End Property

    Private _RParenthesis As String = ""
    ''' <summary>
    ''' Gets or sets the right parenthesis
    ''' </summary>
    Public Property RParenthesis() As String
        Get
            Return _RParenthesis
        End Get
        Set(ByVal value As String)
            ' Same check as LParenthesis, but only ")" characters are allowed.
            For Each c As Char In value
                If c <> ")" Then
                    Throw New ArgumentException("You must type one or more right parenthesis.")
                End If
            Next
            _RParenthesis = value
        End Set
    End Property

    ''' <summary>
    ''' When True, SQL writes " NOT " after LParenthesis and before the parenthesised clause.
    ''' </summary>
    Private _Not As Boolean = False
    ''' <summary>
    ''' Gets or set NOT
    ''' </summary>
    Public Property [Not]() As Boolean
        Get
            Return _Not
        End Get
        Set(ByVal value As Boolean)
            _Not = value
        End Set
    End Property

    ''' <summary>
    ''' Returns true if the item is valid
    ''' </summary>
    Public Function IsValid() As Boolean
        ' Checks the same three references that SQL needs; Value is not checked, so an item with
        ' an empty value still counts as valid.
        If Me.Table Is Nothing OrElse Me.Field Is Nothing OrElse Me.Operator Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Gets the SQL for this condition
    ''' </summary>
    Public ReadOnly Property SQL() As String
        Get
            If Me.Table IsNot Nothing AndAlso Me.Field IsNot Nothing AndAlso Me.Operator IsNot Nothing Then
                ' A numeric value on a date field is passed through untouched; other text becomes
                ' a Date and is implicitly turned back into text in the current culture's format
                ' before Clause receives it.
                Dim s As String = Value
                If Me.Field.ActDataType = "Date" OrElse Me.Field.ActDataType = "Date Time" OrElse Me.Field.ActDataType = "Time" OrElse Me.Field.ActDataType = "Datetime" Then
                    If Not IsNumeric(s) Then
                        s = GetDateFromString(Value)
                    End If
                End If

                ' Example: LParenthesis "(", Not True, clause C and RParenthesis "" give "( NOT
                ' (C)".
                Dim sb As New StringBuilder
                sb.Append(LParenthesis)
                If [Not] Then
                    sb.Append(" NOT ")
                End If
                sb.Append("(")
                sb.Append(Me.Operator.Clause(Me.Table.TableAlias, Me.Field.FunctionColumn, s))
                sb.Append(")")
                sb.Append(RParenthesis)
                Return sb.ToString()
            Else
                ' An incomplete item yields an empty string instead of throwing.
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Accepts a keyword such as "Today" or a parseable date, optionally followed by "+n" or "-n"
    ''' and an optional "bd" suffix for business days, as in "Today + 3bd". The base is resolved
    ''' first and the offset is applied afterwards. Any failure gives Now.
    ''' </summary>
    Public Shared Function GetDateFromString(ByVal d As String, Optional ByVal UseBeginningOfDay As Boolean = True) As Date
        Dim originalD As String = d
        Dim op As String = ""
        Dim amount As String = ""
        Dim [option] As String = ""
        ' "+" splits at its first occurrence. "-" splits at its last occurrence, and only when the
        ' whole string is not already a date, so a date written with hyphens stays intact; "Last
        ' Week - 2" gives base "Last Week" and amount "2".
        If d.Contains("+") OrElse d.Contains("-") Then
            If d.Contains("+") Then
                d = Trim(originalD.Substring(0, originalD.IndexOf("+")))
                op = "+"
                amount = Trim(originalD.Substring(originalD.IndexOf("+") + 1)).ToLower
            ElseIf d.Contains("-") AndAlso Not IsDate(originalD) Then
                d = Trim(originalD.Substring(0, originalD.LastIndexOf("-")))
                op = "-"
                amount = Trim(originalD.Substring(originalD.LastIndexOf("-") + 1)).ToLower
            End If

            ' "bd" is removed wherever it appears, so "3bd" becomes amount "3" with option "bd".
            If Not String.IsNullOrEmpty(amount) Then
                If amount.Contains("bd") Then
                    [option] = "bd"
                    amount = Trim(amount.Replace("bd", ""))
                End If
            End If

            ' A missing or non-numeric amount, including the unsplit hyphenated-date case where
            ' amount stays empty, undoes the split, and the whole original text is resolved as the
            ' base.
            If Not IsNumeric(amount) Then
                d = originalD
                op = ""
                amount = ""
                [option] = ""
            End If
        End If

        Try
            Dim result As Date
            ' Keywords that start a range land on 00:00:00, while those looking forward land on
            ' 23:59:59.
            Select Case Trim(d)
                Case "Yesterday"
                    result = Now - New TimeSpan(1, 0, 0, 0)
                    result = New Date(result.Year, result.Month, result.Day, 0, 0, 0)
                Case "Tomorrow"
                    result = Now.AddDays(1)
                    result = New Date(result.Year, result.Month, result.Day, 23, 59, 59)

                Case "Next Week"
                    result = Now.AddDays(7)
                    result = New Date(result.Year, result.Month, result.Day, 23, 59, 59)

                Case "Today"
                    result = Now
                    ' SQL calls this without the optional argument, so "Today" there always means
                    ' midnight at the start of the day.
                    If UseBeginningOfDay Then
                        result = New Date(result.Year, result.Month, result.Day, 0, 0, 0)
                    Else
                        result = New Date(result.Year, result.Month, result.Day, 23, 59, 59)
                    End If
                Case "Last Week"
                    result = Now - New TimeSpan(7, 0, 0, 0)
                    result = New Date(result.Year, result.Month, result.Day, 0, 0, 0)

                Case "Next 30 Days"
                    result = Now.AddDays(30)
                    result = New Date(result.Year, result.Month, result.Day, 23, 59, 59)

                Case "Next 60 Days"
                    result = Now.AddDays(60)
                    result = New Date(result.Year, result.Month, result.Day, 23, 59, 59)

                Case "Next 90 Days"
                    result = Now.AddDays(90)
                    result = New Date(result.Year, result.Month, result.Day, 23, 59, 59)

                Case "Next 180 Days"
                    result = Now.AddDays(180)
                    result = New Date(result.Year, result.Month, result.Day, 23, 59, 59)

                Case "Last 30 Days"
                    result = Now - New TimeSpan(30, 0, 0, 0)
                    result = New Date(result.Year, result.Month, result.Day, 0, 0, 0)
                Case "Last 60 Days"
                    result = Now - New TimeSpan(60, 0, 0, 0)
                    result = New Date(result.Year, result.Month, result.Day, 0, 0, 0)
                Case "Last 90 Days"
                    result = Now - New TimeSpan(90, 0, 0, 0)
                    result = New Date(result.Year, result.Month, result.Day, 0, 0, 0)
                Case "Last 180 Days"
                    result = Now - New TimeSpan(180, 0, 0, 0)
                    result = New Date(result.Year, result.Month, result.Day, 0, 0, 0)

                Case "Start of Week"
                    ' DayOfWeek counts Sunday as 0, so on a Wednesday (3) this steps back 3 days
                    ' to Sunday.
                    result = Now - New TimeSpan(Int(Now.DayOfWeek), 0, 0, 0)
                    result = New Date(result.Year, result.Month, result.Day, 0, 0, 0)
                Case "End of Week"
                    ' On a Wednesday this adds 7 - 3 = 4 days to the following Sunday, at
                    ' 00:00:00; on a Sunday it moves a full week ahead.
                    result = Now.AddDays(7 - Int(Now.DayOfWeek))
                    result = New Date(result.Year, result.Month, result.Day, 0, 0, 0)

                Case "Start of Month"
                    result = New Date(Now.Year, Now.Month, 1)
                Case "End of Month"
                    result = New Date(Now.Year, Now.Month, Date.DaysInMonth(Now.Year, Now.Month), 23, 59, 59)

                Case "Start of Quarter"
                    ' Zero-based month buckets select the quarter; month 5 gives case 4, so the
                    ' result is the 1st of month 4.
                    Select Case Now.Month - 1
                        Case 0, 1, 2
                            result = New Date(Now.Year, 1, 1)
                        Case 3, 4, 5
                            result = New Date(Now.Year, 4, 1)
                        Case 6, 7, 8
                            result = New Date(Now.Year, 7, 1)
                        Case 9, 10, 11
                            result = New Date(Now.Year, 10, 1)
                    End Select
                Case "End of Quarter"
                    Select Case Now.Month - 1
                        Case 0, 1, 2
                            ' DaysInMonth gives the last day of the quarter's final month, and the
                            ' time is set to 23:59:59.
                            result = New Date(Now.Year, 3, Date.DaysInMonth(Now.Year, 3), 23, 59, 59)
                        Case 3, 4, 5
                            result = New Date(Now.Year, 6, Date.DaysInMonth(Now.Year, 6), 23, 59, 59)
                        Case 6, 7, 8
                            result = New Date(Now.Year, 9, Date.DaysInMonth(Now.Year, 9), 23, 59, 59)
                        Case 9, 10, 11
                            result = New Date(Now.Year, 12, Date.DaysInMonth(Now.Year, 12), 23, 59, 59)
                    End Select

                Case "Start of Year"
                    result = New Date(Now.Year, 1, 1)

                Case "End of Year"
                    result = New Date(Now.Year, 12, 31, 23, 59, 59)

                ' Reached when Value is empty, because IsNumeric("") is False; the result is
                ' today's midnight.
                Case ""
                    result = New Date(Now.Year, Now.Month, Now.Day)

                Case Else
                    Try
                        ' Parsing follows the current culture; text that does not parse, or a
                        ' result outside 1900 to 2100, falls back to the current date and time.
                        result = Date.Parse(d)
                        If result < New Date(1900, 1, 1) OrElse result > New Date(2100, 1, 1) Then
                            Throw New System.Exception("Date is out of range")
                        End If
                    Catch ex As System.Exception
                        result = Now
                    End Try

            End Select
            If op <> "" Then
                ' The numeric amount string is converted implicitly to Double here.
                result = AdjustDate(result, op, amount, [option])
            End If

            Return result
        Catch ex As System.Exception
            ' Catches failures outside the inner parse, such as an out-of-range result from
            ' AdjustDate, and returns Now.
            Return Now
        End Try

    End Function

    ''' <summary>
    ''' Function used to increase or decrease dates
    ''' </summary>
    Private Shared Function AdjustDate(ByVal d As Date, ByVal op As String, ByVal value As Double, ByVal options As String) As Date
        ' Each business-day step moves one day, and a day landing on Saturday or Sunday undoes the
        ' counter increment so weekends are not counted. Friday + 1bd passes Saturday and Sunday
        ' and stops on Monday. A value of zero or less runs no steps.
        If op = "+" Then
            If Not String.IsNullOrEmpty(options) AndAlso options = "bd" Then 'increase date by business days
                For i As Integer = 1 To value
                    d = d.AddDays(1)
                    If d.DayOfWeek = DayOfWeek.Saturday OrElse d.DayOfWeek = DayOfWeek.Sunday Then
                        i -= 1
                    End If
                Next
            Else 'increase date by calendar days
                ' AddDays keeps fractional amounts, so "+1.5" adds a day and a half.
                d = d.AddDays(value)
            End If
        ElseIf op = "-" Then
            If Not String.IsNullOrEmpty(options) AndAlso options = "bd" Then 'decrease date by business days
                For i As Integer = 1 To value
                    d = d - New TimeSpan(1, 0, 0, 0)
                    If d.DayOfWeek = DayOfWeek.Saturday OrElse d.DayOfWeek = DayOfWeek.Sunday Then
                        i -= 1
                    End If
                Next
            Else 'decrease date by calendar days
                ' The Double is converted to whole days for the TimeSpan, so a fractional amount
                ' is rounded instead of being kept as AddDays would keep it.
                d = d - New TimeSpan(value, 0, 0, 0)
            End If
        End If

        ' Any other operator leaves the date unchanged.
        Return d
    End Function
End Class
