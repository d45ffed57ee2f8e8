Imports System.Windows.Data

Namespace Converters

    ''' <summary>
    ''' One shared instance of each converter class, for the templates built in code.
    ''' </summary>
    Public Module ConverterHandlerExtension

        Private ReadOnly Instances As New Dictionary(Of Type, IValueConverter)

        Public Function GetValueConverter(Of T As {IValueConverter, New})() As IValueConverter
            SyncLock Instances
                Dim c As IValueConverter = Nothing
                If Not Instances.TryGetValue(GetType(T), c) Then
                    c = New T
                    Instances(GetType(T)) = c
                End If
                Return c
            End SyncLock
        End Function

    End Module

End Namespace
