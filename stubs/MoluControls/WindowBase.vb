' Stand-in for the MoluControls library's WindowBase: a borderless window whose frame (see
' Themes/Generic.xaml) shows the glyph PIcon, raising PowerEve("Power") when clicked, and a close
' control raising PowerEve("Close"). SdWidth is the width of the shadow border round the frame.
Public Class WindowBase
    Inherits Window
    Public Event PowerEve(s As String)
    Public Shared ReadOnly PIconProperty As DependencyProperty =
        DependencyProperty.Register("PIcon", GetType(String), GetType(WindowBase))
    Public Shared ReadOnly PIconForegroundProperty As DependencyProperty =
        DependencyProperty.Register("PIconForeground", GetType(Brush), GetType(WindowBase))
    Public Shared ReadOnly pToolTipProperty As DependencyProperty =
        DependencyProperty.Register("pToolTip", GetType(String), GetType(WindowBase))

    Shared Sub New()
        DefaultStyleKeyProperty.OverrideMetadata(GetType(WindowBase), New FrameworkPropertyMetadata(GetType(WindowBase)))
    End Sub

    Public Property PIcon As String
        Get
            Return GetValue(PIconProperty)
        End Get
        Set(value As String)
            SetValue(PIconProperty, value)
        End Set
    End Property

    Public Property PIconForeground As Brush
        Get
            Return GetValue(PIconForegroundProperty)
        End Get
        Set(value As Brush)
            SetValue(PIconForegroundProperty, value)
        End Set
    End Property

    Public Property pToolTip As String
        Get
            Return GetValue(pToolTipProperty)
        End Get
        Set(value As String)
            SetValue(pToolTipProperty, value)
        End Set
    End Property

    Public Property SdWidth As Double
        Get
            Return BorderThickness.Left
        End Get
        Set(value As Double)
            BorderThickness = New Thickness(value)
        End Set
    End Property

    Public Overrides Sub OnApplyTemplate()
        MyBase.OnApplyTemplate()
        Dim power = TryCast(GetTemplateChild("PART_Power"), UIElement)
        If power IsNot Nothing Then AddHandler power.MouseLeftButtonUp, Sub() RaiseEvent PowerEve("Power")
        Dim close = TryCast(GetTemplateChild("PART_Close"), Button)
        If close IsNot Nothing Then
            AddHandler close.Click, Sub()
                                        RaiseEvent PowerEve("Close")
                                        Me.Close()
                                    End Sub
        End If
    End Sub
End Class
