' Stand-in for the DevExpress WinForms controls, which are not served here. Only the types and
' members that ucAnexarArquivos, its designer file and frmControlarAnexos use, each built on the
' matching Windows Forms control so that it shows and works for real: a hidden split panel is
' hidden, each navigation item is a link that raises LinkClicked, a group with a control container
' shows that container. Skins are not drawn: the skin name is only kept.
Imports System.ComponentModel

Namespace DevExpress.Utils
    ''' <summary>
    ''' A Properties or Appearance object here keeps a reference to its owning Windows Forms control
    ''' and reads or writes that control's own Font, Text, Items or Sorted, so designer code that
    ''' sets them changes the visible control. SplitContainerControl stores SplitterPosition,
    ''' applies it again on each resize when it fits between the two minimum panel sizes, and
    ''' records it again after each drag. NavBarControl creates its child controls from Groups only
    ''' in EndInit, so groups and their links have to be added before that call.
    ''' </summary>
    Public Enum DefaultBoolean
        [True]
        [False]
        [Default]
    End Enum

    Public Class AppearanceOptions
        Public Property UseFont As Boolean
    End Class

    Public Class AppearanceObject
        Private ReadOnly _dono As Control

        Friend Sub New(ByVal dono As Control)
            _dono = dono
        End Sub

        Public ReadOnly Property Options As New AppearanceOptions

        ''' <summary>
        ''' The owner's font is set at once, whatever Options.UseFont says; DevExpress applies an
        ''' appearance font only when UseFont is True.
        ''' </summary>
        Public Property Font As Font
            Get
                Return _dono.Font
            End Get
            Set(ByVal value As Font)
                _dono.Font = value
            End Set
        End Property
    End Class
End Namespace

