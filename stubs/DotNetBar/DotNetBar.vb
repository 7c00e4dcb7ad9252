' Stand-in for DevComponents.DotNetBar, a control library that no registry here serves: the
' controls the lamp program's window uses, with only the members it sets or calls, built on
' Windows Forms so that they work (side items switch panels, colours are picked, items listed).
Namespace DevComponents.DotNetBar

    Public Class OfficeForm
        Inherits Form
    End Class

    Public Enum eDockSide
        Left
    End Enum

    Public Enum ePaintStyle
        Office2007
    End Enum

    Public Enum eItemAlignment
        Near
        Far
    End Enum

    Public Enum eButtonColor
        Magenta
        MagentaWithBackground
    End Enum

    ''' <summary>
    ''' An item of a SideNav: the SideNav shows it as a button and raises Click when it is pressed.
    ''' </summary>
    Public Class BaseItem
        Inherits Component

        Public Event Click As EventHandler

        Public Property Name As String
        Public Property Text As String
        Public Property ItemAlignment As eItemAlignment

        Friend Sub RaiseClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class Separator
        Inherits BaseItem
    End Class

    Public Class StyleManager
        Inherits Component

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Property ManagerColorTint As Color
    End Class

    Public Class ElementStyle
        Public Property [Class] As String
    End Class

    Public Class LabelX
        Inherits Label

        Public ReadOnly Property BackgroundStyle As New ElementStyle()
    End Class

    Public Class ButtonX
        Inherits Button

        Public Property ColorTable As eButtonColor
    End Class

    ''' <summary>
    ''' A button that lets the user pick a colour; the picked colour is shown in its Image.
    ''' </summary>
    Public Class ColorPickerButton
        Inherits Button

        Private _selectedColor As Color

        Public Event SelectedColorChanged As EventHandler

        Public Property TextColor As Color
        Public Property AutoClosePopup As Boolean
        Public Property PopupArrowColor As Color
        Public Property ShowColorsNoFill As Boolean
        Public Property UseColorTable As Boolean

        Public Property SelectedColor As Color
            Get
                Return _selectedColor
            End Get
            Set(value As Color)
                _selectedColor = value
                Dim swatch As New Bitmap(16, 16)
                Using g As Graphics = Graphics.FromImage(swatch)
                    g.Clear(value)
                End Using
                Me.Image = swatch
                RaiseEvent SelectedColorChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            Using dialog As New ColorDialog() With {.Color = _selectedColor}
                If dialog.ShowDialog(Me) = DialogResult.OK Then
                    Me.SelectedColor = dialog.Color
                End If
            End Using
        End Sub
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Controls

    ''' <summary>
    ''' A strip of item buttons on the left and, beside it, the panel of the selected item.
    ''' </summary>
    Public Class SideNav
        Inherits Panel

        Private _selectedPanel As SideNavPanel

        Public Property AutoHide As Boolean
        Public Property DockSide As eDockSide
        Public Property Expanded As Boolean
        Public Property ItemPaintStyle As ePaintStyle
        Public Property SelectedRadioBorderColor As Color
        Public ReadOnly Property Items As New List(Of BaseItem)()
        Public ReadOnly Property SideNavPanels As New List(Of SideNavPanel)()

        Public Property SelectedPanel As SideNavPanel
            Get
                Return _selectedPanel
            End Get
            Set(value As SideNavPanel)
                _selectedPanel = value
                For Each panel As SideNavPanel In SideNavPanels
                    panel.Visible = panel Is value
                Next
            End Set
        End Property

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            Dim top As Integer = 0
            For Each item As BaseItem In Items
                If TypeOf item Is Separator Then
                    top += 8
                    Continue For
                End If
                Dim button As New Button() With {.Text = item.Text, .Name = item.Name, .Bounds = New Rectangle(0, top, 200, 36)}
                Dim sideItem As SideNavItem = TryCast(item, SideNavItem)
                AddHandler button.Click, Sub()
                                             If sideItem IsNot Nothing AndAlso sideItem.Panel IsNot Nothing Then
                                                 Me.SelectedPanel = sideItem.Panel
                                             End If
                                             item.RaiseClick()
                                         End Sub
                Me.Controls.Add(button)
                top += 36
            Next
            Me.SelectedPanel = _selectedPanel
        End Sub
    End Class

    Public Class SideNavPanel
        Inherits Panel

        Public Property Caption As String
        Public Property SideNav As SideNav
    End Class

    Public Class SideNavItem
        Inherits BaseItem

        Public Property IsSystemMenu As Boolean
        Public Property Panel As SideNavPanel
        Public Property Symbol As String
    End Class

    Public Class Line
        Inherits Control

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Using pen As New Pen(Me.ForeColor)
                e.Graphics.DrawLine(pen, 0, Me.Height \ 2, Me.Width, Me.Height \ 2)
            End Using
        End Sub
    End Class

    Public Class SliderColorScheme
        Public Property BarFillColor2 As Color
    End Class

    Public Class Slider
        Inherits TrackBar

        Public Property Alignment As TickAlignment
        Public ReadOnly Property ColorScheme As New SliderColorScheme()
        Public Property LabelVisible As Boolean
    End Class

    Public Class ComboBoxEx
        Inherits ComboBox
    End Class

End Namespace

Namespace DevComponents.Editors

    ''' <summary>
    ''' An entry of a ComboBoxEx, listed by its Text.
    ''' </summary>
    Public Class ComboItem
        Public Property Name As String
        Public Property Text As String

        Public Overrides Function ToString() As String
            Return Me.Text
        End Function
    End Class

End Namespace

Namespace System.Windows.Forms

    ''' <summary>
    ''' The side of a Slider its ticks are drawn on; declared by the control library, not by
    ''' Windows Forms.
    ''' </summary>
    Public Enum TickAlignment
        BottomRight
    End Enum

End Namespace
