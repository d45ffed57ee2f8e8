Imports Sydadex.Sql.GoldParser

''' <summary>
''' The RenreVo grammar and its LALR engine on their own: the grammar the parser loads from the
''' assembly, the tables built from it, and the reductions (by rule index) a script goes through.
''' </summary>
Public Class ParserTests

    Private Shared ReadOnly RenreVoGrammar As New Grammar(GetType(Grammar).Assembly.GetManifestResourceStream("Sydadex.Sql.RenreVoGrammar.egt"))

    ''' <summary>Runs the parser to its end, as RenreVoParser.DoParse drives it; returns the last message and the rules reduced.</summary>
    Private Shared Function Run(parser As Parser, reduced As List(Of Integer)) As ParseMessage
        Do
            Dim message = parser.Parse()
            Select Case message
                Case ParseMessage.Reduction
                    reduced.Add(parser.CurrentReduction.Rule.Index)
                Case ParseMessage.TokenRead
                Case Else
                    Return message
            End Select
        Loop
    End Function

    <Fact>
    Public Sub Script_OfSeveralStatements_ReducesTheirRules()
        Dim script = "select c.Name, sum(o.Total) as Total
from Customers c
inner join Orders o on o.CustomerId = c.Id
left join Regions r on r.Id = c.RegionId
where o.Total > 100 and c.Active = 1
group by c.Name
order by Total desc
create table dbo.Items (Id int not null primary key, Name varchar(50) null, Price decimal(10, 2))
insert into dbo.Items (Id, Name, Price) values (1, 'Pen', 2.5)
update dbo.Items set Price = 3 where Id = 1
delete from dbo.Items where Id = 2 -- a comment
declare @n int = 0
set @n = @n + 1
if @n > 0 print 'positive' else print 'zero'
while @n < 10 set @n = @n + 1
/* an ETL statement */ merge upsert dbo.Target from dbo.Source"
        Dim reduced As New List(Of Integer)
        Assert.Equal(ParseMessage.Accept, Run(New Parser(script, RenreVoGrammar), reduced))
        ' select, its inner and left joins, group by, order by; create table, insert, update, delete;
        ' declare, set, if-else, while; the ETL merge; one program of statements.
        For Each rule In {190, 365, 387, 388, 403, 406, 813, 618, 633, 615, 787, 799, 610, 613, 640, 4}
            Assert.Contains(rule, reduced)
        Next
        Assert.Equal(0, reduced.Last)
    End Sub

    <Fact>
    Public Sub SerializedObject_IsReadAsAProgramOrAfterTheDeserializeMark()
        Dim reduced As New List(Of Integer)
        Assert.Equal(ParseMessage.Accept, Run(New Parser("Connection(Server = 'localhost', Port = 5432)", RenreVoGrammar), reduced))
        ' <object> ::= <ObjectType> ( <OptionalAssigmentList> ), then <Programa> ::= <object>.
        Assert.Equal({78, 5, 0}, reduced.Skip(reduced.Count - 3))
        reduced.Clear()
        Dim text = "crono_deserialize Connection(Server = 'x', Tags = ('a', 'b'), Child = Sub(A = 1), Mode = Fast, Since = d'2020-01-02')"
        Assert.Equal(ParseMessage.Accept, Run(New Parser(text, RenreVoGrammar), reduced))
        Assert.Equal(1, reduced.Last)
        Assert.Equal(2, reduced.Where(Function(r) r = 78).Count)
    End Sub

    <Fact>
    Public Sub SyntaxError_IsReportedWhereItIs()
        Dim parser As New Parser("select a" & vbLf & "from t" & vbLf & "where = 3", RenreVoGrammar)
        Assert.Equal(ParseMessage.SyntaxError, Run(parser, New List(Of Integer)))
        Assert.Equal("=", CStr(parser.CurrentToken.Data))
        Assert.Equal(3, parser.Location.LineNumber)
        Assert.Equal(7, parser.CurrentToken.Column)
    End Sub

    <Fact>
    Public Sub LexicalErrors_AreReportedWhereTheyAre()
        Dim parser As New Parser("select a" & vbLf & "  from t ` x", RenreVoGrammar)
        Assert.Equal(ParseMessage.LexicalError, Run(parser, New List(Of Integer)))
        Assert.Equal(2, parser.Location.LineNumber)
        Assert.Equal(10, parser.CurrentToken.Column)
        Assert.Equal(ParseMessage.CommentError, Run(New Parser("select a /* never closed", RenreVoGrammar), New List(Of Integer)))
    End Sub

End Class