Namespace DevExpress.LookAndFeel
    Public Class UserLookAndFeel
        Public Property SkinName As String
    End Class

    Public Class DefaultLookAndFeel
        Inherits Component

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public ReadOnly Property LookAndFeel As New UserLookAndFeel
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Controls
    Public Enum BorderStyles
        NoBorder
        Simple
    End Enum

    Public Enum ButtonPredefines
        DropDown
    End Enum

    Public Enum TextEditStyles
        Standard
        DisableTextEditor
    End Enum

    Public Class EditorButton
        ''' <summary>
        ''' The kind is dropped, and nothing reads Buttons, so no drop-down button is added; in
        ''' DevExpress the constructor sets the button's Kind.
        ''' </summary>
        Public Sub New(ByVal kind As ButtonPredefines)
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraEditors
    Public Enum SplitPanelVisibility
        Both
        Panel1
        Panel2
    End Enum

    Public Enum SplitFixedPanel
        None
        Panel1
        Panel2
    End Enum

    Public Class XtraUserControl
        Inherits UserControl

        Public ReadOnly Property LookAndFeel As New LookAndFeel.UserLookAndFeel
    End Class

    Public Class LabelControl
        Inherits Label

        Public Sub New()
            AutoSize = True
            Appearance = New Utils.AppearanceObject(Me)
        End Sub

        Public ReadOnly Property Appearance As Utils.AppearanceObject
    End Class

    Public Class RepositoryItemCheckEdit
        Implements ISupportInitialize

        Private ReadOnly _dono As CheckEdit

        Friend Sub New(ByVal dono As CheckEdit)
            _dono = dono
        End Sub

        Public Property Caption As String
            Get
                Return _dono.Text
            End Get
            Set(ByVal value As String)
                _dono.Text = value
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class CheckEdit
        Inherits CheckBox

        Public Sub New()
            Properties = New RepositoryItemCheckEdit(Me)
        End Sub

        Public ReadOnly Property Properties As RepositoryItemCheckEdit
    End Class

    Public Class RepositoryItemComboBox
        Implements ISupportInitialize

        Private ReadOnly _dono As ComboBoxEdit

        Friend Sub New(ByVal dono As ComboBoxEdit)
            _dono = dono
        End Sub

        Public Property AllowNullInput As Utils.DefaultBoolean
        Public Property TextEditStyle As Controls.TextEditStyles
        Public Property UseCtrlScroll As Boolean
        Public ReadOnly Property Buttons As New List(Of Controls.EditorButton)

        Public ReadOnly Property Items As ComboBox.ObjectCollection
            Get
                Return _dono.Items
            End Get
        End Property

        Public Property Sorted As Boolean
            Get
                Return _dono.Sorted
            End Get
            Set(ByVal value As Boolean)
                _dono.Sorted = value
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        ' The value given before the items existed is selected once they do.
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _dono.EditValue = _dono.EditValue
        End Sub
    End Class

    Public Class ComboBoxEdit
        Inherits ComboBox

        Private _editValue As Object

        Public Sub New()
            ' The box is always a drop-down list, whatever TextEditStyle is set to; in DevExpress
            ' the Standard text edit style lets the user type into the box.
            DropDownStyle = ComboBoxStyle.DropDownList
            Properties = New RepositoryItemComboBox(Me)
        End Sub

        Public ReadOnly Property Properties As RepositoryItemComboBox

        Public Property EditValue As Object
            Get
                Return If(SelectedItem, _editValue)
            End Get
            Set(ByVal value As Object)
                _editValue = value
                If Items.Contains(value) Then SelectedItem = value
            End Set
        End Property
    End Class

    Public Class SplitContainerControl
        Inherits SplitContainer
        Implements ISupportInitialize

        Private _splitterPosition As Integer

        Public Shadows Property BorderStyle As Global.DevExpress.XtraEditors.Controls.BorderStyles
            Get
                Return If(MyBase.BorderStyle = System.Windows.Forms.BorderStyle.None, Global.DevExpress.XtraEditors.Controls.BorderStyles.NoBorder, Global.DevExpress.XtraEditors.Controls.BorderStyles.Simple)
            End Get
            Set(ByVal value As Global.DevExpress.XtraEditors.Controls.BorderStyles)
                MyBase.BorderStyle = If(value = Global.DevExpress.XtraEditors.Controls.BorderStyles.NoBorder, System.Windows.Forms.BorderStyle.None, System.Windows.Forms.BorderStyle.FixedSingle)
            End Set
        End Property

        ' Horizontal puts the panels side by side; otherwise Panel1 stands above Panel2.
        Public Property Horizontal As Boolean
            Get
                Return Orientation = Orientation.Vertical
            End Get
            Set(ByVal value As Boolean)
                Orientation = If(value, Orientation.Vertical, Orientation.Horizontal)
            End Set
        End Property

        ' The fixed panel keeps its size (SplitterPosition) when the control is resized.
        Public Shadows Property FixedPanel As SplitFixedPanel

        ' The size of the fixed panel (Panel1 when none is fixed).
        Public Property SplitterPosition As Integer
            Get
                Return _splitterPosition
            End Get
            Set(ByVal value As Integer)
                _splitterPosition = value
                Dim distancia As Integer = If(FixedPanel = SplitFixedPanel.Panel2, Total() - value, value)
                If distancia > Panel1MinSize AndAlso distancia < Total() - Panel2MinSize Then SplitterDistance = distancia
            End Set
        End Property

        Private Function Total() As Integer
            Return If(Horizontal, Width, Height) - SplitterWidth
        End Function

        Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
            MyBase.OnSizeChanged(e)
            SplitterPosition = _splitterPosition
        End Sub

        Private Sub Movido(ByVal sender As Object, ByVal e As SplitterEventArgs) Handles Me.SplitterMoved
            _splitterPosition = If(FixedPanel = SplitFixedPanel.Panel2, Total() - SplitterDistance, SplitterDistance)
        End Sub

        Public Property PanelVisibility As SplitPanelVisibility
            Get
                Return If(Panel1Collapsed, SplitPanelVisibility.Panel2, If(Panel2Collapsed, SplitPanelVisibility.Panel1, SplitPanelVisibility.Both))
            End Get
            Set(ByVal value As SplitPanelVisibility)
                Panel1Collapsed = (value = SplitPanelVisibility.Panel2)
                Panel2Collapsed = (value = SplitPanelVisibility.Panel1)
            End Set
        End Property

        ' Mono's SplitContainer may not take part in ISupportInitialize; this one does.
        Private Sub IniciarCarga() Implements ISupportInitialize.BeginInit
        End Sub

        Private Sub TerminarCarga() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraNavBar.ViewInfo
    Public Class SkinExplorerBarViewInfoRegistrator
    End Class
