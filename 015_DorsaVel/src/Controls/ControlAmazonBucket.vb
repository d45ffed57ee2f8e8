' A templated control that shows an S3 bucket object bound through the Bucket property, with
' LabelsWidth sizing its label column. The shared constructor loads a resource dictionary from the
' assembly once and makes the template it holds the default for every instance. AvailableRegions
' gives the template all AWS regions as value/label pairs.
Imports System.Windows
Imports System.Windows.Controls
Imports ValmeZo
Imports ValmeZo.Language
Namespace Controls
Public Class ControlAmazonBucket
    Inherits Control

    Public Shared BucketProperty As DependencyProperty = DependencyProperty.Register("Bucket", GetType(IAmazonS3Bucket), GetType(ControlAmazonBucket))

    ''' <summary>
    ''' Labels default to a fixed width of 150 device-independent pixels unless a binding or setter
    ''' overrides it.
    ''' </summary>
    Public Shared LabelsWidthProperty As DependencyProperty = DependencyProperty.Register(
        "LabelsWidth", GetType(GridLength), GetType(ControlAmazonBucket), _
        New FrameworkPropertyMetadata(New GridLength(150)))

    Shared Sub New()
        Dim res As ResourceDictionary = New ResourceDictionary() With {
            .Source = New Uri("pack://application:,,,/DorsaVel;component/Themes/ControlAmazonBucketTemplate.xaml", UriKind.Absolute)
        }
        ' The dictionary entry keyed by this control's type becomes the default Template, so
        ' instances need no style to get their look.
        Control.TemplateProperty.OverrideMetadata(GetType(ControlAmazonBucket), New FrameworkPropertyMetadata(res(GetType(ControlAmazonBucket))))
    End Sub

    Public Property Bucket As IAmazonS3Bucket
        Get
            Return GetValue(BucketProperty)
        End Get
        Set
            SetValue(BucketProperty, Value)
        End Set
    End Property

    Public Property LabelsWidth As GridLength
        Get
            Dim v = GetValue(LabelsWidthProperty)
            ' If GetValue returns Nothing, a default GridLength structure is returned instead of
            ' failing the cast.
            Return If(v Is Nothing, New GridLength(), DirectCast(v, GridLength))
        End Get
        Set
            SetValue(LabelsWidthProperty, Value)
        End Set
    End Property

    ''' <summary>
    ''' Region pairs are produced lazily, and each enumeration builds new EnumItem objects.
    ''' </summary>
    Public Shared ReadOnly Iterator Property AvailableRegions As IEnumerable(Of EnumItem(Of String))
        Get
            For Each region In Amazon.RegionEndpoint.EnumerableAllRegions
                ' The region's system name, such as "eu-west-1", is the stored value, and its
                ' display name is the label shown.
                Yield New EnumItem(Of String)(region.SystemName, region.DisplayName)
            Next
        End Get
    End Property
End Class
End Namespace
