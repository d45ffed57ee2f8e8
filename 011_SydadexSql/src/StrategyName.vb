''' <summary>
''' Load strategy name that either defines a strategy, when its parent is a Strategy, or refers to
''' one registered in Context.DicEstrategias under the uppercased Key.
''' </summary>
Class StrategyName
    Inherits Identifier

    Public Sub New(ByVal nombre As String)
        MyBase.New(IdentifierType.LoadStrategy, nombre)
    End Sub

    Public Function Key() As String
        Return Me.FullName.ToUpperInvariant.EncorchetaSiToca
    End Function

    Public Function Strategy() As Strategy
        If TypeOf Padre Is Strategy Then
            Return Padre
        End If
        Dim dic = Me.Context.DicEstrategias
        If dic.ContainsKey(Key) Then
            Return dic.Item(Key)
        End If
        Return Nothing
    End Function

    Protected Friend Overrides Sub Inicializar()
        ' A defining name registers its parent under Key, and a second definition with the same
        ' key throws QueryException; a reference only looks itself up.
        If TypeOf Padre Is Strategy Then
            Dim dic = Me.Context.DicEstrategias
            If dic.ContainsKey(Key) Then
                Throw New QueryException(StringUtils.Format("La estrategia de carga '{0}' ya existe.", Name), Nothing)
            Else
                dic.Add(Key, Padre)
            End If
        Else
            [Strategy]()
        End If
    End Sub

End Class