End Namespace

Namespace DevExpress.XtraNavBar
    Public Enum NavBarGroupStyle
        [Default]
        ControlContainer
    End Enum

    Public Class NavBarLinkEventArgs
        Inherits EventArgs
    End Class

    Public Delegate Sub NavBarLinkEventHandler(ByVal sender As Object, ByVal e As NavBarLinkEventArgs)

    Public Class NavBarItem
        Private _enabled As Boolean = True
        Friend ReadOnly Links As New List(Of NavBarItemLink)

        Public Property Caption As String
        Public Property Name As String
        Public Property LargeImage As Image
        Public Property SmallImage As Image

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(ByVal value As Boolean)
                _enabled = value
                For Each link As NavBarItemLink In Links
                    link.Enabled = value
                Next
            End Set
        End Property

        Public Event LinkClicked As NavBarLinkEventHandler

        Friend Sub Clicar()
            RaiseEvent LinkClicked(Me, New NavBarLinkEventArgs)
        End Sub
    End Class

    ''' <summary>
    ''' A link to an item, shown in its group as a LinkLabel with the item's caption and image.
    ''' </summary>
    Public Class NavBarItemLink
        Inherits LinkLabel

        Public Sub New(ByVal item As NavBarItem)
            Me.Item = item
            item.Links.Add(Me)
            Enabled = item.Enabled
            Dock = DockStyle.Top
        End Sub

        Public ReadOnly Property Item As NavBarItem

        Protected Overrides Sub OnLinkClicked(ByVal e As LinkLabelLinkClickedEventArgs)
            MyBase.OnLinkClicked(e)
            Item.Clicar()
        End Sub
    End Class

    Public Class NavBarGroup
        Public Property Caption As String
        Public Property Name As String
        Public Property Expanded As Boolean
        Public Property GroupClientHeight As Integer
        Public Property GroupStyle As NavBarGroupStyle
        Public Property ControlContainer As NavBarGroupControlContainer
        Public ReadOnly Property ItemLinks As New List(Of NavBarItemLink)
    End Class

    Public Class NavBarGroupControlContainer
        Inherits Panel
    End Class

    Public Class NavPaneOptions
        Public Property ExpandedWidth As Integer
    End Class

    ''' <summary>
    ''' Shows each group, in order, as a caption over its item links or its control container.
    ''' </summary>
    Public Class NavBarControl
        Inherits Panel
        Implements ISupportInitialize

        Public Sub New()
            AutoScroll = True
        End Sub

        Public Property ActiveGroup As NavBarGroup
        Public Property ContentButtonHint As String
        Public Property View As ViewInfo.SkinExplorerBarViewInfoRegistrator
        Public ReadOnly Property OptionsNavPane As New NavPaneOptions
        Public ReadOnly Property Groups As New List(Of NavBarGroup)
        Public ReadOnly Property Items As New List(Of NavBarItem)

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        ''' <summary>
        ''' The view is built once, from the groups as they stand at this call. Unlike DevExpress's
        ''' NavBarControl, groups added or captions changed later are not shown, and Expanded and
        ''' ActiveGroup do not change what appears.
        ''' </summary>
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Dim partes As New List(Of Control)
            For Each grupo As NavBarGroup In Groups
                partes.Add(New Label With {.Text = grupo.Caption, .Dock = DockStyle.Top, .Height = 22, .TextAlign = ContentAlignment.MiddleLeft,
                                           .Font = New Font(Font, FontStyle.Bold), .BackColor = SystemColors.ControlDark})
                If grupo.GroupStyle = NavBarGroupStyle.ControlContainer AndAlso grupo.ControlContainer IsNot Nothing Then
                    grupo.ControlContainer.Dock = DockStyle.Top
                    grupo.ControlContainer.Height = grupo.GroupClientHeight
                    partes.Add(grupo.ControlContainer)
                Else
                    For Each link As NavBarItemLink In grupo.ItemLinks
                        link.Text = link.Item.Caption
                        partes.Add(link)
                    Next
                End If
            Next
            ' Docked to the top in reverse order, so the first part stands highest.
            Controls.Clear()
            For i As Integer = partes.Count - 1 To 0 Step -1
                Controls.Add(partes(i))
            Next
        End Sub
    End Class
End Namespace
