''' <summary>
''' Turns a View into the statements that create it, and describes the view as catalog rows. Codes
''' may first yield a USE for the view's database in SQL mode. With OrReplace, SQL mode yields a
''' guarded DROP VIEW and then a plain CREATE VIEW as two separate texts, while other modes use
''' CREATE OR REPLACE VIEW. Everything after the keyword comes from View.Code, so naming and
''' trimming rules live there. Information reports the identifier's database, schema and name, plus
''' a fixed TABLE_TYPE of VIEW.
''' </summary>
Friend Class CreateViewStatement
    Inherits SqlStm
    Implements InformationNode


    Private ReadOnly OrReplace As Boolean = False
    Private ReadOnly View As View

    Sub New(view As View, orReplace As Boolean)
        MyBase.New(InstructionType.CreateView, view.ViewIdentifier)
        Me.View = view
        Me.OrReplace = orReplace
    End Sub

    Public Function DatabaseName() As String
        Return Me.View.ViewIdentifier.DatabaseName
    End Function

    Public Overrides Function StatementSubtype() As String
        Dim m = If(OrReplace, "CREATE OR REPLACE VIEW", "CREATE VIEW")
        Return m
    End Function

    Friend Overrides Iterator Function Codes(config As Config) As IEnumerable(Of SqlString)
        Dim sql As New Text.StringBuilder()
        If config.IsSql And Me.View.TieneDatabase Then
            Yield "USE " & Me.View.Database
        End If

        ' ------------------------------------------------------------------------------------
        ' View Creation
        If Me.OrReplace Then
            If config.IsSql Then
                Dim q As String = "IF EXISTS (SELECT TABLE_NAME FROM INFORMATION_SCHEMA.VIEWS WHERE "
                ' Without a schema the TABLE_SCHEMA filter is left out, so Format ignores argument
                ' 0 and a view of that name in any schema matches.
                If Me.View.TieneEsquema Then
                    q &= "TABLE_SCHEMA='{0}' AND "
                End If
                q &= "TABLE_NAME='{1}') DROP VIEW {2}"
                Yield StringUtils.Format(q, Me.View.Esquema, Me.View.Name, Me.View.NombreConEsquema)
                Yield "CREATE VIEW " & Me.View.Code(config)
            Else
                Yield "CREATE OR REPLACE VIEW " & Me.View.Code(config)
            End If
        Else
            Yield "CREATE VIEW " & Me.View.Code(config)
        End If
    End Function

    Public Iterator Function Information() As IEnumerable(Of InformationItem) Implements InformationNode.Information
        Dim Name = Me.View.ViewIdentifier
        Yield New InformationItem("TABLE_CATALOG", Name.DatabaseName())
        Yield New InformationItem("TABLE_SCHEMA", Name.Schema)
        Yield New InformationItem("TABLE_NAME", Name.Name)
        Yield New InformationItem("TABLE_TYPE", "VIEW")
    End Function

End Class
