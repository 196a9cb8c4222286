' Keeps a tray-resident clipboard history: the window joins the clipboard viewer chain, turns each
' clipboard change into a text, file or image item, records it through ClipS, and shows it in one
' of four scroll boxes (text, picture, OCR, file). Capture hotkeys make either a picture item or
' an OCR item; the OCR text arrives later from a worker thread and is marshaled onto the UI thread
' through the Dispatcher. Items raise action strings that List_ReAction dispatches to delete,
' edit, select or paste. A paste puts content on the clipboard, refocuses the window tracked by
' hwndTimer and sends Ctrl+V after a short wait, while WaitClipB stops that change being recorded
' again. Global mouse and keyboard hooks feed Fsta, whose status strings drive the edge-docking
' animations; Loaded wires the handlers and queues the background startup work.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Timers
Imports ClipControls
Imports MoluClass
Imports MoluControls
Imports RisCaptureLib
Imports System.Windows.Interop
Imports WindowsHookLib
Imports System.Windows.Media.Animation
Imports GlobalHotKey

Public Class MainWindow
    Inherits WindowBase

    Dim IsAni As Boolean = False
    ''' <summary>
    ''' Set by the capture hotkeys just before StartCaputre; OnScreenCaputred reads it to make
    ''' either an OCR item or a picture item from the captured bitmap.
    ''' </summary>
    Dim IsOcr As Boolean = False
    ''' <summary>
    ''' Size of the last capture, handed back to StartCaputre for the next one; it stays empty until
    ''' the first capture completes.
    ''' </summary>
    Dim lastSize As System.Nullable(Of System.Windows.Size)
    Private ReadOnly screenCapturer As ScreenCaputre = New ScreenCaputre()
    Dim topScroll As ScrollBox = New ScrollBox()
    ''' <summary>
    ''' False while this window is putting content on the clipboard for a paste, so DrawContent
    ''' ignores the change it causes; th_StopSleep sets it back to True once the keys are sent.
    ''' </summary>
    Dim WaitClipB As Boolean = True
    Dim TopImg As ImageSource
    ''' <summary>
    ''' Only ever grows: each tab switch gives the chosen scroll box a z-index higher than any used
    ''' before, so that box draws above the other three.
    ''' </summary>
    Dim zIndex As Int16 = 10000
    Dim UpWindow As New myWebBox
    ''' <summary>
    ''' 定时器 监控前台窗口句柄
    ''' </summary>
    Dim hwndTimer As New System.Timers.Timer
    Private meActive As Boolean = True
    ''' <summary>
    ''' Its CtrlKeyDown state decides in th_StopSleep whether a full Ctrl+V or only "v" has to be
    ''' sent.
    ''' </summary>
    Private WithEvents kHook As New KeyboardHook
    Private WithEvents mHook As New MouseHook
    Private WithEvents cHook As New ClipboardHook
    Private Drap As Boolean = False
    Private dx As Double = 1, dy As Double = 1, px As Double = 0, py As Double = 0
    Private FormRect As Rect = New Rect(0, 0, 0, 0)
    Dim RunReg As Automatic = New Automatic
    ''' <summary>
    ''' Shared between the mouse handlers, which write the cursor position and window geometry into
    ''' it, and its own Run thread, which raises ReStatus with a docking or drag status string.
    ''' </summary>
    Dim Fsta As FormStatus = New FormStatus
    ''' <summary>
    ''' Last status other than "FormDrag"; SbQueOnCompleted reads it to set the final Left once a
    ''' docking animation ends.
    ''' </summary>
    Dim Nsta As String = ""
    Dim Notify As System.Windows.Forms.NotifyIcon = New System.Windows.Forms.NotifyIcon
    ''' <summary>
    ''' Maps each hotkey setting to the id that InitHotKey registered for it; WndProc compares the
    ''' id of each WM_HOTKEY message against these values.
    ''' </summary>
    Private m_HotKeySettings As Dictionary(Of EHotKeySetting, Integer) = New Dictionary(Of EHotKeySetting, Integer)
    ''' <summary>
    ''' m_Hwnd is this window's handle, set in OnSourceInitialized; hWndNextViewer is the next
    ''' window in the clipboard viewer chain, to which clipboard messages are forwarded.
    ''' </summary>
    Dim m_Hwnd, Me_Hwnd, hWndNextViewer As IntPtr
    ''' <summary>
    ''' The last foreground window that is not this one; the paste actions bring it back.
    ''' </summary>
    Dim prevHwnd As Long
    Dim hWndSource As HwndSource
    Dim NavId As Integer = 0
    ''' <summary>
    ''' Alternates between two visual state names, so every tab switch is a real change of state and
    ''' the transition plays each time.
    ''' </summary>
    Dim imgAnimation As String = "ImageChanged1"

    ''' <summary>
    ''' Wires the capture events, starts the one-second foreground-window timer and prepares the
    ''' picture folder before any clipboard message can arrive.
    ''' </summary>
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        AddHandler screenCapturer.ScreenCaputred, AddressOf OnScreenCaputred
        AddHandler screenCapturer.ScreenCaputreCancelled, AddressOf OnScreenCaputreCancelled
        hwndTimer.Interval = 1000
        hwndTimer.Start()
        ' System.Timers raises Elapsed on a thread-pool thread, so the handler touches only
        ' prevHwnd and no WPF object.
        AddHandler hwndTimer.Elapsed, AddressOf hwndTimer_Elapsed
        Dim f As New MoluClass.Ford
        ' ClipPicPath is the folder that SaveToImage writes into, that ClipS_Show_All reloads from
        ' and that the DEL action deletes from.
        f.BulidFord(ClipPicPath)
        ' Starts with an empty clipboard, so content left over from before launch is not taken in
        ' as a new item.
        Clipboard.Clear()
    End Sub

    ''' <summary>
    ''' Every second, records the foreground window unless it is this one. Example: while the user
    ''' types in an editor, prevHwnd becomes the editor; after a click into this window the
    ''' foreground is m_Hwnd, so prevHwnd stays on the editor and the paste actions go back there.
    ''' </summary>
    Private Sub hwndTimer_Elapsed()
        Dim newHwnd As Long = GetForegroundWindow()
        If (prevHwnd <> newHwnd) And (newHwnd <> m_Hwnd) Then
            prevHwnd = newHwnd
        End If
    End Sub

    Private Sub Window_Deactivated(sender As Object, e As EventArgs) Handles Me.Deactivated
        meActive = False
    End Sub

    Private Sub Window_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        meActive = True
    End Sub

    ''' <summary>
    ''' WndProc hides the window before starting a capture; a cancelled capture shows it again and
    ''' gives it focus.
    ''' </summary>
    Private Sub OnScreenCaputreCancelled(sender As Object, e As EventArgs)
        Me.Show()
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Completes a capture. In OCR mode an OcrLi with empty text is listed at once and filled by
    ''' Show_Ocr when recognition returns; otherwise the bitmap becomes a picture item, its ClipS
    ''' record is saved and its PNG file is written last.
    ''' </summary>
    Private Sub OnScreenCaputred(sender As Object, e As ScreenCaputredEventArgs)
        Me.lastSize = New Size(e.Bmp.Width, e.Bmp.Height)
        Dim bc As ImageSource = e.Bmp
        If IsOcr Then
            Try
                Dim newImg As New ClipControls.OcrLi
                newImg.Text = ""
                AddHandler newImg.ReAction, AddressOf List_ReAction
                ' Ids are a type letter ("O" OCR, "A" picture, "T" text, "F" file) followed by the
                ' 14-digit timestamp and the unpadded milliseconds; NewWindow_ReSave relies on
                ' that first letter to find the item's box.
                newImg.Id = "O" + Format(Now, "yyyyMMddhhmmss") & Now.Millisecond
                OcrScrollBox.Button_Add_Click(newImg, newImg.Id)
                UpTh(newImg.Id, BitmapFromSource(bc))
            Catch ex As Exception
            End Try

            ' Tab indices follow the SetNavCount order: 0 text, 1 pictures, 2 OCR, 3 files.
            ShowNavId(2)
        Else
            Dim newImg As New ClipControls.ImgLi
            newImg.MainSource = bc
            AddHandler newImg.ReAction, AddressOf List_ReAction
            AddHandler newImg.ReImg, AddressOf newImg_ReImg
            newImg.Id = "A" + Format(Now, "yyyyMMddhhmmss") & Now.Millisecond
            ' For pictures the stored content is only the file name; ClipS_Show_All and the DEL
            ' action rebuild the full path from ClipPicPath.
            ClipS.Add(New ClipData(newImg.Id, "IMG", newImg.Id & ".PNG"))
            PicScrollBox.Button_Add_Click(newImg, newImg.Id)
            ClipS.SaveJson()
            ShowNavId(1)
            SaveToImage(bc, newImg.Id & ".PNG")
        End If
        ' Shows the window that was hidden for the capture.
        Me.Show()
    End Sub

    ''' <summary>
    ''' Re-encodes the WPF bitmap as BMP in memory so the OCR step receives a System.Drawing bitmap.
    ''' The stream stays open, since the bitmap reads from it for as long as it lives.
    ''' </summary>
    Private Function BitmapFromSource(bitmapsource As BitmapSource) As System.Drawing.Bitmap
        Dim outStream As New IO.MemoryStream()
        Dim enc As New BmpBitmapEncoder()
        enc.Frames.Add(BitmapFrame.Create(bitmapsource))
        enc.Save(outStream)
        Return New System.Drawing.Bitmap(outStream)
    End Function

