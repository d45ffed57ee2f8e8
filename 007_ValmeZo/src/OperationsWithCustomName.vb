' Lists operations on one or two operands, each pairing a Pattern format string with a display
' description. In each pattern {0} and {1} are placeholders for the operands. The arithmetic
' members use fixed symbol descriptions such as {0}+{1}, and most of the others take their text
' from Literals.
Imports ValmeZo.Language
Imports Sydadex.Sql

''' <summary>
''' Members have no written values, so they number from 0 in declaration order (Addition = 0,
''' AcumulatedSum = 18), and inserting a member shifts every later value.
''' </summary>
<Serializable>
Public Enum OperationsWithCustomName

    <Pattern("addition({0},{1})")>
    <NonTranslatableDescription("{0}+{1}")>
    Addition

    <Pattern("substraction({0},{1})")>
    <NonTranslatableDescription("{0}-{1}")>
    Substraction

    <Pattern("pctvariance({0},{1})")>
    <Description(GetType(Literals), NameOf(Literals.VarDotParameterVsParameter))>
    Variation

    <Pattern("divide({0},{1})")>
    <NonTranslatableDescription("{0}/{1}")>
    Divide

    <Pattern("margin({0},{1})")>
    <Description(GetType(Literals), NameOf(Literals.Margin))>
    Margin

    ''' <summary>
    ''' Year and Month take a single operand, so their patterns use only {0}.
    ''' </summary>
    <Pattern("year({0})")>
    <Description(GetType(Literals), NameOf(Literals.YearOfParameter))>
    Year

    <Pattern("month({0})")>
    <Description(GetType(Literals), NameOf(Literals.MonthOfParameter))>
    Month

    <Pattern("count(DISTINCT {0})")>
    <Description(GetType(Literals), NameOf(Literals.NumberOfParameter))>
    CountDistinct

    <Pattern("count({0})")>
    <Description(GetType(Literals), NameOf(Literals.ParameterCount))>
    Count

    ''' <summary>
    ''' All four ranking members have the description Ranking and differ only in their patterns:
    ''' percentage rank or plain rank, and whether ORDER BY sorts descending.
    ''' </summary>
    <Pattern("pctrank(ORDER BY {0} DESC)")>
    <NonTranslatableDescription("Ranking")>
    RankingPercentageDesc

    <Pattern("pctrank(ORDER BY {0})")>
    <NonTranslatableDescription("Ranking")>
    RankingPercentage

    <Pattern("rank(ORDER BY {0} DESC)")>
    <NonTranslatableDescription("Ranking")>
    RankingDesc

    <Pattern("rank(ORDER BY {0})")>
    <NonTranslatableDescription("Ranking")>
    Ranking

    ''' <summary>
    ''' ABC ranking wraps a three-way quantile over the operand, in descending or ascending order.
    ''' </summary>
    <Pattern("abc(quantile(3 ORDER BY {0} DESC))")>
    <NonTranslatableDescription("ABC")>
    RankingAbcDesc

    <Pattern("abc(quantile(3 ORDER BY {0}))")>
    <NonTranslatableDescription("ABC")>
    RankingAbc

    ''' <summary>
    ''' In the running patterns {0} is the accumulated value and {1} sets the order, so
    ''' AcumulatedSum with operands sales and date yields runningsum(sales ORDER BY date).
    ''' </summary>
    <Pattern("runningpct({0} ORDER BY {1} DESC)")>
    <Description(GetType(Literals), NameOf(Literals.ParameterAccumulated))>
    AcumulatedSumPercentageDesc

    <Pattern("runningpct({0} ORDER BY {1})")>
    <Description(GetType(Literals), NameOf(Literals.ParameterAccumulated))>
    AcumulatedSumPercentage

    <Pattern("runningsum({0} ORDER BY {1} DESC)")>
    <Description(GetType(Literals), NameOf(Literals.ParameterAccumulated))>
    AcumulatedSumDesc

    <Pattern("runningsum({0} ORDER BY {1})")>
    <Description(GetType(Literals), NameOf(Literals.ParameterAccumulated))>
    AcumulatedSum
End Enum
