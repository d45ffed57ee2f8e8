''' <summary>
''' ISO week functions built from shared text helpers: IsoWeek gives datepart(isowk,x),
''' IsoWeekShortCode turns it into a W-prefixed two-digit code, IsoWeekYear corrects the calendar
''' year, and IsoWeekCode joins year and short code with a dash, giving a year, a dash and a code
''' like W05.
''' </summary>
<System.ComponentModel.Description("IsoWeekCode")>
Friend Class IsoWeekCodeFunctionName
    Inherits CronoFunctionName

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        VerifyArgumentCount(1)
        ' The day expression text is repeated in the output, once for the year part and once for
        ' the week part.
        Return $"concat({IsoWeekYearFunctionName.IsoWeekYear(params.Single)},'-',{IsoWeekShortCodeFunctionName.IsoWeekShortCode(params.Single)})"
    End Function

End Class

<System.ComponentModel.Description("IsoWeek")>
Friend Class IsoWeekFunctionName
    Inherits CronoFunctionName

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        VerifyArgumentCount(1)
        Return IsoWeek(params.Single)
    End Function

    Friend Shared Function IsoWeek(day As String) As String
        Return $"datepart(isowk,{day})"
    End Function

End Class

<System.ComponentModel.Description("IsoWeekShortCode")>
Friend Class IsoWeekShortCodeFunctionName
    Inherits CronoFunctionName

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        VerifyArgumentCount(1)
        Return IsoWeekShortCode(params.Single)
    End Function

    Public Shared Function IsoWeekShortCode(day As String) As String
        ' Format with D2 pads weeks below 10, so week 5 becomes W05.
        Return $"concat('W',format({IsoWeekFunctionName.IsoWeek(day)},'D2'))"
    End Function

End Class

<System.ComponentModel.Description("IsoWeekYear")>
Friend Class IsoWeekYearFunctionName
    Inherits CronoFunctionName

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        VerifyArgumentCount(1)
        Return IsoWeekYear(params.Single)
    End Function

    Public Shared Function IsoWeekYear(day As String) As String
        Dim isoWeek = IsoWeekFunctionName.IsoWeek(day)
        ' January days counted in week 51 or later belong to the previous ISO year, and December
        ' days in week 1 belong to the next, so a January day in week 53 of calendar year Y is
        ' reported as Y-1.
        Return $"year({day})+CASE WHEN month({day})=1 AND {isoWeek}>50 THEN -1 WHEN month({day})=12 AND {isoWeek}=1 THEN 1 ELSE 0 END"
    End Function

End Class
