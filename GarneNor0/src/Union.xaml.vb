Imports System.Windows
Imports System.Windows.Media
Imports MoluClass
Imports MoluControls
Imports ClipClass
Imports Newtonsoft.Json
Imports System.Threading

Partial Public Class Union
    ''' <summary>
    ''' Upper-cased id stored on load; it is sent as the "uid" field of both the customer query and
    ''' the cash request.
    ''' </summary>
    Dim Sid As String = ""
    Dim Paypal As String = ""
    Delegate Sub HideHandel(ByVal o As String)
    ''' <summary>
    ''' Name of the visual state last applied to UnionMask; ShowEff flips it between the two names,
    ''' so each call moves to the other state.
    ''' </summary>
    Dim imgAnimation As String = "ImageChanged1"

    Private Sub btnBind_Click()
        Dim gId As New MoluClass.id
        gId.GetId()
    End Sub

    Private Sub Clear_Click(sender As Object, e As RoutedEventArgs)
        gridList.ItemsSource = Nothing
    End Sub

    ''' <summary>
    ''' The id must be set before GetUnion runs, because GetUnion posts Sid and would otherwise send
    ''' the empty starting value.
    ''' </summary>
    Private Sub Union_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Sid = UCase(New MoluClass.id().GetId)
        SalesId.Text = Sid

        GetUnion()
    End Sub

    Private Sub MButton_Click(sender As Object, e As RoutedEventArgs)
        AboutUnion.Visibility = Visibility.Visible

    End Sub

    ''' <summary>
    ''' Runs on the thread that ran ZipRun; only the value "Over" selects the zip file and then
    ''' hides AboutUnion through the dispatcher.
    ''' </summary>
    Private Sub zip_reAct(ByVal r As String)
        If r = "Over" Then
            Dim UnionFord As New MoluClass.FordOpen
            UnionFord.SelectFile(ImportDll.UnionZip)
            Try
                Dim handel As New HideHandel(AddressOf HideObj)
                ' Invoke blocks this worker until HideObj has run on the UI thread; any exception
                ' raised there is swallowed by the empty Catch.
                Me.Dispatcher.Invoke(handel, New Object() {"AboutUnion"})
            Catch ex As Exception

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Names other than "AboutUnion" fall through the Select and change nothing.
    ''' </summary>
    Private Sub HideObj(o As String)
        Select Case o
            Case "AboutUnion"
                AboutUnion.Visibility = Visibility.Hidden
        End Select
    End Sub

    Delegate Sub GridHandel(ByVal s As String)
    Private Sub Des_ReturnStr(s As String)

    End Sub

    ''' <summary>
    ''' Deserializes the reply into CuData, fills the summary texts, then rebuilds the grid from the
    ''' client list; this runs on the UI thread, so a bad reply throws here.
    ''' </summary>
    Private Sub RunFillGrid(ByVal s As String)
        Dim Jr As CuData = JsonConvert.DeserializeObject(Of CuData)(s)
        TCustomer.Text = Jr.Cus
        TBUYER.Text = Jr.Pus
        ' The raw value gets ".00" appended, so an Inc of 25 shows as "$25.00".
        TINCOME.Text = "$" & Jr.Inc & ".00"
        RAISED.Text = "$" & Jr.Rai & ".00"
        SURPLUS.Text = "$" & Jr.Sur & ".00"
        ' An empty Pay switches the field to a small red notice; any other value is shown large in
        ' black.
        If Jr.Pay = "" Then
            youPayPal.Text = "Sorry, we do not know your paypal account for the time being"
            youPayPal.FontSize = 12
            youPayPal.Foreground = New SolidColorBrush(Color.FromRgb(255, 0, 0))
        Else
            youPayPal.Text = Jr.Pay
            youPayPal.FontSize = 24
            youPayPal.Foreground = New SolidColorBrush(Color.FromRgb(0, 0, 0))
        End If
        Dim dv As New List(Of Device)
        For i As Integer = 0 To Jr.Cli.Count - 1

            ' Each client becomes one row; Price and Brokerage get amounts only when VIp is true,
            ' and dashes otherwise.
            Dim d As New Device With {.Ico = ChrW(&HF0D8), .Customer = UCase(Jr.Cli(i).Cid), .product = "CyvaLin", .Installation = Jr.Cli(i).InTime, .Purchase = Jr.Cli(i).PuTime, .Usage = "", .Version = "4,2,1", .Price = IIf(Jr.Cli(i).VIp, "$19.99", "---.--"), .Brokerage = IIf(Jr.Cli(i).VIp, "$10.00", "---.--")}

            dv.Add(d)
        Next
        ' Assigning a new list rebinds the whole grid instead of adding to the rows already shown.
        gridList.ItemsSource = dv


    End Sub

    Private Sub ShowEff()
        If imgAnimation.Equals("ImageChanged1") Then imgAnimation = "ImageChanged2" Else imgAnimation = "ImageChanged1"
        VisualStateManager.GoToElementState(UnionMask, imgAnimation, True)
    End Sub

    Private Sub Union_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Calling ShowEff twice toggles the state away and back: starting from "ImageChanged1",
        ' the first call goes to "ImageChanged2" and the second returns to "ImageChanged1",
        ' replaying the transition.
        If IsUnion Then
            UnionMask.Visibility = Visibility.Hidden
        Else
            ShowEff()
            ShowEff()
        End If
    End Sub

    ''' <summary>
    ''' The post runs on a new thread so the window stays responsive; the reply comes back through
    ''' ReGet to cPost_ReGet.
    ''' </summary>
    Public Sub GetUnion()
        Dim pList As New List(Of KeyValuePair(Of String, String))
        pList.Add(New KeyValuePair(Of String, String)("uid", Sid))
        Dim cPost As New MoluClass.Chat("http://partners.example/customer.ashx", pList)
        AddHandler cPost.ReGet, AddressOf cPost_ReGet
        Dim p As New ThreadStart(AddressOf cPost.sendMsg)
        Dim t As New Thread(p)
        t.Start()
    End Sub

    ''' <summary>
    ''' Raised off the UI thread, so the reply is marshalled through the dispatcher before
    ''' RunFillGrid touches any control.
    ''' </summary>
    Private Sub cPost_ReGet(s As String)
        Dim su As New GridHandel(AddressOf RunFillGrid)
        Me.Dispatcher.Invoke(su, New Object() {s})
    End Sub


    ''' <summary>
    ''' Zipping runs on its own thread, and its result comes back through reAct to zip_reAct.
    ''' </summary>
    Private Sub FButton_Click(sender As Object, e As RoutedEventArgs)
        Dim UnionZipper As New ZipHelper(ImportDll.UnionZip)
        AddHandler UnionZipper.reAct, AddressOf zip_reAct
        Dim p As New ThreadStart(AddressOf UnionZipper.ZipRun)
        Dim t As New Thread(p)
        t.Start()

    End Sub

    Private Sub Thanks_Click(sender As Object, e As RoutedEventArgs)
        AboutUnion.Visibility = Visibility.Hidden
    End Sub

    Private Sub MButton_Click_1(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub Cash_Click(sender As Object, e As RoutedEventArgs)
        CashBox.Visibility = Visibility.Visible

    End Sub

    Private Sub nexttime_Click(sender As Object, e As RoutedEventArgs)
        CashBox.Visibility = Visibility.Hidden
    End Sub

    ''' <summary>
    ''' The message box appears on every click, but the request is posted only while CashSent is
    ''' false; setting it first stops repeat posts.
    ''' </summary>
    Private Sub withdraw_Click(sender As Object, e As RoutedEventArgs)
        MsgBox("Your request has been sent to us and we will proceed as soon as possible.")
        If CashSent = False Then
            CashSent = True
            Dim pList As New List(Of KeyValuePair(Of String, String))
            pList.Add(New KeyValuePair(Of String, String)("uid", Sid))
            Dim cPost As New MoluClass.Chat("http://partners.example/cashHandler.ashx", pList)
            Dim p As New ThreadStart(AddressOf cPost.sendMsg)
            Dim t As New Thread(p)
            t.Start()
        End If

    End Sub


End Class
''' <summary>
''' Row model bound to gridList; RunFillGrid sets every property except PayPal, each as a display
''' string.
''' </summary>
Public Class Device
    Public Property Ico As String
    Public Property Customer As String
    Public Property product As String
    Public Property Installation As String
    Public Property Purchase As String
    Public Property Usage As String
    Public Property Price As String
    Public Property Version As String
    Public Property Brokerage As String
    Public Property PayPal As String
End Class