#Region "OCR"
    ''' <summary>
    ''' Runs recognition on a new thread so the UI thread is not blocked; Postdata gets the image,
    ''' the item id and the language "en", and reports back through ReOcr on that worker thread.
    ''' </summary>
    Private Sub UpTh(id As String, img As System.Drawing.Image)
        Try
            Dim dp As New Postdata(img)
            dp.id = id
            dp.Lgg = "en"
            AddHandler dp.ReOcr, AddressOf Ocr_ReOcr
            Dim ocrThread As Threading.Thread = New Threading.Thread(AddressOf dp.RunOcr)
            ocrThread.Start()
        Catch ex As Exception
            MsgBox("OCR Error")
        End Try
    End Sub

    ''' <summary>
    ''' Called on the OCR thread; Dispatcher.Invoke blocks it until Show_Ocr has run on the UI
    ''' thread, where the list controls and ClipS are updated.
    ''' </summary>
    Private Sub Ocr_ReOcr(id As String, str As String)
        Try
            Dim newDele As New ShowOcr(AddressOf Show_Ocr)
            Me.Dispatcher.Invoke(newDele, New Object() {id, str})
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Delegate Sub ShowOcr(id As String, tx As String)
    ''' <summary>
    ''' The OCR record reaches ClipS only here, together with its recognized text; the placeholder
    ''' item listed earlier is found by id and filled in.
    ''' </summary>
    Private Sub Show_Ocr(id As String, str As String)
        Try
            ClipS.Add(New ClipData(id, "OCR", str))
            ClipS.SaveJson()
            OcrScrollBox.SetOcrText(id, str)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' The first point at which the window handle exists: WndProc is attached and the window joins
    ''' the clipboard viewer chain, keeping the previous head so messages can be passed along.
    ''' InitHotKey, run later from OnContentRendered, needs the m_Hwnd set here.
    ''' </summary>
    Protected Overrides Sub OnSourceInitialized(ByVal e As EventArgs)
        MyBase.OnSourceInitialized(e)
        Try
            m_Hwnd = New WindowInteropHelper(Me).Handle
            hWndSource = HwndSource.FromHwnd(m_Hwnd)

            If hWndSource IsNot Nothing Then
                hWndSource.AddHook(New HwndSourceHook(AddressOf WndProc))
                hWndNextViewer = SetClipboardViewer(hWndSource.Handle)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Handles the clipboard chain messages and hotkeys; every other message falls through and is
    ''' left unhandled.
    ''' </summary>
    Private Function WndProc(hWnd As IntPtr, ByVal msg As Integer, wideParam As IntPtr, longParam As IntPtr, ByRef handled As Boolean) As IntPtr
        Select Case msg
            Case 781 ' WM_CHANGECBCHAIN
                ' The window leaving the chain is our successor, so its own successor (lParam)
                ' takes its place; otherwise the notice is forwarded down the chain.
                If wideParam = hWndNextViewer Then
                    hWndNextViewer = longParam
                ElseIf hWndNextViewer <> IntPtr.Zero Then
                    SendMessage(hWndNextViewer, msg, wideParam, longParam)
                End If
                Exit Select
            Case 776 ' WM_DRAWCLIPBOARD
                ' Records the new clipboard content, then forwards the message so later viewers in
                ' the chain also see the change.
                DrawContent()
                SendMessage(hWndNextViewer, msg, wideParam, longParam)
                Exit Select
            Case WM_HOTKEY
                ' For WM_HOTKEY the wParam carries the registered hotkey id.
                Dim id As Integer = wideParam.ToInt32()
                If id = m_HotKeySettings(EHotKeySetting.FULL_SCREEN_CAPTURE) Then
                    IsOcr = False
                    ' The window is hidden while the capture runs; both capture events show it
                    ' again.
                    Me.Hide()
                    screenCapturer.StartCaputre(10, lastSize)
                ElseIf id = m_HotKeySettings(EHotKeySetting.FULL_SCREEN_CAPTURES) Then
                    IsOcr = True
                    Me.Hide()
                    screenCapturer.StartCaputre(10, lastSize)
                ElseIf id = m_HotKeySettings(EHotKeySetting.PREVIOUS_CLIP) Then
                    ' PREVIOUS_CLIP passes True and NEXT_CLIP passes False to NextLi of whichever
                    ' scroll box is on top.
                    Dim d As ScrollHandel = New ScrollHandel(AddressOf InvokeNext)
                    Me.Dispatcher.Invoke(d, {True})
                ElseIf id = m_HotKeySettings(EHotKeySetting.NEXT_CLIP) Then
                    Dim d As ScrollHandel = New ScrollHandel(AddressOf InvokeNext)
                    Me.Dispatcher.Invoke(d, {False})
                ElseIf id = m_HotKeySettings(EHotKeySetting.WINDOW_FRONT) Then
                    ' Opacity moves in steps of 0.05 and stops at 1 going up and at about 0.2
                    ' going down; for example 0.95 becomes 1.0, and a further press leaves it
                    ' there.
                    If Me.Opacity < 1 Then Me.Opacity = Me.Opacity + 0.05
                ElseIf id = m_HotKeySettings(EHotKeySetting.WINDOW_BACK) Then
                    If Me.Opacity > 0.2 Then Me.Opacity = Me.Opacity - 0.05
                End If
                ' Only hotkey messages are marked handled; the clipboard messages are left for
                ' default processing.
                handled = True
                Exit Select
        End Select
        ' Every message that passes through here puts the window back on top.
        Me.Topmost = True
        Return IntPtr.Zero
    End Function
    Delegate Sub ScrollHandel(b As Boolean)
    Private Sub InvokeNext(b As Boolean)
        Trace.Write("InvokeNext" & vbCrLf)
        topScroll.NextLi(b)
    End Sub
    ''' <summary>
    ''' Checks text first, then a file drop list, then an image, so content offered in several
    ''' formats becomes one item of the first matching kind. Each branch returns early while
    ''' WaitClipB is False; RTF-only content adds nothing, and errors are only traced.
    ''' </summary>
    Private Sub DrawContent()
        Try
            If Clipboard.ContainsText Then
                If WaitClipB = False Then Exit Sub
                Dim newTxt As TxtLi = New TxtLi
                newTxt.Margin = New Thickness(0, 0, 0, 0)
                newTxt.Text = Clipboard.GetText
                AddHandler newTxt.ReAction, AddressOf List_ReAction
                newTxt.Id = "T" & Format(Now, "yyyyMMddhhmmss") & Now.Millisecond
                ClipS.Add(New ClipData(newTxt.Id, "TXT", newTxt.Text))
                TxtScrollBox.Button_Add_Click(newTxt, newTxt.Id)
                ClipS.SaveJson()
                ShowNavId(0)
            ElseIf Clipboard.ContainsFileDropList Then
                If WaitClipB = False Then Exit Sub
                Dim FilePaths As System.Collections.Specialized.StringCollection = Clipboard.GetFileDropList()
                ' Each path in the drop list becomes its own FileLi and ClipS record, its id ending
                ' in "_" and the path's index. The history is saved once, after the loop.
                For i As Int16 = 0 To FilePaths.Count - 1
                    Dim newFile As FileLi = New FileLi
                    newFile.Id = "F" & Format(Now, "yyyyMMddhhmmss") & Now.Millisecond & "_" & i
                    newFile.FilePath = FilePaths(i)
                    Dim iAttributes As New MoluClass.FileAttributes
                    ' The list icon is read from the file at that path.
                    newFile.Image = IconUtilities.ToImageSource(iAttributes.getIcon(FilePaths(i)))
                    AddHandler newFile.ReAction, AddressOf List_ReAction
                    ClipS.Add(New ClipData(newFile.Id, "File", newFile.FilePath))
                    FileScrollBox.Button_Add_Click(newFile, newFile.Id)
                Next
                ClipS.SaveJson()
                ShowNavId(3)
            ElseIf Clipboard.ContainsImage Then
                If WaitClipB = False Then Exit Sub
                Dim newImg As New ClipControls.ImgLi
                ' The image is read through the Windows Forms clipboard and converted to a WPF
                ' source, and written to disk before its record is added.
                Dim bi As ImageSource = BitMapUtilities.ToImageSource(System.Windows.Forms.Clipboard.GetImage)
                newImg.Id = "A" & Format(Now, "yyyyMMddhhmmss") & Now.Millisecond
                SaveToImage(bi, newImg.Id & ".PNG")

                newImg.MainSource = bi
                AddHandler newImg.ReAction, AddressOf List_ReAction
                AddHandler newImg.ReImg, AddressOf newImg_ReImg
                ClipS.Add(New ClipData(newImg.Id, "IMG", newImg.Id & ".PNG"))
                PicScrollBox.Button_Add_Click(newImg, newImg.Id)
                ClipS.SaveJson()
                ShowNavId(1)
            ElseIf Clipboard.ContainsData(DataFormats.Rtf) Then
            End If
        Catch ex As Exception
            Trace.Write(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Central handler for items and scroll boxes: a is the action code, id the item and con its
    ''' content. The delete codes remove the item from its box, refresh the counts and drop the
    ''' ClipS record; the "v" codes paste into prevHwnd; the "X" codes paste into whatever window
    ''' has focus.
    ''' </summary>
    Private Sub List_ReAction(ByVal a As String, ByVal id As String, con As String)
        Try
            Select Case a
                Case "DEL"
                    PicScrollBox.Button_Remove_Click(id)
                    SetNavCount()
                    ClipS.Del(id)
                    ' The file name is rebuilt from the id the same way SaveToImage named it.
                    System.IO.File.Delete(ClipPicPath & "\" & id & ".PNG")
                Case "fDel"
                    FileScrollBox.Button_Remove_Click(id)
                    SetNavCount()
                    ClipS.Del(id)
                Case "tDel"
                    TxtScrollBox.Button_Remove_Click(id)
                    SetNavCount()
                    ClipS.Del(id)
                Case "oDel"
                    OcrScrollBox.Button_Remove_Click(id)
                    SetNavCount()
                    ClipS.Del(id)
                Case "FileS"
                    Dim sf As New MoluClass.FordOpen
                    sf.SelectFile(con)
                Case "Show"
                    Dim nw As New Window2
                    nw.WindowStartupLocation = Windows.WindowStartupLocation.CenterScreen
                    nw.Show()
                    ' The image is handed to the viewer window after it has been shown.
                    nw.ShowImg = PicScrollBox.GetImgli_Img(id)
                Case "Edit"
                    Dim nt As New WindowText
                    nt.WindowStartupLocation = Windows.WindowStartupLocation.CenterScreen
                    ' The edited text comes back through NewWindow_ReSave keyed by the item id.
                    AddHandler nt.ReSave, AddressOf NewWindow_ReSave
                    nt.Id = id
                    nt.ConText = con
                    nt.Show()
                Case "Clip"
                Case "tCheck"
                    TxtScrollBox.SelectLi(id)
                Case "oCheck"
                    OcrScrollBox.SelectLi(id)
                Case "fCheck"
                    FileScrollBox.SelectLi(id)
                Case "aCheck"
                    PicScrollBox.SelectLi(id)
                Case "vTXT", "vOCR"
                    ' Capture is switched off before SetText, so the clipboard change it triggers
                    ' does not add a duplicate item.
                    WaitClipB = False
                    Clipboard.SetText(con)
                    ' Focus returns to the last outside window recorded by hwndTimer, so the keys
                    ' sent later land there.
                    SetForegroundWindow(prevHwnd)
                    meActive = False
                    Dim tths As TimerTh = New TimerTh(50)
                    AddHandler tths.StopSleep, AddressOf th_StopSleep
                    ' The wait runs on a pool thread so the UI thread stays free while the target
                    ' window takes focus; StopSleep then leads to th_StopSleep, which sends the
                    ' paste.
                    Threading.ThreadPool.QueueUserWorkItem(Sub() tths.Sleep())
                Case "vFile"
                    WaitClipB = False
                    ' The clipboard gets a drop list holding just this one path.
                    Clipboard.SetFileDropList(New Collections.Specialized.StringCollection From {
                                              con})
                    SetForegroundWindow(prevHwnd)
                    meActive = False
                    Dim tths As TimerTh = New TimerTh(100)
                    AddHandler tths.StopSleep, AddressOf th_StopSleep
                    Threading.ThreadPool.QueueUserWorkItem(Sub() tths.Sleep())
                Case "XTXT", "XOCR"
                    ' Same as the "v" codes except that focus is not moved; the paste goes to
                    ' whichever window is active.
                    WaitClipB = False
                    Clipboard.SetText(con)
                    Dim tths As TimerTh = New TimerTh(50)
                    AddHandler tths.StopSleep, AddressOf th_StopSleep
                    Threading.ThreadPool.QueueUserWorkItem(Sub() tths.Sleep())
                Case "XFILE"
                    WaitClipB = False
                    Clipboard.SetFileDropList(New Collections.Specialized.StringCollection From {
                                             con})
                    Dim tths As TimerTh = New TimerTh(50)
                    AddHandler tths.StopSleep, AddressOf th_StopSleep
                    Threading.ThreadPool.QueueUserWorkItem(Sub() tths.Sleep())
            End Select
        Catch ex As Exception
            ' WPF clipboard calls throw when another process holds the clipboard open; that
            ' failure ends up in this message box.
            MsgBox(ex.Message & vbCrLf & "Possible reasons:System conflicts caused by other clipboard software." & vbCrLf & "Workaround:Try to close the other clipboard software, if still can not run properly, please send an email to admin@vendor.example, I will help you solve this bug")
        End Try

    End Sub
    ''' <summary>
    ''' Selects the tab by index, then refreshes all four counts.
    ''' </summary>
    Private Sub ShowNavId(id As Integer)
        TopNav.SetLiId = id
        SetNavCount()
    End Sub
    Private Sub SetNavCount()
        ' Counts in the order text, pictures, OCR, files, each followed by a comma; e.g. 3 texts,
        ' 1 picture, no OCR and 2 files give "3,1,0,2,".
        TopNav.SetValues = TxtScrollBox.GetCount() & "," & PicScrollBox.GetCount() & "," & OcrScrollBox.GetCount() & "," & FileScrollBox.GetCount() & ","
    End Sub
    ''' <summary>
    ''' Writes the image as PNG under ClipPicPath; FileMode.Create overwrites any file of the same
    ''' name.
    ''' </summary>
    Private Sub SaveToImage(ByVal bit As BitmapSource, ByVal fileName As String)
        Using filestream As New IO.FileStream(ClipPicPath & "\" & fileName, IO.FileMode.Create)
            Dim encoder As New System.Windows.Media.Imaging.PngBitmapEncoder
            encoder.Frames.Add(BitmapFrame.Create(bit))
            encoder.Save(filestream)
        End Using
    End Sub
    ''' <summary>
    ''' Pastes an image the same way the "v" actions paste text: capture off, clipboard set, focus
    ''' back to prevHwnd, keys sent after the wait.
    ''' </summary>
    Private Sub newImg_ReImg(img As ImageSource)
        WaitClipB = False
        TopImg = img
        Clipboard.SetImage(TopImg)
        SetForegroundWindow(prevHwnd)
        meActive = False
        Dim tths As TimerTh = New TimerTh(200)
        AddHandler tths.StopSleep, AddressOf th_StopSleep
        Threading.ThreadPool.QueueUserWorkItem(Sub() tths.Sleep())
    End Sub
    ''' <summary>
    ''' If Ctrl is still held, sending "v" alone completes Ctrl+V; otherwise "^v" sends both keys.
    ''' Send failures are ignored.
    ''' </summary>
    Private Sub th_StopSleep(ByVal b As Object)
        Try
            If kHook.CtrlKeyDown Then
                System.Windows.Forms.SendKeys.SendWait("v")
            Else
                System.Windows.Forms.SendKeys.SendWait("^v")
            End If

        Catch ex As Exception

        End Try
        ' Capture is switched back on only after the paste keys have gone out.
        WaitClipB = True
    End Sub
    ''' <summary>
    ''' The first letter of the id picks the list to update: "T" text, "O" OCR. Other prefixes only
    ''' have their ClipS record updated.
    ''' </summary>
    Private Sub NewWindow_ReSave(id As String, con As String)
        Dim tid As String = Strings.Left(id, 1)
        Select Case tid
            Case "T"
                TxtScrollBox.SetTxtText(id, con)
            Case "O"
                OcrScrollBox.SetOcrText(id, con)
        End Select
        ClipS.Up(id, con)
    End Sub
    Private Sub TopNav_Loaded(sender As Object, e As RoutedEventArgs)
        AddHandler TopNav.BtnClik, AddressOf TopNav_BtnClik
        ' Initial counts before any item exists.
        TopNav.SetValues = "0,0,0,0"
    End Sub
    ''' <summary>
    ''' Each button plays the switch transition and raises the matching scroll box.
    ''' </summary>
    Private Sub TopNav_BtnClik(Act As String)
        Select Case Act
            Case "Txt"
                ShowEff()
                HideAllScro("TxtScrollBox")
            Case "Pic"
                ShowEff()
                HideAllScro("PicScrollBox")
            Case "Ocr"
                ShowEff()
                HideAllScro("OcrScrollBox")
            Case "File"
                ShowEff()
                HideAllScro("FileScrollBox")
        End Select
    End Sub
    Private Sub ShowEff()
        If imgAnimation.Equals("ImageChanged1") Then
            imgAnimation = "ImageChanged2"
        Else
            imgAnimation = "ImageChanged1"
        End If
        ' Alternating the state name makes every call a real state change, so the transition runs
        ' again.
        VisualStateManager.GoToElementState(LayoutRoot, imgAnimation, True)
    End Sub
    ''' <summary>
    ''' Raises the box named n above the others with a new z-index and makes it topScroll, the box
    ''' that the clip hotkeys and the Clear action work on; no box is hidden.
    ''' </summary>
    Private Sub HideAllScro(ByVal n As String)
        Try
            Dim L As ScrollBox
            For Each L In ScrollBox.Children
                If L.Name = n Then
                    zIndex += 1
                    Panel.SetZIndex(L, zIndex)
                    topScroll = L
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' 读取历史记录
    ''' </summary>
    ''' <param name="d"></param>
    Private Sub ClipS_reData(d As ClipData)
        ' Raised by ClipS for each stored record while the history loads on a pool thread; Invoke
        ' builds the item on the UI thread.
        Dim newDele As New ClipS_Show_Handel(AddressOf ClipS_Show_All)
        Me.Dispatcher.Invoke(newDele, New Object() {d})
    End Sub
    Delegate Sub ClipS_Show_Handel(d As ClipData)
    ''' <summary>
    ''' Rebuilds one list item from a stored record without adding it to ClipS again, since the
    ''' record already exists. Unknown types are skipped, errors are swallowed, and the text tab is
    ''' selected after each record.
    ''' </summary>
    Private Sub ClipS_Show_All(d As ClipData)
        Try
            Select Case d.Type
                Case "IMG"
                    Dim newImg As New ImgLi
                    Dim newSource As New BitmapImage
                    newSource.BeginInit()
                    newSource.UriSource = New Uri(ClipPicPath & "\" & d.Content)
                    ' OnLoad decodes the whole file at EndInit and closes it, so the PNG is not
                    ' kept open and a later DEL can delete it.
                    newSource.CacheOption = BitmapCacheOption.OnLoad
                    newSource.EndInit()
                    newImg.MainSource = newSource
                    AddHandler newImg.ReAction, AddressOf List_ReAction
                    AddHandler newImg.ReImg, AddressOf newImg_ReImg
                    newImg.Id = d.id
                    PicScrollBox.Button_Add_Click(newImg, newImg.Id)
                Case "File"
                    Dim newFile As FileLi = New FileLi
                    newFile.Id = d.id
                    newFile.FilePath = d.Content
                    newFile.Image = MoluClass.IconUtilities.ToImageSource(New MoluClass.FileAttributes().getIcon(d.Content))
                    AddHandler newFile.ReAction, AddressOf List_ReAction
                    FileScrollBox.Button_Add_Click(newFile, newFile.Id)
                Case "TXT"
                    Dim newTxt As TxtLi = New TxtLi
                    newTxt.Text = d.Content
                    AddHandler newTxt.ReAction, AddressOf List_ReAction
                    newTxt.Id = d.id
                    TxtScrollBox.Button_Add_Click(newTxt, newTxt.Id)
                Case "OCR"
                    Dim newTxt As OcrLi = New OcrLi
                    newTxt.Text = d.Content
                    AddHandler newTxt.ReAction, AddressOf List_ReAction
                    newTxt.Id = d.id
                    OcrScrollBox.Button_Add_Click(newTxt, newTxt.Id)
            End Select

            ShowNavId(0)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Handles the bottom bar: "Clear" empties the top box and drops all ClipS records of its type,
    ''' "Lock" and "sLock" toggle hotkeys and start-up entry, and the remaining codes open a page or
    ''' another window.
    ''' </summary>
    Private Sub NowBottom_ReBottomAct(ByVal s As String)

        Select Case s
            Case "Clear"
                topScroll.Remove_All()
                SetNavCount()
                Select Case topScroll.Name
                    Case "PicScrollBox"
                        ClipS.DelList("IMG")
                    Case "FileScrollBox"
                        ClipS.DelList("File")
                    Case "OcrScrollBox"
                        ClipS.DelList("OCR")
                    Case "TxtScrollBox"
                        ClipS.DelList("TXT")
                End Select
            Case "Lock"
                ' Lock starts from the default hotkey list each time and re-registers it with
                ' every entry's IsUsable flipped together.
                Dim UlockHotkey = HotKeySettingsManager.Instance.LoadDefaultHotKey()
                If NowBottom.LockKey = True Then
                    NowBottom.LockKey = False
                    For i As Integer = 0 To UlockHotkey.Count - 1
                        UlockHotkey(i).IsUsable = True
                    Next
                Else
                    NowBottom.LockKey = True
                    For i As Integer = 0 To UlockHotkey.Count - 1
                        UlockHotkey(i).IsUsable = False
                    Next
                End If
                InitHotKey(UlockHotkey)
            Case "sLock"
                If NowBottom.StartLock Then
                    NowBottom.StartLock = False
                    ' RunReg writes or deletes an entry named SoftName that holds the executable
                    ' path, BaseDirectory followed by SoftMain.
                    RunReg.DeleteKey(SoftName)
                Else
                    NowBottom.StartLock = True
                    RunReg.WriteKey(SoftName, AppDomain.CurrentDomain.BaseDirectory & SoftMain)
                End If
            Case "HomePage"
                ' Process.Start with a web address opens it in the default browser.
                Process.Start("http://www.vendor.example")
            Case "ShowUpWindow"
                ' UpOk comes from the background version check through UpGO.
                If NowBottom.UpOk Then
                    UpWindow.hider = True
                    UpWindow.MinWidth = 500
                    UpWindow.MaxWidth = 500
                    UpWindow.MinHeight = 700
                    UpWindow.MaxHeight = 700
                    UpWindow.WindowStartupLocation = Windows.WindowStartupLocation.CenterScreen
                    UpWindow.Show()
                    UpWindow.Url = "http://www.product.example/vlogs.aspx"
                Else
                    MsgBox("You are currently using the latest version, no need to upgrade")
                End If
            Case "Donate"
                Process.Start("https://www.paypal.me/example")
            Case "Union"
                Dim nt As New Union
                nt.Show()
        End Select
    End Sub
    ''' <summary>
    ''' 全局热键
    ''' </summary>
    Protected Overrides Sub OnContentRendered(e As EventArgs)
        ' Registers the default hotkeys once the content is rendered, which is after
        ' OnSourceInitialized has set m_Hwnd.
        InitHotKey()
    End Sub

    ''' <summary>
    ''' Called when the hotkey settings change; re-registers with the new list and reports success.
    ''' </summary>
    Private Function Instance_RegisterGlobalHotKeyEvent(hotKeyModelList As System.Collections.ObjectModel.ObservableCollection(Of HotKeyModel)) As Boolean
        Return InitHotKey(hotKeyModelList)
    End Function
    Private Sub btnOpenHotkeySetting_Click(sender As Object, e As RoutedEventArgs)
    End Sub
    Private Function InitHotKey(Optional HotKeyModelList As System.Collections.ObjectModel.ObservableCollection(Of HotKeyModel) = Nothing) As Boolean
        ' With no list given, the default hotkeys are registered. m_HotKeySettings, passed here,
        ' is what WndProc matches hotkey ids against. A failed registration is shown and returns
        ' False.
        Dim errorMsg As String = HotKeyHelper.RegisterGlobalHotKey(If(HotKeyModelList, HotKeySettingsManager.Instance.LoadDefaultHotKey()), m_Hwnd, m_HotKeySettings)
        If Not String.IsNullOrEmpty(errorMsg) Then
            MsgBox("These hotkeys could not be registered:" & vbCrLf & errorMsg)
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Each global mouse move stores the cursor position and the current window geometry in Fsta,
    ''' whose own thread decides whether to dock, hide or drag.
    ''' </summary>
    Private Sub mHook_MouseMove(ByVal sender As Object,
                                ByVal e As WindowsHookLib.MouseEventArgs) Handles mHook.MouseMove
        Fsta.X = e.X
        Fsta.Y = e.Y
        Fsta.Width = Me.Width
        Fsta.Height = Me.Height
        Fsta.Left = Me.Left
        Fsta.Top = Me.Top
    End Sub
    ''' <summary>
    ''' Animates property p of this window from f to t over the duration tt, parsed as a TimeSpan
    ''' ("0:0:0.1" is 100 ms). When f equals t nothing is started, so SbQueOnCompleted does not run.
    ''' </summary>
    Private Sub Anima(ByVal f As Integer, ByVal t As Integer, ByVal tt As String, p As DependencyProperty, w As String)
        Dim _sb As New Storyboard
        Dim _da As New DoubleAnimation
        _da.From = f
        _da.To = t
        If Not f = t Then
            _da.Duration = New System.Windows.Duration(TimeSpan.Parse(tt))
            Storyboard.SetTarget(_da, Me)
            Storyboard.SetTargetProperty(_da, New PropertyPath(p))
            _sb.Children.Add(_da)
            ' With FillBehavior.Stop the property falls back to its base value when the animation
            ' ends, so SbQueOnCompleted sets the final Left explicitly.
            _sb.FillBehavior = System.Windows.Media.Animation.FillBehavior.Stop
            AddHandler _sb.Completed, AddressOf SbQueOnCompleted
            _sb.Begin()
        End If

    End Sub
    ''' <summary>
    ''' Fixes Left at the end position of the last docking status. HideRight leaves a one-pixel
    ''' strip on screen (on a 1920-wide screen Left becomes 1919); HideLeft moves the window fully
    ''' off the left edge.
    ''' </summary>
    Private Sub SbQueOnCompleted(ByVal sender As Object, ByVal eventArgs As EventArgs)
        Select Case Nsta
            Case "ShowRight"
                Me.Left = SystemParameters.PrimaryScreenWidth - Me.Width
            Case "HideRight"
                Me.Left = SystemParameters.PrimaryScreenWidth - 1
            Case "ShowTop"
            Case "ShowLeft"
                Me.Left = 0
            Case "HideLeft"
                Me.Left = -Me.Width
            Case "HideTop"
        End Select

    End Sub
    ''' <summary>
    ''' Records that the left button is down and where in the window it was pressed; FormDrag keeps
    ''' that grab offset while moving.
    ''' </summary>
    Private Sub MainWindow_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles Me.MouseDown
        If e.LeftButton Then
            Fsta.Press = True
            Fsta.Px = e.GetPosition(Me).X
            Fsta.Py = e.GetPosition(Me).Y
        End If
    End Sub
    ''' <summary>
    ''' The global hook ends the press even when the button is released outside the window.
    ''' </summary>
    Private Sub mHook_MouseUp(ByVal sender As Object,
                              ByVal e As WindowsHookLib.MouseEventArgs) Handles mHook.MouseUp
        Fsta.Press = False
    End Sub
    Private Sub MainWindow_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        FormRect = New Rect(Me.Left, Me.Top, Me.Width, Me.Height)
    End Sub


    ''' <summary>
    ''' Installs the hooks, seeds Fsta and starts its thread, attaches every handler, then queues
    ''' the background work. If UnionFile is missing the program ends at once.
    ''' </summary>
    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            Me.Topmost = True
            mHook.InstallHook()
            kHook.InstallHook()
            AddHandler Fsta.ReStatus, AddressOf Fsta_ReStatus
            With Fsta
                .X = 800
                .Y = 600
                .Width = Me.Width
                .Height = Me.Height
                .Press = False
                .Left = Me.Left
                .Top = Me.Top
            End With
            Dim Fth As Threading.Thread = New Threading.Thread(AddressOf Fsta.Run)
            Fth.Start()
            ' Both ClipS handlers are attached before ReadJson is queued further down, so every
            ' record it reports is shown.
            AddHandler ClipS.reData, AddressOf ClipS_reData
            AddHandler ClipS.Read_json, AddressOf ClipS_Read_json

            AddHandler Notify.MouseDoubleClick, AddressOf NotifyIcon1_MouseDoubleClick
            AddHandler TxtScrollBox.ReAction, AddressOf List_ReAction
            AddHandler PicScrollBox.ReAction, AddressOf List_ReAction
            AddHandler OcrScrollBox.ReAction, AddressOf List_ReAction
            AddHandler FileScrollBox.ReAction, AddressOf List_ReAction
            AddHandler PicScrollBox.ReImgSc, AddressOf newImg_ReImg
            AddHandler HotKeySettingsManager.Instance.RegisterGlobalHotKeyEvent, AddressOf Instance_RegisterGlobalHotKeyEvent
            Notify.Icon = My.Resources.Clip
            Notify.Text = "CyvaLin"
            Notify.Visible = True
            topScroll = TxtScrollBox
            Dim ff As New MoluClass.Ford
            If Not ff.blnFileExist(UnionFile) Then
                MsgBox("The program is not complete, can not continue to run, please re-download")
                End
            End If
            Dim Cver As Verify = New Verify
            AddHandler Cver.reVip, AddressOf VALI_reVip
            AddHandler Cver.ReOver, AddressOf VALI_ReOver
            ThreadPool.QueueUserWorkItem(Sub() Cver.Vali())
            ThreadPool.QueueUserWorkItem(Sub() Cver.OverDay())
            Dim mi As New MoluClass.id
            Dim machineId As String = mi.GetId
            Dim moluDes As New MyDes(machineId, UnionFile)
            ThreadPool.QueueUserWorkItem(Sub() moluDes.WriteStr())
            ' The history loads on a pool thread; each record comes back through ClipS_reData.
            ThreadPool.QueueUserWorkItem(AddressOf ClipS.ReadJson)
            Dim up As MoluClass.update = New update(Website, SoftMain, SoftName, version)
            AddHandler up.ReVersion, AddressOf upth_ReVersion
            ThreadPool.QueueUserWorkItem(Sub() up.GetNewVersion())
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Raised from the version check on a pool thread; Invoke sets UpOk on the UI thread.
    ''' </summary>
    Private Sub upth_ReVersion(ByVal b As Boolean)
        Try
            Dim newDele As New DelegateHandler(AddressOf UpGO)
            Me.Dispatcher.Invoke(newDele, New Object() {b})
        Catch ex As Exception

        End Try
    End Sub
    Delegate Sub DelegateHandler(up As Boolean)
    Private Sub UpGO(ByVal b As Boolean)
        NowBottom.UpOk = b
    End Sub
    ''' <summary>
    ''' The day count is marshaled to SetPicon on the UI thread.
    ''' </summary>
    Private Sub VALI_ReOver(d As Integer)
        Dim newDele As New PiconHandel(AddressOf SetPicon)
        Me.Dispatcher.Invoke(newDele, New Object() {d})
    End Sub
    Delegate Sub PiconHandel(ByVal i As Integer)
    ''' <summary>
    ''' Sets both flags directly on the calling thread, without the Dispatcher.
    ''' </summary>
    Private Sub VALI_reVip(V As Boolean, U As Boolean)
        Isvip = V
        IsUnion = U
    End Sub
    ''' <summary>
    ''' Picks the icon glyph and color from the day count d, testing in order. Examples: 30 takes
    ''' the first branch, 22 the second, 15 the third, 5 the fourth; 0 or less takes the last and
    ''' also shows BorderMask. The tooltip is set only when d is below 100.
    ''' </summary>
    Private Sub SetPicon(d As Integer)

        If d >= 25 Then
            PIcon = ToCN("F240")
            PIconForeground = New System.Windows.Media.SolidColorBrush(Windows.Media.Color.FromRgb(255, 255, 255))
        ElseIf d > 20 Then
            PIcon = ToCN("F241")
            PIconForeground = New System.Windows.Media.SolidColorBrush(Windows.Media.Color.FromRgb(125, 255, 125))
        ElseIf d < 25 And d >= 10 Then
            PIcon = ToCN("F242")
            PIconForeground = New System.Windows.Media.SolidColorBrush(Windows.Media.Color.FromRgb(0, 255, 0))
        ElseIf d < 10 And d > 0 Then
            PIcon = ToCN("F243")
            PIconForeground = New System.Windows.Media.SolidColorBrush(Windows.Media.Color.FromRgb(255, 125, 0))
        ElseIf d <= 0 Then
            PIcon = ToCN("F244")
            PIconForeground = New System.Windows.Media.SolidColorBrush(Windows.Media.Color.FromRgb(255, 0, 0))
            BorderMask.Visibility = Visibility.Visible
        End If
        If d < 100 Then
            pToolTip = "Evaluation version: " & d & " day(s) left"
        End If
    End Sub
    ''' <summary>
    ''' Turns four hex digits into one UTF-16 character: the first two give the high byte, stored at
    ''' index 1 because Encoding.Unicode is little-endian. Example: "1234" gives the bytes 34h and
    ''' 12h, which decode to U+1234.
    ''' </summary>
    Private Function ToCN(srcText As String) As String
        Dim arr(1) As Byte
        arr(1) = Byte.Parse(Int32.Parse(srcText.Substring(0, 2), Globalization.NumberStyles.HexNumber).ToString)
        arr(0) = Byte.Parse(Int32.Parse(srcText.Substring(2), Globalization.NumberStyles.HexNumber).ToString)
        Return System.Text.Encoding.Unicode.GetString(arr)
    End Function
    Private Sub ClipS_Read_json()

    End Sub

    ''' <summary>
    ''' 窗体动画
    ''' </summary>
    Private Sub Fsta_ReStatus(ByVal e As String)
        ' Fsta raises its status from its own thread; Invoke runs RunFormHandel on the UI thread.
        Dim upDele As New FormHandel(AddressOf RunFormHandel)
        Me.Dispatcher.Invoke(upDele, New Object() {e})
    End Sub
    ''' <summary>
    ''' Docking statuses snap the window to the top at full work-area height with no shadow width
    ''' and animate Left over 0.1 s. "FormDrag" is not kept in Nsta, so the last docking status
    ''' survives a drag.
    ''' </summary>
    Private Sub RunFormHandel(ByVal s As String)
        If Not s = "FormDrag" Then
            Nsta = s
        End If
        Select Case s
            Case "ShowRight"
                Me.Top = 0
                Me.Height = SystemParameters.WorkArea.Height
                Me.SdWidth = 0
                Anima(Me.Left, SystemParameters.PrimaryScreenWidth - Me.Width, "0:0:0.1", System.Windows.Window.LeftProperty, "1-" & Now.Millisecond)
            Case "HideRight"
                Me.Top = 0
                Me.Height = SystemParameters.WorkArea.Height
                Me.SdWidth = 0
                Anima(Me.Left, SystemParameters.PrimaryScreenWidth - 1, "0:0:0.1", System.Windows.Window.LeftProperty, "2-" & Now.Millisecond)
            Case "ShowTop"
            Case "ShowLeft"
                Me.Top = 0
                Me.Height = SystemParameters.WorkArea.Height
                Me.SdWidth = 0
                Anima(Me.Left, 0, "0:0:0.1", System.Windows.Window.LeftProperty, "2-" & Now.Millisecond)
            Case "HideLeft"
                Me.Top = 0
                Me.Height = SystemParameters.WorkArea.Height
                Me.SdWidth = 0
                Anima(Me.Left, -Me.Width, "0:0:0.1", System.Windows.Window.LeftProperty, "2-" & Now.Millisecond)
            Case "HideTop"
            Case "FormDrag"
                ' Keeps the grab offset: with the cursor at (900, 400) and the press recorded at
                ' (50, 10) inside the window, Left becomes 850 and Top 390.
                Me.Top = Fsta.Y - Fsta.Py
                Me.Left = Fsta.X - Fsta.Px
                Me.Height = 600
                Me.SdWidth = 8
        End Select
    End Sub
    Delegate Sub FormHandel(ByVal s As String)
    ''' <summary>
    ''' The taskbar button is hidden while minimized; the tray icon's double-click brings the window
    ''' back.
    ''' </summary>
    Private Sub MainWindow_StateChanged(sender As Object, e As EventArgs) Handles Me.StateChanged
        If Me.WindowState = WindowState.Minimized Then
            Me.ShowInTaskbar = False
        Else
            Me.ShowInTaskbar = True
        End If
    End Sub

    Private Sub MainWindow_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
        ' Disposing the tray icon removes it from the notification area.
        Notify.Dispose()
    End Sub

    ''' <summary>
    ''' Restores the window and centers it on the primary screen. Height is set before Top is
    ''' computed, so centering uses 600: on a 1080-pixel-high screen Top becomes 240.
    ''' </summary>
    Private Sub NotifyIcon1_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Me.WindowState = WindowState.Normal
        Me.Left = (System.Windows.SystemParameters.PrimaryScreenWidth - Me.Width) / 2
        Me.Height = 600
        Me.Top = (System.Windows.SystemParameters.PrimaryScreenHeight - Me.Height) / 2
        Me.Show()
    End Sub

    ''' <summary>
    ''' Leaves the clipboard viewer chain, handing over hWndNextViewer so the chain stays linked,
    ''' detaches WndProc and ends the process; an exception ends it as well.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            Notify.Dispose()
            ChangeClipboardChain(hWndSource.Handle, hWndNextViewer)
            hWndNextViewer = IntPtr.Zero
            hWndSource.RemoveHook(New HwndSourceHook(AddressOf WndProc))
            End
        Catch ex As Exception
            End
        End Try

    End Sub

    Private Sub MButton_Click(sender As Object, e As RoutedEventArgs)
        ' Hides the mask that SetPicon shows when no days are left.
        BorderMask.Visibility = Visibility.Hidden
    End Sub

    Private Sub OpenBuy()
        ' Opens the purchase page with this machine's id, trimmed and upper-cased, as a query
        ' value.
        Process.Start("http://www.product.example/buysoft.aspx?u=" & UCase(Trim(New MoluClass.id().GetId())))
    End Sub

    ''' <summary>
    ''' "Power" opens the purchase page; "Close" ends the process at once.
    ''' </summary>
    Private Sub MainWindow_PowerEve(s As String) Handles Me.PowerEve
        Select Case s
            Case "Power"
                OpenBuy()
            Case "Close"
                Try
                    End
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
        End Select
    End Sub
End Class
