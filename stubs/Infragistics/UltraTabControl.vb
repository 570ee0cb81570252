' Stand-in for Infragistics' tab control (Infragistics.Win and Infragistics.Win.UltraWinTabControl),
' which no package registry serves. Only the members frmEDEX uses are here, for a tab control in
' Wizard style: no tab headers, the selected tab's page fills the control and the others are hidden.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace Win

    Public Enum GradientStyle
        Vertical
    End Enum

    ''' <summary>The colours the tab control's pages are painted with.</summary>
    Public Class Appearance
        Public Property BackColor As Color
        Public Property BackColor2 As Color
        Public Property BorderColor As Color
        Public Property BackGradientStyle As GradientStyle
    End Class

End Namespace

Namespace Win.UltraWinTabControl

    Public Enum UltraTabControlStyle
        Wizard
    End Enum

    Public Class UltraTab
        Public Property Key As String
        Public Property Text As String
        Public Property TabPage As UltraTabPageControl
        Public Property Tag As Object
    End Class

    Public Class UltraTabsCollection
        Implements IEnumerable

        Private ReadOnly _tabs As New List(Of UltraTab)

        Public Sub AddRange(ByVal tabs As UltraTab())
            _tabs.AddRange(tabs)
        End Sub

        ''' <summary>The tab with this key, or Nothing.</summary>
        Default Public ReadOnly Property Item(ByVal key As String) As UltraTab
            Get
                Return _tabs.Find(Function(t) t.Key = key)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _tabs.GetEnumerator()
        End Function
    End Class

    Public Class ActiveTabChangedEventArgs
        Inherits EventArgs

        Public Sub New(ByVal tab As UltraTab)
            Me.Tab = tab
        End Sub

        Public ReadOnly Property Tab As UltraTab
    End Class

    ''' <summary>Tab is the tab about to become the selected one; Cancel keeps the old one.</summary>
    Public Class ActiveTabChangingEventArgs
        Inherits ActiveTabChangedEventArgs

        Public Sub New(ByVal tab As UltraTab)
            MyBase.New(tab)
        End Sub

        Public Property Cancel As Boolean
    End Class

    ''' <summary>A tab's page, painted with the owning control's Appearance.</summary>
    Public Class UltraTabPageControl
        Inherits Panel

        Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
            Dim owner As UltraTabControl = TryCast(Parent, UltraTabControl)
            If owner Is Nothing OrElse owner.Appearance.BackColor.IsEmpty OrElse Width = 0 OrElse Height = 0 Then
                MyBase.OnPaintBackground(e)
                Return
            End If
            Dim look As Win.Appearance = owner.Appearance
            Dim color2 As Color = If(look.BackColor2.IsEmpty, look.BackColor, look.BackColor2)
            Using brush As New LinearGradientBrush(ClientRectangle, look.BackColor, color2, LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(brush, ClientRectangle)
            End Using
            If Not look.BorderColor.IsEmpty Then
                Using pen As New Pen(look.BorderColor)
                    e.Graphics.DrawRectangle(pen, 0, 0, Width - 1, Height - 1)
                End Using
            End If
        End Sub
    End Class

    ''' <summary>The page for controls that all tabs share; frmEDEX puts none on it.</summary>
    Public Class UltraTabSharedControlsPage
        Inherits Panel
    End Class

    Public Class UltraTabControl
        Inherits Control
        Implements ISupportInitialize

        Private _selectedTab As UltraTab

        Public Event ActiveTabChanging(ByVal sender As Object, ByVal e As ActiveTabChangingEventArgs)
        Public Event ActiveTabChanged(ByVal sender As Object, ByVal e As ActiveTabChangedEventArgs)

        Public ReadOnly Property Tabs As New UltraTabsCollection
        Public ReadOnly Property Appearance As New Win.Appearance
        Public Property Style As UltraTabControlStyle
        Public Property SharedControlsPage As UltraTabSharedControlsPage

        ''' <summary>
        ''' Setting it raises ActiveTabChanging while the old tab is still selected; unless a
        ''' handler cancels, the new tab's page is shown and ActiveTabChanged follows.
        ''' </summary>
        Public Property SelectedTab As UltraTab
            Get
                Return _selectedTab
            End Get
            Set(ByVal value As UltraTab)
                If value Is _selectedTab Then Return
                Dim changing As New ActiveTabChangingEventArgs(value)
                RaiseEvent ActiveTabChanging(Me, changing)
                If changing.Cancel Then Return
                ShowTab(value)
            End Set
        End Property

        Private Sub ShowTab(ByVal tab As UltraTab)
            _selectedTab = tab
            For Each t As UltraTab In Tabs
                If t IsNot tab AndAlso t.TabPage IsNot Nothing Then t.TabPage.Visible = False
            Next
            tab.TabPage.Dock = DockStyle.Fill
            tab.TabPage.Visible = True
            tab.TabPage.BringToFront()
            RaiseEvent ActiveTabChanged(Me, New ActiveTabChangedEventArgs(tab))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        ''' <summary>Selects the first tab once the designer has added them all.</summary>
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If _selectedTab Is Nothing Then
                For Each t As UltraTab In Tabs
                    ShowTab(t)
                    Exit For
                Next
            End If
        End Sub
    End Class

End Namespace
