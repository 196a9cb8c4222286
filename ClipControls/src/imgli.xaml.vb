' Shows one image in a list row, with a radio button for selecting it and two action buttons,
' SeeAct and DelAct. Assigning MainSource fits the image into a box LiWidth wide. User input
' leaves the control as events instead of being handled here: a click, SeeAct or DelAct raises
' ReAction with Id, and a double-click raises ReImg with the shown image. GetParentObject is a
' standalone helper for finding an ancestor in the visual tree.
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media

Public Class ImgLi
    Private selectedButton As System.Windows.Controls.RadioButton = Nothing
    ''' <summary>
    ''' Width of the image box. MainSource reads it on each assignment, so set it before assigning
    ''' the image.
    ''' </summary>
    Public LiWidth As Short = 240
    Private Sub setSelectedButton(ByVal sender As Object, ByVal args As System.Windows.RoutedEventArgs)

        selectedButton = TryCast(sender, System.Windows.Controls.RadioButton)


    End Sub

    Public Event ReAction(ByVal act As String, ByVal id As String, ByVal con As String)
    Public Event ReImg(ByVal img As System.Windows.Media.ImageSource)

    Private _Ischeck As Boolean

    Public Property IsCheck As Boolean
        Get
            Return RadioButton.IsChecked
        End Get
        Set(ByVal value As Boolean)
            RadioButton.IsChecked = value
        End Set
    End Property


    Private Sub Showbtn()
        SeeAct.Visibility = Windows.Visibility.Visible
        DelAct.Visibility = Windows.Visibility.Visible
    End Sub

    ''' <summary>
    ''' Hidden, not Collapsed, keeps the buttons' space reserved, so toggling them does not shift
    ''' the rest of the row.
    ''' </summary>
    Private Sub Hidebtn()
        SeeAct.Visibility = Windows.Visibility.Hidden
        DelAct.Visibility = Windows.Visibility.Hidden
    End Sub
    Private _Id As String = ""
    Public Property Id As String
        Get
            Return _Id
        End Get
        Set(ByVal value As String)
            _Id = value
        End Set
    End Property

    Public Property MainSource As System.Windows.Media.ImageSource
        Get
            Return mainImg.Source

        End Get
        Set(ByVal value As System.Windows.Media.ImageSource)
            mainImg.Source = value
            mainImg.Width = LiWidth
            ' Images narrower than the box keep their own size instead of being enlarged, and
            ' wider ones are scaled down with their aspect ratio kept. With LiWidth 240, a
            ' 180-wide image is drawn at 180, while a 480 by 320 image is drawn at 240 by 160.
            If value.Width < LiWidth Then
                mainImg.Stretch = Windows.Media.Stretch.None
            Else
                mainImg.Stretch = Windows.Media.Stretch.Uniform
            End If
        End Set
    End Property


    Private Sub SeeAct_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs)
        SeeAct.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#27AE60"), Color))
    End Sub

    Private Sub SeeAct_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs)
        SeeAct.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#2ECC71"), Color))
    End Sub

    Private Sub DelAct_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs)
        DelAct.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#2C3E50"), Color))
    End Sub

    Private Sub DelAct_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs)
        DelAct.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#34495E"), Color))
    End Sub

    Private Sub DelAct_MouseUp(sender As Object, e As Windows.Input.MouseButtonEventArgs)

    End Sub

    ''' <summary>
    ''' Every action leaves through ReAction, and listeners tell them apart by act: "aCheck" on a
    ''' click, "Show" from View, "DEL" from Delete. The con argument is always empty here.
    ''' </summary>
    Private Sub RadioButton_Click(sender As Object, e As Windows.RoutedEventArgs)
        RaiseEvent ReAction("aCheck", Id, "")
    End Sub

    Private Sub mainImg_SourceUpdated(sender As Object, e As Windows.Data.DataTransferEventArgs)

    End Sub

    ''' <summary>
    ''' Starts at obj's parent, so obj itself is never returned, and climbs to the nearest ancestor
    ''' that is a T and, when name is non-empty, has that Name. A null or empty name accepts the
    ''' first T found, and Nothing is returned once the root is passed without a match.
    ''' </summary>
    Public Function GetParentObject(Of T As FrameworkElement)(ByVal obj As DependencyObject, ByVal name As String) As T
        Dim parent As DependencyObject = VisualTreeHelper.GetParent(obj)
        While Not parent Is Nothing
            If TypeOf parent Is T Then
                If (CType(parent, T).Name = name) OrElse (String.IsNullOrEmpty(name)) Then
                    Return CType(parent, T)
                End If
            End If
            parent = VisualTreeHelper.GetParent(parent)
        End While
        Return Nothing
    End Function

    Private Sub RadioButton_MouseDoubleClick(sender As Object, e As Windows.Input.MouseButtonEventArgs)
        RaiseEvent ReImg(MainSource)
    End Sub

    Private Sub SeeAct_Click(sender As Object, e As Windows.RoutedEventArgs)
        RaiseEvent ReAction("Show", _Id, "")
    End Sub

    Private Sub DelAct_Click(sender As Object, e As Windows.RoutedEventArgs)
        RaiseEvent ReAction("DEL", _Id, "")
    End Sub
End Class
