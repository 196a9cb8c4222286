' Stand-in for the MoluControls library's buttons: MButton and FButton show an icon glyph beside
' their content; MButton rounds its border by CornerRadius. The look comes from Themes/Generic.xaml.
<Assembly: ThemeInfo(ResourceDictionaryLocation.None, ResourceDictionaryLocation.SourceAssembly)>

Public Class MButton
    Inherits Button
    Public Shared ReadOnly CornerRadiusProperty As DependencyProperty =
        DependencyProperty.Register("CornerRadius", GetType(CornerRadius), GetType(MButton))
    Public Shared ReadOnly MIconProperty As DependencyProperty =
        DependencyProperty.Register("MIcon", GetType(String), GetType(MButton))

    Shared Sub New()
        DefaultStyleKeyProperty.OverrideMetadata(GetType(MButton), New FrameworkPropertyMetadata(GetType(MButton)))
    End Sub

    Public Property CornerRadius As CornerRadius
        Get
            Return GetValue(CornerRadiusProperty)
        End Get
        Set(value As CornerRadius)
            SetValue(CornerRadiusProperty, value)
        End Set
    End Property

    Public Property MIcon As String
        Get
            Return GetValue(MIconProperty)
        End Get
        Set(value As String)
            SetValue(MIconProperty, value)
        End Set
    End Property
End Class

Public Class FButton
    Inherits Button
    Public Shared ReadOnly FIconProperty As DependencyProperty =
        DependencyProperty.Register("FIcon", GetType(String), GetType(FButton))

    Shared Sub New()
        DefaultStyleKeyProperty.OverrideMetadata(GetType(FButton), New FrameworkPropertyMetadata(GetType(FButton)))
    End Sub

    Public Property FIcon As String
        Get
            Return GetValue(FIconProperty)
        End Get
        Set(value As String)
            SetValue(FIconProperty, value)
        End Set
    End Property
End Class
