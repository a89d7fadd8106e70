' Stand-in for Infragistics.Win.UltraWinExplorerBar (Infragistics NetAdvantage UltraExplorerBar): the side bar
' of frmItem and frmAddEditItem, drawn as a panel with a caption per group and a button (image above text)
' per item. A click raises ItemClick with the item. Style settings are accepted and kept only.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports Infragistics.Win

Namespace Infragistics.Win.UltraWinExplorerBar

#Region " Enums "

    ''' <summary>Look of the groups (accepted; items are always buttons with the image above the text).</summary>
    Public Enum GroupStyle
        ListView
        LargeImagesWithText
    End Enum

    ''' <summary>Look of the bar (accepted, not drawn).</summary>
    Public Enum UltraExplorerBarStyle
        ExplorerBar
        Listbar
    End Enum

#End Region

#Region " UltraExplorerBar "

    ''' <summary>A bar of item groups; clicking an item raises ItemClick.</summary>
    Public Class UltraExplorerBar
        Inherits Panel
        Implements ISupportInitialize

        Private m_colGroups As UltraExplorerBarGroupsCollection
        Private m_objGroupSettings As New GroupSettings
        Private m_szImageSizeLarge As New Size(32, 32)

        ''' <summary>Raised when the user clicks an item.</summary>
        Public Event ItemClick As EventHandler(Of ItemEventArgs)

        Public Sub New()
            m_colGroups = New UltraExplorerBarGroupsCollection(Me)
            AutoScroll = True
            BackColor = SystemColors.Window
        End Sub

        ''' <summary>The groups of the bar.</summary>
        Public ReadOnly Property Groups() As UltraExplorerBarGroupsCollection
            Get
                Return m_colGroups
            End Get
        End Property

        ''' <summary>Settings of all groups.</summary>
        Public ReadOnly Property GroupSettings() As GroupSettings
            Get
                Return m_objGroupSettings
            End Get
        End Property

        ''' <summary>Size of the item images; the item buttons are made tall enough for it.</summary>
        Public Property ImageSizeLarge() As Size
            Get
                Return m_szImageSizeLarge
            End Get
            Set(ByVal value As Size)
                m_szImageSizeLarge = value
                BuildEntries()
            End Set
        End Property

        ''' <summary>Accepted, not drawn.</summary>
        Public Property Style() As UltraExplorerBarStyle
        ''' <summary>Accepted, not drawn.</summary>
        Public Property UseOsThemes() As DefaultableBoolean

        ''' <summary>Makes a caption per group and a button per item anew.</summary>
        Friend Sub BuildEntries()
            SuspendLayout()
            While Controls.Count > 0
                Controls(0).Dispose()
            End While
            ' Dock Top places the last added control at the top, so the entries are added from the bottom up.
            For intGroup As Integer = m_colGroups.m_lstGroups.Count - 1 To 0 Step -1
                Dim objGroup As UltraExplorerBarGroup = m_colGroups.m_lstGroups(intGroup)
                For intItem As Integer = objGroup.Items.m_lstItems.Count - 1 To 0 Step -1
                    Dim objItem As UltraExplorerBarItem = objGroup.Items.m_lstItems(intItem)
                    Dim btnItem As New Button()
                    btnItem.Text = objItem.Text
                    If objItem.Settings.AppearancesLarge.Appearance IsNot Nothing Then btnItem.Image = objItem.Settings.AppearancesLarge.Appearance.Image
                    btnItem.TextImageRelation = TextImageRelation.ImageAboveText
                    btnItem.FlatStyle = FlatStyle.Flat
                    btnItem.FlatAppearance.BorderSize = 0
                    btnItem.Height = m_szImageSizeLarge.Height + 28
                    btnItem.Dock = DockStyle.Top
                    btnItem.Tag = objItem
                    AddHandler btnItem.Click, AddressOf Item_Click
                    Controls.Add(btnItem)
                Next
                Dim lblGroup As New Label()
                lblGroup.Text = objGroup.Text
                lblGroup.Font = New Font(Font, FontStyle.Bold)
                lblGroup.BackColor = SystemColors.ActiveCaption
                lblGroup.ForeColor = SystemColors.ActiveCaptionText
                lblGroup.TextAlign = ContentAlignment.MiddleLeft
                lblGroup.Height = 24
                lblGroup.Dock = DockStyle.Top
                Controls.Add(lblGroup)
            Next
            ResumeLayout()
        End Sub

        Private Sub Item_Click(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent ItemClick(Me, New ItemEventArgs(CType(CType(sender, Button).Tag, UltraExplorerBarItem)))
        End Sub

        Private Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Private Sub EndInit() Implements ISupportInitialize.EndInit
            BuildEntries()
        End Sub

    End Class

    ''' <summary>Settings of all groups of a bar.</summary>
    Public Class GroupSettings
        ''' <summary>Accepted, not drawn.</summary>
        Public Property Style() As GroupStyle
    End Class

#End Region

#Region " Groups and items "

    ''' <summary>The groups of a bar.</summary>
    Public Class UltraExplorerBarGroupsCollection

        Private m_objBar As UltraExplorerBar
        Friend m_lstGroups As New List(Of UltraExplorerBarGroup)

        Friend Sub New(ByVal objBar As UltraExplorerBar)
            m_objBar = objBar
        End Sub

        ''' <summary>Adds the groups and shows them.</summary>
        Public Sub AddRange(ByVal arrGroups() As UltraExplorerBarGroup)
            For Each objGroup As UltraExplorerBarGroup In arrGroups
                objGroup.Items.m_objBar = m_objBar
                m_lstGroups.Add(objGroup)
            Next
            m_objBar.BuildEntries()
        End Sub

    End Class

    ''' <summary>A group of items with a caption.</summary>
    Public Class UltraExplorerBarGroup

        Private m_colItems As New UltraExplorerBarItemsCollection

        ''' <summary>Caption of the group.</summary>
        Public Property Text() As String

        ''' <summary>The items of the group.</summary>
        Public ReadOnly Property Items() As UltraExplorerBarItemsCollection
            Get
                Return m_colItems
            End Get
        End Property

    End Class

    ''' <summary>The items of a group.</summary>
    Public Class UltraExplorerBarItemsCollection

        Friend m_objBar As UltraExplorerBar
        Friend m_lstItems As New List(Of UltraExplorerBarItem)

        ''' <summary>Adds the items (shown at once when the group is on a bar).</summary>
        Public Sub AddRange(ByVal arrItems() As UltraExplorerBarItem)
            m_lstItems.AddRange(arrItems)
            If m_objBar IsNot Nothing Then m_objBar.BuildEntries()
        End Sub

    End Class

    ''' <summary>A clickable item.</summary>
    Public Class UltraExplorerBarItem

        Private m_objSettings As New ItemSettings

        ''' <summary>Key passed with ItemClick.</summary>
        Public Property Key() As String
        ''' <summary>Text shown under the image.</summary>
        Public Property Text() As String

        ''' <summary>Settings of the item (its large image).</summary>
        Public ReadOnly Property Settings() As ItemSettings
            Get
                Return m_objSettings
            End Get
        End Property

    End Class

    ''' <summary>Settings of an item.</summary>
    Public Class ItemSettings

        Private m_objAppearancesLarge As New ItemAppearances

        ''' <summary>Appearance used for large images.</summary>
        Public ReadOnly Property AppearancesLarge() As ItemAppearances
            Get
                Return m_objAppearancesLarge
            End Get
        End Property

    End Class

    ''' <summary>Holds an item's appearance.</summary>
    Public Class ItemAppearances
        ''' <summary>The appearance; its Image shows on the item.</summary>
        Public Property Appearance() As Appearance
    End Class

    ''' <summary>Arguments of ItemClick.</summary>
    Public Class ItemEventArgs
        Inherits EventArgs

        Private m_objItem As UltraExplorerBarItem

        Friend Sub New(ByVal objItem As UltraExplorerBarItem)
            m_objItem = objItem
        End Sub

        ''' <summary>The clicked item.</summary>
        Public ReadOnly Property Item() As UltraExplorerBarItem
            Get
                Return m_objItem
            End Get
        End Property
    End Class

#End Region

End Namespace
