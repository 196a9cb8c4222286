''' <summary>
''' Holds the data for one tree node: a display name, a check state, an expanded flag, an icon, an
''' optional child node list, an arbitrary bound collection and a view control string. The
''' constructor sets Name and Icon to empty strings and Checked to False, while Nodes and ItemSource
''' stay Nothing until a caller assigns them.
''' </summary>
Public Class NodeX
    Private _Text As String
    ''' <summary>
    ''' Nullable, so besides True and False the check state can also be Nothing.
    ''' </summary>
    Private _Checked As Boolean?
    Private _IsExpand As Boolean
    ''' <summary>
    ''' Name reads and writes the _Text field.
    ''' </summary>
    Public Property Name As String
        Get
            Return _Text
        End Get
        Set(value As String)
            _Text = value
        End Set
    End Property
    Public Property Checked As Boolean?
        Get
            Return _Checked
        End Get
        Set(value As Boolean?)
            _Checked = value
        End Set
    End Property
    Public Property IsExpand As Boolean
        Get
            Return _IsExpand
        End Get
        Set(value As Boolean)
            _IsExpand = value
        End Set
    End Property
    '可以添加其他一些属性
    Private m_Icon As String '图标字段
    ''' <summary>
    ''' Not created by the constructor, so code walking the tree must allow for Nothing here.
    ''' </summary>
    Private m_Nodes As IList(Of NodeX) '子节点字段
    Private m_ItemSource As IList 'ItemSource字段

    Public Property Icon As String
        Get
            Return m_Icon
        End Get
        Set(value As String)
            m_Icon = value
        End Set
    End Property
    Public Property Nodes As IList(Of NodeX)
        Get
            Return m_Nodes
        End Get
        Set(value As IList(Of NodeX))
            m_Nodes = value
        End Set
    End Property
    ''' <summary>
    ''' Overridable so a derived node can change how the bound collection is stored or returned.
    ''' </summary>
    Public Overridable Property ItemSource As IList
        Get
            Return m_ItemSource
        End Get
        Set(value As IList)
            m_ItemSource = value
        End Set
    End Property
    ' ItemSource可以是任意的集合 IList,List,ObserverableCollection等

    Private m_ViewControl As String
    Public Property ViewControl As String
        Get
            Return m_ViewControl
        End Get
        Set(value As String)
            m_ViewControl = value
        End Set
    End Property

    Sub New()
        Me.Name = String.Empty
        Me.Icon = String.Empty
        Me.Checked = False
    End Sub
End Class
