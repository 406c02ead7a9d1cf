' Draws a switch diagram for two independent banks of six radio buttons, each bank joined to its
' own common button. Selecting a channel runs its handler, which goes through ConnectChannel or
' ConnectChannel2 into DrawConnectLine or DrawConnectLine2. Those routines reposition one stub
' line, one dot and one connecting line per bank on that bank's canvas, so only one connection per
' bank is drawn at a time. A handler that runs while its button is unchecked removes the bank's
' connecting line. A Path event is raised for user selections, while the public Check methods set
' preventCheck around the IsChecked assignment so programmatic selection redraws without raising
' it; the open buttons clear a whole bank and raise Disconnect1 or Disconnect2.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shapes


Partial Public Class UserControl3

    Private channelList As New List(Of RadioButton)()
    ''' <summary>
    ''' Each value is mapped one-to-one onto rbChannel1 to rbChannel6 by the Select in
    ''' DrawConnectLine.
    ''' </summary>
    Public Enum MultiportChannel1

        Channel1

        Channel2

        Channel3

        Channel4

        Channel5

        Channel6

    End Enum

    ''' <summary>
    ''' Each value is mapped one-to-one onto rbChannel21 to rbChannel26 by the Select in
    ''' DrawConnectLine2.
    ''' </summary>
    Public Enum MultiportChannel2

        Channel21

        Channel22

        Channel23

        Channel24

        Channel25

        Channel26

    End Enum

    ''' <summary>
    ''' Bank 1 drawing objects are single reused instances: a short stub leaving the common button,
    ''' a line from the chosen channel to the stub's end, and a 6-pixel dot at that end. Bank 2
    ''' keeps its own set below so the banks never share a shape.
    ''' </summary>
    Private comConnectedLine As New Line()
    Private m_connectedLine As New Line()
    Private comConnectedEllipse As New Ellipse()
    Private comConnectedLine2 As New Line()
    Private m_connectedLine2 As New Line()
    Private comConnectedEllipse2 As New Ellipse()

    ''' <summary>
    ''' Raised only for bank 1 selections made while preventCheck is 0, that is, not through Check11
    ''' to Check16.
    ''' </summary>
    Public Event Path11 As EventHandler
    Public Event Path12 As EventHandler
    Public Event Path13 As EventHandler
    Public Event Path14 As EventHandler
    Public Event Path15 As EventHandler
    Public Event Path16 As EventHandler

    ''' <summary>
    ''' Bank 2 counterparts of the Path1x events, suppressed the same way by Check21 to Check26.
    ''' </summary>
    Public Event Path21 As EventHandler
    Public Event Path22 As EventHandler
    Public Event Path23 As EventHandler
    Public Event Path24 As EventHandler
    Public Event Path25 As EventHandler
    Public Event Path26 As EventHandler


    ''' <summary>
    ''' Raised by the open buttons unless preventCheck is nonzero; DisconnectAll1 and DisconnectAll2
    ''' themselves raise nothing.
    ''' </summary>
    Public Event Disconnect1 As EventHandler
    Public Event Disconnect2 As EventHandler

    ''' <summary>
    ''' Nonzero suppresses the Path and Disconnect events for one handler run; every handler and
    ''' open-button click resets it to 0 afterwards, so it never stays set across user actions.
    ''' </summary>
    Public preventCheck As Integer = 0

    ''' <summary>
    ''' Kept in the group box header rather than a field, so reading it converts whatever object the
    ''' header holds with CStr.
    ''' </summary>
    Public Property SerialNumber() As String
        Get
            Return CStr(GroupBox1.Header)
        End Get

        Set(value As String)
            GroupBox1.Header = value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Pattern shared by all twelve channel handlers: when the button is checked, redraw the bank's
    ''' connection and raise its Path event unless suppressed. When the handler runs with the button
    ''' unchecked, it only removes the connecting line. The flag is cleared in both cases.
    ''' </summary>
    Private Sub rbChannel11_Checked(sender As Object, e As RoutedEventArgs)
        If rbChannel1.IsChecked = True Then
            ConnectChannel(MultiportChannel1.Channel1)
            If preventCheck = 0 Then
                RaiseEvent Path11(Me, e)
            End If
        Else
            If rbChannel1.IsChecked = False Then
                RemoveConnectionLine()
            End If
        End If
        preventCheck = 0
    End Sub

    ''' <summary>
    ''' Same pattern as the channel 1 handler, for rbChannel2 and Path12.
    ''' </summary>
    Private Sub rbChannel12_Checked(sender As Object, e As RoutedEventArgs)
        If rbChannel2.IsChecked = True Then
            ConnectChannel(MultiportChannel1.Channel2)
            If preventCheck = 0 Then
                RaiseEvent Path12(Me, e)
            End If
        Else
            If rbChannel2.IsChecked = False Then
                RemoveConnectionLine()
            End If
        End If
        preventCheck = 0
    End Sub

    Private Sub rbChannel13_Checked(sender As Object, e As RoutedEventArgs)
        If rbChannel3.IsChecked = True Then
            ConnectChannel(MultiportChannel1.Channel3)
            If preventCheck = 0 Then
                RaiseEvent Path13(Me, e)
            End If
        Else
            If rbChannel3.IsChecked = False Then
                RemoveConnectionLine()
            End If
        End If
        preventCheck = 0
    End Sub

    Private Sub rbChannel14_Checked(sender As Object, e As RoutedEventArgs)
        If rbChannel4.IsChecked = True Then
            ConnectChannel(MultiportChannel1.Channel4)
            If preventCheck = 0 Then
                RaiseEvent Path14(Me, e)
            End If
        Else
            If rbChannel4.IsChecked = False Then
                RemoveConnectionLine()
            End If
        End If
        preventCheck = 0
    End Sub

    Private Sub rbChannel15_Checked(sender As Object, e As RoutedEventArgs)
        If rbChannel5.IsChecked = True Then
            ConnectChannel(MultiportChannel1.Channel5)
            If preventCheck = 0 Then
                RaiseEvent Path15(Me, e)
            End If
        Else
            If rbChannel5.IsChecked = False Then
                RemoveConnectionLine()
            End If
        End If
        preventCheck = 0
    End Sub

    Private Sub rbChannel16_Checked(sender As Object, e As RoutedEventArgs)
        If rbChannel6.IsChecked = True Then
            ConnectChannel(MultiportChannel1.Channel6)
            If preventCheck = 0 Then
                RaiseEvent Path16(Me, e)
            End If
        Else
            If rbChannel6.IsChecked = False Then
                RemoveConnectionLine()
            End If
        End If
        preventCheck = 0
    End Sub
    '----------------------------------------------------------------------------------
    Private Sub rbChannel21_Checked(sender As Object, e As RoutedEventArgs)
        ' Second-bank version: it draws through ConnectChannel2 on Canvas1 and removes only
        ' m_connectedLine2, leaving bank 1's drawing untouched.
        If rbChannel21.IsChecked = True Then
            ConnectChannel2(MultiportChannel2.Channel21)
            If preventCheck = 0 Then
                RaiseEvent Path21(Me, e)
            End If
        Else
            If rbChannel21.IsChecked = False Then
                RemoveConnectionLine2()
            End If
        End If
        preventCheck = 0
    End Sub
    Private Sub rbChannel22_Checked(sender As Object, e As RoutedEventArgs)
        If rbChannel22.IsChecked = True Then
            ConnectChannel2(MultiportChannel2.Channel22)
            If preventCheck = 0 Then
                RaiseEvent Path22(Me, e)
            End If
        Else
            If rbChannel22.IsChecked = False Then
                RemoveConnectionLine2()
            End If
        End If
        preventCheck = 0
    End Sub

    Private Sub rbChannel23_Checked(sender As Object, e As RoutedEventArgs)
        If rbChannel23.IsChecked = True Then
            ConnectChannel2(MultiportChannel2.Channel23)
            If preventCheck = 0 Then
                RaiseEvent Path23(Me, e)
            End If
        Else
            If rbChannel23.IsChecked = False Then
                RemoveConnectionLine2()
            End If
        End If
        preventCheck = 0
    End Sub
    Private Sub rbChannel24_Checked(sender As Object, e As RoutedEventArgs)
        If rbChannel24.IsChecked = True Then
            ConnectChannel2(MultiportChannel2.Channel24)
            If preventCheck = 0 Then
                RaiseEvent Path24(Me, e)
            End If
        Else
            If rbChannel24.IsChecked = False Then
                RemoveConnectionLine2()
            End If
        End If
        preventCheck = 0
    End Sub
    Private Sub rbChannel25_Checked(sender As Object, e As RoutedEventArgs)
        If rbChannel25.IsChecked = True Then
            ConnectChannel2(MultiportChannel2.Channel25)
            If preventCheck = 0 Then
                RaiseEvent Path25(Me, e)
            End If
        Else
            If rbChannel25.IsChecked = False Then
                RemoveConnectionLine2()
            End If
        End If
        preventCheck = 0
    End Sub
    Private Sub rbChannel26_Checked(sender As Object, e As RoutedEventArgs)
        If rbChannel26.IsChecked = True Then
            ConnectChannel2(MultiportChannel2.Channel26)
            If preventCheck = 0 Then
                RaiseEvent Path26(Me, e)
            End If
        Else
            If rbChannel26.IsChecked = False Then
                RemoveConnectionLine2()
            End If
        End If
        preventCheck = 0
    End Sub
    Private Sub ConnectChannel(ch As MultiportChannel1)
        DrawConnectLine(ch)
    End Sub
    Private Sub ConnectChannel2(ch As MultiportChannel2)
        DrawConnectLine2(ch)
    End Sub
    ''' <summary>
    ''' Unchecking the buttons alone may not clear the drawing, so the connecting line is also
    ''' removed explicitly. The stub and dot at the common button stay on the canvas until the next
    ''' DrawConnectLine repositions them.
    ''' </summary>
    Public Sub DisconnectAll1()
        rbChannel1.IsChecked = False
        rbChannel2.IsChecked = False
        rbChannel3.IsChecked = False
        rbChannel4.IsChecked = False
        rbChannel5.IsChecked = False
        rbChannel6.IsChecked = False
        RemoveConnectionLine()
    End Sub
    ''' <summary>
    ''' Bank 2 version of DisconnectAll1, acting on Canvas1 and m_connectedLine2.
    ''' </summary>
    Public Sub DisconnectAll2()
        rbChannel21.IsChecked = False
        rbChannel22.IsChecked = False
        rbChannel23.IsChecked = False
        rbChannel24.IsChecked = False
        rbChannel25.IsChecked = False
        rbChannel26.IsChecked = False
        RemoveConnectionLine2()
    End Sub
    ''' <summary>
    ''' Computes positions in canvas coordinates from each button's top-left corner via
    ''' TranslatePoint, so the drawing follows the actual layout. If the channel sits on the common
    ''' button's row, the stub runs horizontally toward it from mid-height. Otherwise it runs 15
    ''' pixels vertically from near the button's horizontal centre, up or down toward the channel.
    ''' The connecting line then goes from 10 pixels below the channel's top-left corner to the
    ''' stub's end, where the dot is centred.
    ''' </summary>
    Private Sub DrawConnectLine(ch As MultiportChannel1)
        ' The common button is marked checked whenever any channel connects, so it shows as part
        ' of the closed path.
        rbCommon1.IsChecked = True

        Dim connectedSwitch As New Control()
        Dim comConnectedRb As Control = rbCommon1
        Dim connectedLine As Line = m_connectedLine
        Dim targetCanvas As Canvas = canvasSwitch

        ' Picks which radio button the line should start from; the enum's six values cover
        ' rbChannel1 to rbChannel6.
        Select Case ch
            Case MultiportChannel1.Channel1
                connectedSwitch = rbChannel1
            Case MultiportChannel1.Channel2
                connectedSwitch = rbChannel2
            Case MultiportChannel1.Channel3
                connectedSwitch = rbChannel3
            Case MultiportChannel1.Channel4
                connectedSwitch = rbChannel4
            Case MultiportChannel1.Channel5
                connectedSwitch = rbChannel5
            Case MultiportChannel1.Channel6
                connectedSwitch = rbChannel6
        End Select

        Dim connectedSwitchXY As Point = connectedSwitch.TranslatePoint(New Point(0, 0), targetCanvas)
        Dim comConnectedRbXY As Point = comConnectedRb.TranslatePoint(New Point(0, 0), targetCanvas)

        ' WPF throws if an element already in Children is added again, so the reused shapes are
        ' removed before being re-added at the end.
        targetCanvas.Children.Remove(comConnectedLine)
        targetCanvas.Children.Remove(comConnectedEllipse)
        comConnectedLine.Stroke = Brushes.Black

        ' Worked case, same row: common at (100,50) with Width 20 and Height 20, channel at
        ' (200,50). Y1 and Y2 are both 60, X1 is 118 and X2 is 135. The dot's top-left is
        ' (132,57), and the line runs from (200,60) to (135,60).
        If connectedSwitchXY.Y = comConnectedRbXY.Y Then
            comConnectedLine.Y1 = comConnectedRbXY.Y + comConnectedRb.Height / 2
            comConnectedLine.Y2 = comConnectedLine.Y1
            If connectedSwitchXY.X > comConnectedRbXY.X Then
                comConnectedLine.X1 = comConnectedRbXY.X + comConnectedRb.Width - 2
                comConnectedLine.X2 = comConnectedLine.X1 + 17
            Else
                comConnectedLine.X1 = comConnectedRbXY.X
                comConnectedLine.X2 = comConnectedRbXY.X - 20
            End If
        Else
            ' Worked case, different row: common at (100,50) sized 20x20, channel at (150,10). X1
            ' is 108 and X2 is 110; since the channel is higher, Y1 is 51 and Y2 is 36. The line
            ' runs from (150,20) to (110,36).
            If connectedSwitchXY.X > comConnectedRbXY.X Then
                comConnectedLine.X1 = comConnectedRbXY.X + comConnectedRb.Width / 2 - 2
                comConnectedLine.X2 = comConnectedLine.X1 + 2
            Else
                comConnectedLine.X1 = comConnectedRbXY.X + comConnectedRb.Width / 2 - 2
                comConnectedLine.X2 = comConnectedLine.X1
            End If
            If connectedSwitchXY.Y < comConnectedRbXY.Y Then
                comConnectedLine.Y1 = comConnectedRbXY.Y + 1
                comConnectedLine.Y2 = comConnectedLine.Y1 - 15
            Else
                comConnectedLine.Y1 = comConnectedRbXY.Y + comConnectedRb.Height - 2
                comConnectedLine.Y2 = comConnectedLine.Y1 + 15
            End If
        End If


        comConnectedEllipse.Fill = Brushes.Black
        comConnectedEllipse.Width = 6
        comConnectedEllipse.Height = 6
        ' Offsetting by half the 6-pixel size centres the dot on the stub's far end, where the
        ' connecting line meets it.
        comConnectedEllipse.SetValue(Canvas.LeftProperty, comConnectedLine.X2 - 3)
        comConnectedEllipse.SetValue(Canvas.TopProperty, comConnectedLine.Y2 - 3)


        comConnectedRbXY.X = comConnectedRbXY.X + comConnectedRb.Width / 2
        ' Moves the line's start down to roughly the channel button's middle, since TranslatePoint
        ' gave its top edge.
        connectedSwitchXY.Y = connectedSwitchXY.Y + 10
        comConnectedRbXY.Y = comConnectedRbXY.Y + 8

        targetCanvas.Children.Add(comConnectedEllipse)

        ' Removed before its coordinates change and then re-added after the stub, so it is drawn
        ' on top of the stub.
        targetCanvas.Children.Remove(connectedLine)
        connectedLine.Fill = Brushes.Black
        connectedLine.Stroke = Brushes.Black
        connectedLine.StrokeThickness = 2
        connectedLine.X1 = connectedSwitchXY.X
        connectedLine.X2 = comConnectedLine.X2
        connectedLine.Y1 = connectedSwitchXY.Y
        connectedLine.Y2 = comConnectedLine.Y2

        Grid.SetColumn(connectedLine, 2)
        Grid.SetRowSpan(connectedLine, 2)


        targetCanvas.Children.Add(comConnectedLine)
        targetCanvas.Children.Add(connectedLine)
    End Sub
    ''' <summary>
    ''' Mirrors DrawConnectLine for bank 2, using rbCommon2, Canvas1 and the second set of shapes.
    ''' The same offsets apply, so the worked numbers above hold here too.
    ''' </summary>
    Private Sub DrawConnectLine2(ch As MultiportChannel2)
        rbCommon2.IsChecked = True

        Dim connectedSwitch As New Control()
        Dim comConnectedRb As Control = rbCommon2
        Dim connectedLine As Line = m_connectedLine2
        Dim targetCanvas As Canvas = Canvas1
        Select Case ch
            Case MultiportChannel2.Channel21
                connectedSwitch = rbChannel21
            Case MultiportChannel2.Channel22
                connectedSwitch = rbChannel22
            Case MultiportChannel2.Channel23
                connectedSwitch = rbChannel23
            Case MultiportChannel2.Channel24
                connectedSwitch = rbChannel24
            Case MultiportChannel2.Channel25
                connectedSwitch = rbChannel25
            Case MultiportChannel2.Channel26
                connectedSwitch = rbChannel26
        End Select

        Dim connectedSwitchXY As Point = connectedSwitch.TranslatePoint(New Point(0, 0), targetCanvas)
        Dim comConnectedRbXY As Point = comConnectedRb.TranslatePoint(New Point(0, 0), targetCanvas)

        targetCanvas.Children.Remove(comConnectedLine2)
        targetCanvas.Children.Remove(comConnectedEllipse2)
        comConnectedLine2.Stroke = Brushes.Black

        If connectedSwitchXY.Y = comConnectedRbXY.Y Then
            comConnectedLine2.Y1 = comConnectedRbXY.Y + comConnectedRb.Height / 2
            comConnectedLine2.Y2 = comConnectedLine2.Y1
            If connectedSwitchXY.X > comConnectedRbXY.X Then
                comConnectedLine2.X1 = comConnectedRbXY.X + comConnectedRb.Width - 2
                comConnectedLine2.X2 = comConnectedLine2.X1 + 17
            Else
                comConnectedLine2.X1 = comConnectedRbXY.X
                comConnectedLine2.X2 = comConnectedRbXY.X - 20
            End If
        Else
            If connectedSwitchXY.X > comConnectedRbXY.X Then
                comConnectedLine2.X1 = comConnectedRbXY.X + comConnectedRb.Width / 2 - 2
                comConnectedLine2.X2 = comConnectedLine2.X1 + 2
            Else
                comConnectedLine2.X1 = comConnectedRbXY.X + comConnectedRb.Width / 2 - 2
                comConnectedLine2.X2 = comConnectedLine2.X1
            End If
            If connectedSwitchXY.Y < comConnectedRbXY.Y Then
                comConnectedLine2.Y1 = comConnectedRbXY.Y + 1
                comConnectedLine2.Y2 = comConnectedLine2.Y1 - 15
            Else
                comConnectedLine2.Y1 = comConnectedRbXY.Y + comConnectedRb.Height - 2
                comConnectedLine2.Y2 = comConnectedLine2.Y1 + 15
            End If
        End If


        comConnectedEllipse2.Fill = Brushes.Black
        comConnectedEllipse2.Width = 6
        comConnectedEllipse2.Height = 6
        comConnectedEllipse2.SetValue(Canvas.LeftProperty, comConnectedLine2.X2 - 3)
        comConnectedEllipse2.SetValue(Canvas.TopProperty, comConnectedLine2.Y2 - 3)


        comConnectedRbXY.X = comConnectedRbXY.X + comConnectedRb.Width / 2
        connectedSwitchXY.Y = connectedSwitchXY.Y + 10
        comConnectedRbXY.Y = comConnectedRbXY.Y + 8

        targetCanvas.Children.Add(comConnectedEllipse2)

        targetCanvas.Children.Remove(connectedLine)
        connectedLine.Fill = Brushes.Black
        connectedLine.Stroke = Brushes.Black
        connectedLine.StrokeThickness = 2
        connectedLine.X1 = connectedSwitchXY.X
        connectedLine.X2 = comConnectedLine2.X2
        connectedLine.Y1 = connectedSwitchXY.Y
        connectedLine.Y2 = comConnectedLine2.Y2

        Grid.SetColumn(connectedLine, 2)
        Grid.SetRowSpan(connectedLine, 2)


        targetCanvas.Children.Add(comConnectedLine2)
        targetCanvas.Children.Add(connectedLine)
    End Sub
    ''' <summary>
    ''' Removes only the connecting line; the stub and dot remain until the next redraw of this bank
    ''' moves them.
    ''' </summary>
    Private Sub RemoveConnectionLine()
        canvasSwitch.Children.Remove(m_connectedLine)
    End Sub
    Private Sub RemoveConnectionLine2()
        Canvas1.Children.Remove(m_connectedLine2)
    End Sub
    Public Sub Check11()
        ' The Checked handler runs inside this assignment, sees the flag, skips the Path event and
        ' clears the flag. If the button is already checked, no Checked event fires, so the flag
        ' is cleared after the assignment as well.
        preventCheck = 1
        rbChannel1.IsChecked = True
        preventCheck = 0
    End Sub
    ''' <summary>
    ''' Same suppression pattern as Check11, for rbChannel2.
    ''' </summary>
    Public Sub Check12()
        preventCheck = 1
        rbChannel2.IsChecked = True
        preventCheck = 0
    End Sub
    Public Sub Check13()
        preventCheck = 1
        rbChannel3.IsChecked = True
        preventCheck = 0
    End Sub
    Public Sub Check14()
        preventCheck = 1
        rbChannel4.IsChecked = True
        preventCheck = 0
    End Sub
    Public Sub Check15()
        preventCheck = 1
        rbChannel5.IsChecked = True
        preventCheck = 0
    End Sub
    Public Sub Check16()
        preventCheck = 1
        rbChannel6.IsChecked = True
        preventCheck = 0
    End Sub
    ''' <summary>
    ''' Bank 2 uses the same single preventCheck flag as bank 1, so the pattern is identical.
    ''' </summary>
    Public Sub Check21()
        preventCheck = 1
        rbChannel21.IsChecked = True
        preventCheck = 0
    End Sub
    Public Sub Check22()
        preventCheck = 1
        rbChannel22.IsChecked = True
        preventCheck = 0
    End Sub
    Public Sub Check23()
        preventCheck = 1
        rbChannel23.IsChecked = True
        preventCheck = 0
    End Sub
    Public Sub Check24()
        preventCheck = 1
        rbChannel24.IsChecked = True
        preventCheck = 0
    End Sub
    Public Sub Check25()
        preventCheck = 1
        rbChannel25.IsChecked = True
        preventCheck = 0
    End Sub
    Public Sub Check26()
        preventCheck = 1
        rbChannel26.IsChecked = True
        preventCheck = 0
    End Sub
    ''' <summary>
    ''' DisconnectAll1 runs first and any handlers it triggers may reset preventCheck, so the event
    ''' check below sees the flag's value after those runs; it is cleared afterwards either way.
    ''' </summary>
    Private Sub btnOpen_Click(sender As Object, e As RoutedEventArgs) Handles btnOpen.Click
        DisconnectAll1()
        If preventCheck = 0 Then
            RaiseEvent Disconnect1(Me, e)
        End If
        preventCheck = 0
    End Sub

    ''' <summary>
    ''' Bank 2 counterpart of btnOpen_Click, raising Disconnect2.
    ''' </summary>
    Private Sub OpenAll2_Click(sender As Object, e As RoutedEventArgs) Handles OpenAll2.Click
        DisconnectAll2()
        If preventCheck = 0 Then
            RaiseEvent Disconnect2(Me, e)
        End If
        preventCheck = 0
    End Sub

    ''' <summary>
    ''' RenderMode is set on the HwndTarget of the hosting window, so software-only rendering
    ''' applies to the whole window, not just this control. When the source is not an HwndTarget,
    ''' nothing changes.
    ''' </summary>
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        Dim source1 As PresentationSource = PresentationSource.FromVisual(Me)
        Dim target As Interop.HwndTarget = TryCast(source1.CompositionTarget, Interop.HwndTarget)

        If target IsNot Nothing Then
            target.RenderMode = Interop.RenderMode.SoftwareOnly
        End If
    End Sub

End Class
