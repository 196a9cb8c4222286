' Shows a vertical stack of list items (TxtLi, OcrLi, FileLi, ImgLi) and keeps one of them checked
' at a time. Each item is added with a string Id that is registered as a WPF name on CtrlBox, so
' every later lookup for select, remove, set text or set image goes through FindName. The first
' letter of that Id picks which item type the selection code casts children to. Button_Add_Click
' records that letter in ChildrenType, and NextLi then uses it to move the check up or down and
' report the newly checked entry through ReAction or ReImgSc. ObjArr tracks added items so that
' Remove_All can unregister their names, and the name "LarImg" holds a single preview Image.
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports MoluClass
Public Class ScrollBox
    Dim ChildrenType As String = "T"  'T敝就是Text文字类型。F敝就是file文件类型。A敝就是img类型。O敝就是OCR文字类型
    ''' <summary>
    ''' Items added through Button_Add_Click, in insertion order, which is the reverse of their
    ''' order in CtrlBox because new children go in at index 0.
    ''' </summary>
    Dim ObjArr As New List(Of CtrlLi)

    Public Delegate Sub ReActionEventHandler(ByVal Act As String, ByVal id As String, ByVal con As String) '如Act=Check   id=txt0001022 ,con=null。  用Cact说明操作。id说明操作的对象 con说明附加的信息
    Public Delegate Sub ReImgScEventHandler(ByVal img As ImageSource)     '用于滚动到一条信息时，同时返回图片
    Public Event ReAction As ReActionEventHandler

    '用于滚动到一条信息时，同时返回图片
    Public Event ReImgSc As ReImgScEventHandler


    ''' <summary>
    ''' Text of the placeholder label, typically a message shown when the list is empty.
    ''' </summary>
    Public Property SetData As String
        Set(value As String)
            label.Content = value
        End Set
        Get
            Return label.Content
        End Get
    End Property
    ''' <summary>
    ''' Hidden makes the grid background fully transparent (alpha 0). Any other value paints it
    ''' opaque white behind the label.
    ''' </summary>
    Public Property NoData As Visibility
        Set(value As Visibility)
            label.Visibility = value
            If value = Visibility.Hidden Then
                GridBg.Background = New SolidColorBrush(Color.FromArgb(0, 255, 255, 255))
            Else
                GridBg.Background = New SolidColorBrush(Color.FromRgb(255, 255, 255))
            End If
        End Set
        Get
            Return label.Visibility
        End Get
    End Property

    ''' <summary>
    ''' New items go to the top of the stack and become the only checked item. The name must be
    ''' registered before SelectLi runs, because SelectLi finds the item by that name. RegisterName
    ''' throws if the Id is already registered.
    ''' </summary>
    Public Sub Button_Add_Click(ByVal obj As Control, ByVal Id As String)
        CtrlBox.Children.Insert(0, obj)
        CtrlBox.RegisterName(Id, obj)
        GetCtype(Id)
        SelectLi(Id)
        ObjArr.Add(New CtrlLi(obj, Id))
    End Sub
    '添加单独的control 到滚动中
    Public Sub im_Add_Click(ByVal obj As Control, ByVal Id As String)
        ' Appended at the bottom without type tracking, selection or an ObjArr entry, so
        ' Remove_All leaves controls added here in place.
        CtrlBox.Children.Add(obj)
        CtrlBox.RegisterName(Id, obj)
    End Sub
    '取得Control控件的类型，以决定下一条 选中的控制对象
    Private Sub GetCtype(ByVal Id As String)
        ChildrenType = Left(Id, 1)  ''''左边第一个字符决定了类型
    End Sub
    ''' <summary>
    ''' Unregistering the name lets the same Id be added again later. An Id that is not found is
    ''' ignored.
    ''' </summary>
    Public Sub Button_Remove_Click(ByVal Id As String)
        Dim obj As Control = TryCast(CtrlBox.FindName(Id), Control)
        If obj Is Nothing = False Then
            CtrlBox.Children.Remove(obj)
            CtrlBox.UnregisterName(Id)
            ObjArr.RemoveAll(Function(c) c.Id = Id)
        End If
    End Sub
    Public Sub Remove_All()
        Try
            ' The count is fixed when the loop starts, and each pass removes the current head of
            ' ObjArr. Each item has its own Try, so one failed removal does not stop the rest.
            For i = 0 To ObjArr.Count - 1
                Try
                    CtrlBox.Children.Remove(ObjArr(0).Obj)
                    CtrlBox.UnregisterName(ObjArr(0).Id)
                    ObjArr.RemoveAt(0)
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' 做单条选中操作
    ''' </summary>
    Public Sub SelectLi(ByVal id As String)
        ' For the prefix's type, every child is cast to that type and unchecked, then the named
        ' item is checked. All children are therefore expected to share that type. An unknown
        ' prefix changes nothing.
        Select Case Left(id, 1)
            Case "T"
                For i As Integer = 0 To CtrlBox.Children.Count - 1
                    Dim obj As TxtLi = TryCast(CtrlBox.Children(i), TxtLi)
                    obj.IsCheck = False
                Next
                Dim li As TxtLi = TryCast(CtrlBox.FindName(id), TxtLi)
                If li Is Nothing = False Then
                    li.IsCheck = True
                End If

            Case "O"
                For i As Integer = 0 To CtrlBox.Children.Count - 1
                    Dim obj As OcrLi = TryCast(CtrlBox.Children(i), OcrLi)
                    obj.IsCheck = False
                Next
                Dim li As OcrLi = TryCast(CtrlBox.FindName(id), OcrLi)
                If li Is Nothing = False Then
                    li.IsCheck = True
                End If
            Case "F"
                For i As Integer = 0 To CtrlBox.Children.Count - 1
                    Dim obj As FileLi = TryCast(CtrlBox.Children(i), FileLi)
                    obj.IsCheck = False
                Next
                Dim li As FileLi = TryCast(CtrlBox.FindName(id), FileLi)
                If li Is Nothing = False Then
                    li.IsCheck = True
                End If
            Case "A"
                For i As Integer = 0 To CtrlBox.Children.Count - 1
                    Dim obj As ImgLi = TryCast(CtrlBox.Children(i), ImgLi)
                    obj.IsCheck = False
                Next
                Dim li As ImgLi = TryCast(CtrlBox.FindName(id), ImgLi)
                If li Is Nothing = False Then
                    li.IsCheck = True
                End If
        End Select

    End Sub
    ''' <summary>
    ''' 做单条下滚选中操作
    ''' </summary>
    Public Sub NextLi(ByVal Y As Boolean)
        ' Y True moves one item down the stack and False moves one item up. Y1 starts at 0, so
        ' when nothing is checked the top item gets selected.
        Dim Y1 As Integer = 0
        Trace.Write(ChildrenType & "===" & vbCrLf)
        Select Case ChildrenType
            Case "T"
                For i As Integer = 0 To CtrlBox.Children.Count - 1
                    Dim obj As TxtLi = TryCast(CtrlBox.Children(i), TxtLi)
                    ' Clearing the old item and recording its neighbour's index happens in the
                    ' same pass. The loop keeps going, and the next child is not checked, so it is
                    ' not matched again.
                    If obj.IsCheck = True Then '找到上次选中的对象
                        obj.IsCheck = False
                        If Y = True Then
                            Y1 = i + 1
                        Else
                            Y1 = i - 1
                        End If

                    End If
                    Trace.Write("i=" & i & " ")
                Next
                Trace.Write(Y1 & vbCrLf)
                ' Example with 5 children and index 2 checked: Y True gives Y1 = 3, so index 3 is
                ' checked and reported. At index 4, Y True gives Y1 = 5, so nothing stays checked
                ' and no event is raised. The next call then starts again from index 0.
                If Y1 < CtrlBox.Children.Count And Y1 >= 0 Then  '  Y小于控件总数 Y大于-1
                    Dim obj As TxtLi = TryCast(CtrlBox.Children(Y1), TxtLi)
                    obj.IsCheck = True
                    ' Text and OCR items report the action "XTXT" with their full text, file items
                    ' report "XFILE" with their path, and image items raise ReImgSc instead.
                    RaiseEvent ReAction("XTXT", obj.Id, obj.Text)
                ElseIf Y1 >= CtrlBox.Children.Count Then

                    Y1 = CtrlBox.Children.Count - 1
                ElseIf Y1 < 0 Then
                    Y1 = 0
                End If

            Case "O"
                For i As Integer = 0 To CtrlBox.Children.Count - 1
                    Dim obj As OcrLi = TryCast(CtrlBox.Children(i), OcrLi)
                    If obj.IsCheck = True Then
                        obj.IsCheck = False
                        If Y = True Then
                            Y1 = i + 1
                        Else
                            Y1 = i - 1
                        End If
                    End If
                Next
                If Y1 < CtrlBox.Children.Count And Y1 >= 0 Then
                    Dim obj As OcrLi = TryCast(CtrlBox.Children(Y1), OcrLi)
                    obj.IsCheck = True
                    RaiseEvent ReAction("XTXT", obj.Id, obj.Text)
                ElseIf Y1 >= CtrlBox.Children.Count Then
                    Y1 = CtrlBox.Children.Count - 1
                ElseIf Y1 < 0 Then
                    Y1 = 0
                End If
            Case "F"
                For i As Integer = 0 To CtrlBox.Children.Count - 1
                    Dim obj As FileLi = TryCast(CtrlBox.Children(i), FileLi)
                    If obj.IsCheck = True Then
                        obj.IsCheck = False
                        If Y = True Then
                            Y1 = i + 1
                        Else
                            Y1 = i - 1
                        End If
                    End If
                Next
                If Y1 < CtrlBox.Children.Count And Y1 >= 0 Then
                    Dim obj As FileLi = TryCast(CtrlBox.Children(Y1), FileLi)
                    obj.IsCheck = True
                    RaiseEvent ReAction("XFILE", obj.Id, obj.FilePath)
                ElseIf Y1 >= CtrlBox.Children.Count Then
                    Y1 = CtrlBox.Children.Count - 1
                ElseIf Y1 < 0 Then
                    Y1 = 0
                End If
            Case "A"
                For i As Integer = 0 To CtrlBox.Children.Count - 1
                    Dim obj As ImgLi = TryCast(CtrlBox.Children(i), ImgLi)
                    If obj.IsCheck = True Then
                        obj.IsCheck = False
                        If Y = True Then
                            Y1 = i + 1
                        Else
                            Y1 = i - 1
                        End If
                    End If
                Next
                If Y1 < CtrlBox.Children.Count And Y1 >= 0 Then
                    Dim obj As ImgLi = TryCast(CtrlBox.Children(Y1), ImgLi)
                    obj.IsCheck = True
                    RaiseEvent ReImgSc(obj.MainSource)
                ElseIf Y1 >= CtrlBox.Children.Count Then
                    Y1 = CtrlBox.Children.Count - 1
                ElseIf Y1 < 0 Then
                    Y1 = 0
                End If
        End Select

    End Sub
#Region "文件操作"
    Private Sub CtrlV()
        ' Sends Ctrl+V to the active window. SendWait returns only after the keystroke messages
        ' are processed.
        System.Windows.Forms.SendKeys.SendWait("^v")
        Dim th1 As New TimerTh(100)
        AddHandler th1.StopSleep, AddressOf th_StopSleep
        ThreadPool.QueueUserWorkItem(Sub() th1.Sleep())
    End Sub
    Private Sub th_StopSleep()

    End Sub

#End Region
    Public Function GetCount()
        Dim count As Integer = CtrlBox.Children.Count
        ' Opaque white when there are items. FromScRgb with alpha 0 makes the background
        ' transparent when the stack is empty.
        If count > 0 Then
            CtrlBox.Background = New SolidColorBrush(Color.FromRgb(255, 255, 255))
        Else
            CtrlBox.Background = New SolidColorBrush(Color.FromScRgb(0, 255, 255, 255))
        End If
        Return count
    End Function
#Region "Image group"
    Public Sub SetImgli_Img(ByVal id As String, ByVal img As ImageSource)
        ' Replaces the image of the ImgLi registered under id. An unknown id is ignored.
        Dim li As ImgLi = TryCast(CtrlBox.FindName(id), ImgLi)
        If li Is Nothing = False Then
            li.MainSource = img
        End If
    End Sub
    Public Function GetImgli_Img(ByVal id As String) As ImageSource
        Dim li As ImgLi = TryCast(CtrlBox.FindName(id), ImgLi)
        If li Is Nothing = False Then
            Return li.MainSource
        Else
            Return Nothing
        End If
    End Function

#End Region
#Region "Image 操作"
    Public Sub Add_image(ByVal img As Image)
        CtrlBox.Children.Add(img)
        CtrlBox.RegisterName("LarImg", img)
    End Sub
    Public Sub Set_Image(ByVal img As ImageSource)
        ' Only one preview image exists, under the fixed name "LarImg". This is also the name
        ' Add_image registers.
        Dim LarImg As Image = TryCast(CtrlBox.FindName("LarImg"), Image)
        If LarImg Is Nothing = False Then
            ' TransformToDevice holds the display scale factors. For example, at 150% scaling M11
            ' is 1.5, so a source 900 units wide gets Width 600, which shows it at one device
            ' pixel per source unit.
            Dim m As Matrix = PresentationSource.FromVisual(Application.Current.MainWindow).CompositionTarget.TransformToDevice
            Dim dpiX As Double = m.M11
            Dim dpiY As Double = m.M22
            LarImg.Width = img.Width / dpiX
            LarImg.Height = img.Height / dpiY
            ' Nearest-neighbour scaling keeps pixel edges sharp instead of blurring them.
            RenderOptions.SetBitmapScalingMode(LarImg, BitmapScalingMode.NearestNeighbor)
            GridBg.Background = New SolidColorBrush(Color.FromArgb(0, 0, 0, 0))
            LarImg.Stretch = Stretch.Uniform
            LarImg.Source = img
        Else
            ' The first call only creates and registers the image without sizing it. Later calls
            ' take the branch above.
            Dim larimg1 As New Image
            larimg1.Source = img
            CtrlBox.Children.Add(larimg1)
            CtrlBox.RegisterName("LarImg", larimg1)
        End If
    End Sub
    Public Function Get_Image(ByVal id As String) As ImageSource
        Dim li As Image = TryCast(CtrlBox.FindName(id), Image)
        If li Is Nothing = False Then
            Return li.Source
        Else
            Return Nothing
        End If
    End Function
#End Region
#Region "OCR+文字操作"
    ''' <summary>
    ''' Sets the full text of the OCR item with this Id. An unknown Id is ignored, and SetTxtText
    ''' below works the same way.
    ''' </summary>
    Public Sub SetOcrText(ByVal Id As String, ByVal str As String)
        Dim li As OcrLi = TryCast(CtrlBox.FindName(Id), OcrLi)
        If li Is Nothing = False Then
            li.Text = str
        End If
    End Sub
    Public Sub SetTxtText(ByVal Id As String, ByVal str As String)
        Dim li As TxtLi = TryCast(CtrlBox.FindName(Id), TxtLi)
        If li Is Nothing = False Then
            li.Text = str
        End If
    End Sub
#End Region
End Class
''' <summary>
''' Pairs a control with the Id it was registered under, so its name can be unregistered when it is
''' removed.
''' </summary>
Public Class CtrlLi
    Public Property Obj As Control
    Public Property Id As String
    Sub New()

    End Sub
    Sub New(ByVal o As Control, ByVal i As String)
        Obj = o
        Id = i
    End Sub
End Class
