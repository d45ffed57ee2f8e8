''' <summary>
''' Extensiones de <see cref="DataPanel"/> 
''' </summary>
Public Module ExtensionesDeDataPanels
    ''' <summary>Ejecuta los paneles penientes</summary>
    ''' <param name="dashboard">dashboard</param>
    ''' <param name="panels">paneles pendientes</param>
    <Runtime.CompilerServices.Extension()>
    Public Sub ExecutePendingPanels(dashboard As Dashboard, panels As IEnumerable(Of DataPanel))
        Dim panel As DataPanel
        'Se obtienen los panels pendientes y se limpia la información
        Dim pending = panels.GetPending.ToList()
        ' Clears every pending panel, including hidden ones that will not run in this pass.
        pending.ClearData()
        Dim pendingFromPrevious As New List(Of DataPanel)
        'Se recorren los paneles visibles y ordenados 
        '(Para que dependan los paneles del mayor número de paneles)
        For Each panel In pending.GetVisibleAndOrdered()
            'Si el panel está pendiente de selecciones o de refresco programado no se ejecuta
            If Not panel.IsPendingForPreviousSelection() Then
                'Se añade a los paneles pendientes de carga
                pendingFromPrevious.Add(panel)
            End If
            'Se acaba el bucle si el panel tiene una selección
            If panel.TieneSeleccion Then
                ' Panels after this one depend on at least as many others; they are left for a
                ' later pass.
                Exit For
            End If
        Next
        'Se ejecuta la información de los paneles pendientes
        pendingFromPrevious.ForEach(Sub(p) p.ExcuteAsync)
        'Si se ejecuta de forma sincrónica y hay paneles que han sido ejecutados, se vuelve a iterar
        If Not dashboard.ExecuteQueriesInBackgroundThread AndAlso pendingFromPrevious.Count > 0 Then
            ' Each pass re-reads states from panels; recursion ends only when a pass collects no
            ' panel, so executed panels must leave the Pending and PendingSelection states.
            dashboard.ExecutePendingPanels(panels)
        End If
    End Sub
    <Runtime.CompilerServices.Extension()>
    Private Sub ClearData(panels As IEnumerable(Of DataPanel))
        Dim pane As DataPanel
        For Each pane In panels
            pane.ClearData()
        Next
    End Sub

    ''' <summary>Obtiene el subconjunto de paneles que están en estado de pendientes</summary>
    ''' <param name="panels">conjunto de paneles</param>
    ''' <returns>subconjunto de paneles</returns>
    <Runtime.CompilerServices.Extension()>
    Public Iterator Function GetPending(panels As IEnumerable(Of DataPanel)) As IEnumerable(Of DataPanel)
        Dim pan As DataPanel
        For Each pan In panels
            Select Case pan.Estado
                Case PanelState.Pending, PanelState.PendingSelection
                    Yield pan
            End Select
        Next
    End Function

    ''' <summary>Obtiene los paneles visibles y los ordena condiciones de uno que depende de ellos</summary>
    ''' <param name="panels">panels que hay que ordenar</param>
    <Runtime.CompilerServices.Extension()>
    Private Iterator Function GetVisibleAndOrdered(panels As IEnumerable(Of DataPanel)) As IEnumerable(Of DataPanel)
        ' Ascending and stable: panels affected by the fewest others come first, and ties keep
        ' their input order.
        For Each panel In From p In panels Order By p.PanelsThatSelectionAffectMe.Count
            'Si el panel no está visible no se tiene en cuenta
            If panel.IsVisible Then Yield panel
        Next
    End Function
End Module
