' A control that shows a recent-files list split into pinned and unpinned views, both taken from
' ItemsSource and filtered the same way. Setting ItemsSource creates the two default collection
' views and installs a filter that combines the caller's Filter predicate with a local-only rule,
' which ShowRemoteRecentFiles lifts. Changing Filter or ShowRemoteRecentFiles reinstalls the
' filter so both views are evaluated again. RemoveRecentFileCommand removes a file from the list
' and then tells the user.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Input
Imports System.Windows.Media
Imports ValmeZo
Imports ValmeZo.Language

Namespace Controls
Partial Public Class RecentFilesControl

    ' Using a DependencyProperty as the backing store for ImageSource.  This enables animation, styling, binding, etc...
    Public Shared ReadOnly ImageSourceProperty As DependencyProperty = DependencyProperty.Register("ImageSource", GetType(ImageSource), GetType(RecentFilesControl))
    Public Property ImageSource As ImageSource
        Get
            Return GetValue(ImageSourceProperty)
        End Get
        Set(value As ImageSource)
            SetValue(ImageSourceProperty, value)
        End Set
    End Property

    ' Using a DependencyProperty as the backing store for ImageSourceMember.  This enables animation, styling, binding, etc...
    Public Shared ReadOnly ImageSourceMemberProperty As DependencyProperty = DependencyProperty.Register("ImageSourceMember", GetType(String), GetType(RecentFilesControl))
    Public Property ImageSourceMember As String
        Get
            Return GetValue(ImageSourceMemberProperty)
        End Get
        Set(value As String)
            SetValue(ImageSourceMemberProperty, value)
        End Set
    End Property

    ' Using a DependencyProperty as the backing store for ImageConverter.  This enables animation, styling, binding, etc...
    Public Shared ReadOnly ImageConverterProperty As DependencyProperty = DependencyProperty.Register("ImageConverter", GetType(IValueConverter), GetType(RecentFilesControl))
    Public Property ImageConverter As IValueConverter
        Get
            Return GetValue(ImageConverterProperty)
        End Get
        Set(value As IValueConverter)
            SetValue(ImageConverterProperty, value)
        End Set
    End Property

    ' Using a DependencyProperty as the backing store for Title.  This enables animation, styling, binding, etc...
    Public Shared ReadOnly TitleProperty As DependencyProperty = DependencyProperty.Register("Title", GetType(String), GetType(RecentFilesControl))
    Public Property Title As String
        Get
            Return GetValue(TitleProperty)
        End Get
        Set(value As String)
            SetValue(TitleProperty, value)
        End Set
    End Property

    ' Using a DependencyProperty as the backing store for ItemCommand.  This enables animation, styling, binding, etc...
    Public Shared ReadOnly ItemCommandProperty As DependencyProperty = DependencyProperty.Register("ItemCommand", GetType(ICommand), GetType(RecentFilesControl))
    Public Property ItemCommand As ICommand
        Get
            Return GetValue(ItemCommandProperty)
        End Get
        Set(value As ICommand)
            SetValue(ItemCommandProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Typed as RecentFile, so only RecentFile values or Nothing can be stored in it.
    ''' </summary>
    Public Shared ReadOnly SelectedItemProperty As DependencyProperty = DependencyProperty.Register("SelectedItem", GetType(RecentFile), GetType(RecentFilesControl))
    Public Property SelectedItem As RecentFile
        Get
            Return GetValue(SelectedItemProperty)
        End Get
        Set(value As RecentFile)
            SetValue(SelectedItemProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' The command is created once per instance and exposed read-only, so bindings always see the
    ''' same command object.
    ''' </summary>
    Private _RemoveRecentFileCommand As Comando = New Comando(AddressOf RemoveRecentFile)
    Public ReadOnly Property RemoveRecentFileCommand As Comando
        Get
            Return _RemoveRecentFileCommand
        End Get
    End Property

    ''' <summary>
    ''' The item is removed first, and only then is the confirmation message shown.
    ''' </summary>
    Private Sub RemoveRecentFile(rf As RecentFile)
        rf.Remove()
        UserInteraction.Box(Literals.FileRemovedFromRecentList)
    End Sub

    ''' <summary>
    ''' ItemsSource
    ''' </summary>
    Public Shared ReadOnly ItemsSourceProperty As DependencyProperty = _
        DependencyProperty.Register("ItemsSource", GetType(IRecentFileCollection), GetType(RecentFilesControl), _
        New FrameworkPropertyMetadata(New PropertyChangedCallback(AddressOf ItemsSourceChanged)))

    Public Property ItemsSource As IRecentFileCollection
        Get
            Return GetValue(ItemsSourceProperty)
        End Get
        Set(value As IRecentFileCollection)
            SetValue(ItemsSourceProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' PinnedRecentDocuments
    ''' </summary>
    Private Shared ReadOnly PinnedRecentDocumentsPropertyKey As DependencyPropertyKey = _
        DependencyProperty.RegisterReadOnly("PinnedRecentDocuments", GetType(ICollectionView), GetType(RecentFilesControl), _
        New FrameworkPropertyMetadata(Nothing))

    ''' <summary>
    ''' Public identifier of a read-only property, so outside code can read and bind it but only
    ''' this class can set it through the private key.
    ''' </summary>
    Public Shared ReadOnly PinnedRecentDocumentsProperty As DependencyProperty = PinnedRecentDocumentsPropertyKey.DependencyProperty
    Public Property PinnedRecentDocuments As ICollectionView
        Get
            Return GetValue(PinnedRecentDocumentsProperty)
        End Get
        Private Set(value As ICollectionView)
            ' The setter must use the key, because SetValue with the public read-only identifier
            ' throws InvalidOperationException.
            SetValue(PinnedRecentDocumentsPropertyKey, value)
        End Set
    End Property

    ''' <summary>
    ''' UnpinnedRecentDocuments
    ''' </summary>
    Private Shared ReadOnly UnpinnedRecentDocumentsPropertyKey As DependencyPropertyKey = _
        DependencyProperty.RegisterReadOnly("UnpinnedRecentDocuments", GetType(ICollectionView), GetType(RecentFilesControl), _
        New FrameworkPropertyMetadata(Nothing))

    ''' <summary>
    ''' Same read-only pattern as PinnedRecentDocuments, applied to the unpinned half of the list.
    ''' </summary>
    Public Shared ReadOnly UnpinnedRecentDocumentsProperty As DependencyProperty = UnpinnedRecentDocumentsPropertyKey.DependencyProperty
    Public Property UnpinnedRecentDocuments As ICollectionView
        Get
            Return GetValue(UnpinnedRecentDocumentsProperty)
        End Get
        Private Set(value As ICollectionView)
            SetValue(UnpinnedRecentDocumentsPropertyKey, value)
        End Set
    End Property

    Private Shared Sub ItemsSourceChanged(obj As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim ctrl = DirectCast(obj, RecentFilesControl)

        ' Clearing ItemsSource drops both views, so the template has nothing to show.
        If e.NewValue Is Nothing Then
            ctrl.PinnedRecentDocuments = Nothing
            ctrl.UnpinnedRecentDocuments = Nothing
        Else
            ' GetDefaultView returns the shared default view of the collection, so any other
            ' binding to the same Pinned collection sees the filter set here.
            ctrl.PinnedRecentDocuments = CollectionViewSource.GetDefaultView(ctrl.ItemsSource.Pinned)
            ctrl.UnpinnedRecentDocuments = CollectionViewSource.GetDefaultView(ctrl.ItemsSource.Unpinned)

            ' The lambda captures the control and calls ExecuteFilter per item, so Filter and
            ' ShowRemoteRecentFiles are read at the moment each item is evaluated.
            ctrl.PinnedRecentDocuments.Filter = Function(x) ctrl.ExecuteFilter(x)
            ctrl.UnpinnedRecentDocuments.Filter = Function(x) ctrl.ExecuteFilter(x)
        End If
    End Sub


    ''' <summary>
    ''' Filter and ShowRemoteRecentFiles share FilterChanged, because a change to either alters the
    ''' combined result.
    ''' </summary>
    Public Shared FilterProperty As DependencyProperty = _
        DependencyProperty.Register("Filter", GetType(Predicate(Of Object)), GetType(RecentFilesControl), _
        New FrameworkPropertyMetadata(New PropertyChangedCallback(AddressOf FilterChanged)))

    Public Property Filter As Predicate(Of Object)
        Get
            Return GetValue(FilterProperty)
        End Get
        Set(value As Predicate(Of Object))
            SetValue(FilterProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Without explicit default metadata, this Boolean starts as False, so remote files are hidden
    ''' by default.
    ''' </summary>
    Public Shared ShowRemoteRecentFilesProperty As DependencyProperty = _
        DependencyProperty.Register("ShowRemoteRecentFiles", GetType(Boolean), GetType(RecentFilesControl), _
        New FrameworkPropertyMetadata(New PropertyChangedCallback(AddressOf FilterChanged)))

    Public Property ShowRemoteRecentFiles As Boolean
        Get
            Return GetValue(ShowRemoteRecentFilesProperty)
        End Get
        Set(value As Boolean)
            SetValue(ShowRemoteRecentFilesProperty, value)
        End Set
    End Property

    Private Shared Sub FilterChanged(obj As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim ctrl = DirectCast(obj, RecentFilesControl)
        ' Assigning a new delegate makes each view refresh; before ItemsSource is set the views
        ' are Nothing and nothing happens here, because ItemsSourceChanged installs the filter
        ' later.
        If ctrl.PinnedRecentDocuments IsNot Nothing Then ctrl.PinnedRecentDocuments.Filter = Function(x) ctrl.ExecuteFilter(x)
        If ctrl.UnpinnedRecentDocuments IsNot Nothing Then ctrl.UnpinnedRecentDocuments.Filter = Function(x) ctrl.ExecuteFilter(x)
    End Sub

    ''' <summary>
    ''' Items are cast straight to RecentFile, so the views must contain only RecentFile objects.
    ''' </summary>
    Private ReadOnly OnlyLocalRecentFilesFilter As Predicate(Of Object) = Function(rf) Not DirectCast(rf, RecentFile).IsRemote

    Private Function ExecuteFilter(rf As RecentFile) As Boolean
        ' If Filter is Nothing, every item passes this step; for example, a remote file with no
        ' Filter gives r = True but is hidden while ShowRemoteRecentFiles is False and shown once
        ' it is True, and a local file rejected by Filter stays hidden either way.
        Dim r As Boolean = Filter Is Nothing OrElse Filter(rf)
        If Me.ShowRemoteRecentFiles Then
            Return r
        Else
            Return OnlyLocalRecentFilesFilter(rf) AndAlso r
        End If
    End Function

End Class
End Namespace
