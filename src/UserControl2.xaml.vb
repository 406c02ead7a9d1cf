' Draws, on two canvases, a wiring diagram for a two-group channel switch: each group has six
' channel radio buttons and a common button, and checking a channel draws a thick line from that
' button to a short stub ending in a dot beside the group's common button. Each rbChannel handler
' tests IsChecked, then either calls ConnectChannel or ConnectChannel2, which hand off to the
' matching DrawConnectLine routine, or removes that group's main line. The line, stub and dot for
' each group are single shared field instances that are removed and re-added on every draw, so at
' most one connection per group is on screen. Group-one selections also raise a Path1x event for
' the host.
Imports System.Windows
Imports System.Windows.Controls


Partial Public Class UserControl2
    Inherits UserControl
    ''' <summary>
    ''' Buttons unchecked by the DisconnectAll routines; with no entries those loops do nothing.
    ''' </summary>
    Private channelList As New List(Of RadioButton)
    ''' <summary>
    ''' Group-one shapes on canvasSwitch: comConnectedLine is the short stub at the common button,
    ''' m_connectedLine the channel-to-stub line, and comConnectedEllipse the dot at the stub's far
    ''' end. They are reused across draws, never recreated.
    ''' </summary>
    Private comConnectedLine As New Shapes.Line
    Private m_connectedLine As New Shapes.Line
    Private comConnectedEllipse As New Shapes.Ellipse
    ''' <summary>
    ''' Group-two counterparts of the three shapes above, drawn on Canvas1.
    ''' </summary>
    Private comConnectedLine2 As New Shapes.Line
    Private m_connectedLine2 As New Shapes.Line
    Private comConnectedEllipse2 As New Shapes.Ellipse

    ''' <summary>
    ''' Raised by the group-one handlers after the line has been drawn, with this control as sender
    ''' and the routed event args passed on; Path11 goes with rbChannel1, through Path16 with
    ''' rbChannel6.
    ''' </summary>
    Public Event Path11 As EventHandler
    Public Event Path12 As EventHandler
    Public Event Path13 As EventHandler
    Public Event Path14 As EventHandler
    Public Event Path15 As EventHandler
    Public Event Path16 As EventHandler
    Public Event Path21 As EventHandler
    Public Event Path22 As EventHandler
    Public Event Path23 As EventHandler
    Public Event Path24 As EventHandler
    Public Event Path25 As EventHandler
    Public Event Path26 As EventHandler


    ''' <summary>
    ''' Only Channel1 to Channel6 have cases in DrawConnectLine.
    ''' </summary>
    Public Enum MultiportChannel1
        Channel1
        Channel2
        Channel3
        Channel4
        Channel5
        Channel6
        Channel21
        Channel22
        Channel23
        Channel24
        Channel25
        Channel26
    End Enum
    ''' <summary>
    ''' Values passed to DrawConnectLine2, each mapped to the rbChannel button of the same number.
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
    ''' Stored directly as the GroupBox1 header, so reading it returns whatever the header holds,
    ''' converted with CStr.
    ''' </summary>
    Public Property SerialNumber() As String
        Get
            Return CStr(GroupBox1.Header)
        End Get
        Set(ByVal value As String)
            GroupBox1.Header = value
        End Set
    End Property


    ''' <summary>
    ''' The IsChecked test decides the branch: a checked rbChannel1 draws the group-one connection
    ''' and then raises Path11; otherwise only the main line is removed, leaving the stub and dot in
    ''' place.
    ''' </summary>
    Private Sub rbChannel11_Checked(sender As Object, e As RoutedEventArgs)
        If Me.rbChannel1.IsChecked = True Then
            ConnectChannel(MultiportChannel1.Channel1)
            RaiseEvent Path11(Me, e)
        Else
            RemoveConnectionLine()
        End If
    End Sub


    Private Sub rbChannel12_Checked(sender As Object, e As RoutedEventArgs)
        If Me.rbChannel2.IsChecked = True Then
            ConnectChannel(MultiportChannel1.Channel2)
            RaiseEvent Path12(Me, e)
        Else
            RemoveConnectionLine()
        End If
    End Sub

    Private Sub rbChannel13_Checked(sender As Object, e As RoutedEventArgs)
        If Me.rbChannel3.IsChecked = True Then
            ConnectChannel(MultiportChannel1.Channel3)
            RaiseEvent Path13(Me, e)
        Else
            RemoveConnectionLine()
        End If
    End Sub


    Private Sub rbChannel14_Checked(sender As Object, e As RoutedEventArgs)
        If Me.rbChannel4.IsChecked = True Then
            ConnectChannel(MultiportChannel1.Channel4)
            RaiseEvent Path14(Me, e)
        Else
            RemoveConnectionLine()
        End If
    End Sub

    Private Sub rbChannel15_Checked(sender As Object, e As RoutedEventArgs)
        If Me.rbChannel5.IsChecked = True Then
            ConnectChannel(MultiportChannel1.Channel5)
            RaiseEvent Path15(Me, e)
        Else
            RemoveConnectionLine()
        End If
    End Sub

    Private Sub rbChannel16_Checked(sender As Object, e As RoutedEventArgs)
        If Me.rbChannel6.IsChecked = True Then
            ConnectChannel(MultiportChannel1.Channel6)
            RaiseEvent Path16(Me, e)
        Else
            RemoveConnectionLine()
        End If
    End Sub

    ''' <summary>
    ''' Group-two handlers follow the same pattern on Canvas1 but raise no event.
    ''' </summary>
    Private Sub rbChannel21_Checked(sender As Object, e As RoutedEventArgs)
        If Me.rbChannel21.IsChecked = True Then
            ConnectChannel2(MultiportChannel2.Channel21)
        Else
            RemoveConnectionLine2()
        End If
    End Sub

    Private Sub rbChannel22_Checked(sender As Object, e As RoutedEventArgs)
        If Me.rbChannel22.IsChecked = True Then
            ConnectChannel2(MultiportChannel2.Channel22)
        Else
            RemoveConnectionLine2()
        End If
    End Sub


    Private Sub rbChannel23_Checked(sender As Object, e As RoutedEventArgs)
        If Me.rbChannel23.IsChecked = True Then
            ConnectChannel2(MultiportChannel2.Channel23)
        Else
            RemoveConnectionLine2()
        End If
    End Sub

    Private Sub rbChannel24_Checked(sender As Object, e As RoutedEventArgs)
        If Me.rbChannel24.IsChecked = True Then
            ConnectChannel2(MultiportChannel2.Channel24)
        Else
            RemoveConnectionLine2()
        End If
    End Sub

    Private Sub rbChannel25_Checked(sender As Object, e As RoutedEventArgs)
        If Me.rbChannel25.IsChecked = True Then
            ConnectChannel2(MultiportChannel2.Channel25)
        Else
            RemoveConnectionLine2()
        End If
    End Sub

    Private Sub rbChannel26_Checked(sender As Object, e As RoutedEventArgs)
        If Me.rbChannel26.IsChecked = True Then
            ConnectChannel2(MultiportChannel2.Channel26)
        Else
            RemoveConnectionLine2()
        End If
    End Sub
    ''' <summary>
    ''' Unchecks every button in channelList and removes canvasSwitch's main line on each pass.
    ''' </summary>
    Private Sub DisconnectAll1()
        For Each box In channelList
            box.IsChecked = False
            RemoveConnectionLine()
        Next
    End Sub
    ''' <summary>
    ''' Runs the same loop over channelList as DisconnectAll1.
    ''' </summary>
    Private Sub DisconnectAll2()
        For Each box In channelList
            box.IsChecked = False
            RemoveConnectionLine()
        Next
    End Sub

    ''' <summary>
    ''' Delegates entirely to DrawConnectLine; ConnectChannel2 does the same for group two.
    ''' </summary>
    Private Sub ConnectChannel(ByVal ch As MultiportChannel1)
        DrawConnectLine(ch)
    End Sub
    Private Sub ConnectChannel2(ByVal ch As MultiportChannel2)
        DrawConnectLine2(ch)
    End Sub

    ''' <summary>
    ''' Works in canvasSwitch coordinates: TranslatePoint gives the top-left corners of the chosen
    ''' channel button and rbCommon1 relative to the canvas, and since the lines have no Canvas
    ''' offset their X and Y values are canvas coordinates directly.
    ''' </summary>
    Private Sub DrawConnectLine(ByVal ch As MultiportChannel1)
        Dim p1, p2 As Point
        Dim chBox, comPortBox As Control
        Dim connectedLine As Shapes.Line
        Dim targetCanvas As Canvas

        ' Marks the common button selected whenever any channel is drawn.
        rbCommon1.IsChecked = True
        ' Placeholder that remains only if ch matches none of the cases below.
        chBox = New Control

        comPortBox = rbCommon1
        connectedLine = m_connectedLine
        targetCanvas = canvasSwitch

        Select Case ch
            Case MultiportChannel1.Channel1
                chBox = rbChannel1
            Case MultiportChannel1.Channel2
                chBox = rbChannel2
            Case MultiportChannel1.Channel3
                chBox = rbChannel3
            Case MultiportChannel1.Channel4
                chBox = rbChannel4
            Case MultiportChannel1.Channel5
                chBox = rbChannel5
            Case MultiportChannel1.Channel6
                chBox = rbChannel6
        End Select

        p1 = chBox.TranslatePoint(New Point(0, 0), targetCanvas)
        p2 = comPortBox.TranslatePoint(New Point(0, 0), targetCanvas)
        ' The stub and dot are removed before being re-added, because WPF throws if an element
        ' already in the panel is added again.
        targetCanvas.Children.Remove(comConnectedLine)
        targetCanvas.Children.Remove(comConnectedEllipse)

        comConnectedLine.Stroke = Windows.Media.Brushes.Black
        ' Same row: a horizontal stub at the common button's vertical middle, running 17 units
        ' right from its right edge (less 2) when the channel lies to the right, otherwise 20
        ' units left from its left edge.
        If (p1.Y = p2.Y) Then
            ' The stub math uses the Width and Height set on rbCommon1; if they are not set
            ' explicitly, WPF reports them as NaN.
            comConnectedLine.Y1 = p2.Y + comPortBox.Height / 2
            comConnectedLine.Y2 = comConnectedLine.Y1
            If (p1.X > p2.X) Then
                comConnectedLine.X1 = p2.X + comPortBox.Width - 2
                comConnectedLine.X2 = comConnectedLine.X1 + 17
            Else
                comConnectedLine.X1 = p2.X
                comConnectedLine.X2 = p2.X - 20
            End If
        Else
            ' Different rows: a vertical stub just left of the button's horizontal centre, 15
            ' units up from its top when the channel is above, 15 units down from its bottom
            ' otherwise. Example: common at (100,50) with Width 20 and Height 16, channel at
            ' (40,10), gives X1 = X2 = 108, Y1 = 51, Y2 = 36.
            If (p1.X > p2.X) Then
                comConnectedLine.X1 = p2.X + comPortBox.Width / 2 - 2
                comConnectedLine.X2 = comConnectedLine.X1 + 2
            Else
                comConnectedLine.X1 = p2.X + comPortBox.Width / 2 - 2
                comConnectedLine.X2 = comConnectedLine.X1
            End If
            If (p1.Y < p2.Y) Then
                comConnectedLine.Y1 = p2.Y + 1
                comConnectedLine.Y2 = comConnectedLine.Y1 - 15
            Else
                comConnectedLine.Y1 = p2.Y + comPortBox.Height - 2
                comConnectedLine.Y2 = comConnectedLine.Y1 + 15
            End If
        End If

        comConnectedEllipse.Fill = Windows.Media.Brushes.Black
        comConnectedEllipse.Width = 6
        comConnectedEllipse.Height = 6
        ' Centres the 6 by 6 dot on the stub's far end; in the example above it lands at left 105,
        ' top 33.
        comConnectedEllipse.SetValue(Canvas.LeftProperty, comConnectedLine.X2 - 3)
        comConnectedEllipse.SetValue(Canvas.TopProperty, comConnectedLine.Y2 - 3)

        p2.X = p2.X + comPortBox.Width / 2
        ' Only p1's shift reaches the main line: it starts at the channel button's left edge, 10
        ' units below its top, so (40,10) becomes (40,20).
        p1.Y = p1.Y + 10
        p2.Y = p2.Y + 8

        targetCanvas.Children.Add(comConnectedEllipse)

        'Drawing a line between two components.
        'Their respective location are obtained from the above points calculated.

        targetCanvas.Children.Remove(connectedLine)
        connectedLine.Fill = Windows.Media.Brushes.Black
        connectedLine.Stroke = Windows.Media.Brushes.Black
        connectedLine.StrokeThickness = 2


        ' The main line runs from the shifted channel point to the stub's far end, where the dot
        ' sits; in the example, from (40,20) to (108,36).
        connectedLine.X1 = p1.X
        connectedLine.X2 = comConnectedLine.X2
        connectedLine.Y1 = p1.Y
        connectedLine.Y2 = comConnectedLine.Y2
        Grid.SetColumn(connectedLine, 2)
        Grid.SetRowSpan(connectedLine, 2)
        ' The dot is added first, then the stub, and the main line last, so the main line is drawn
        ' on top of both.
        targetCanvas.Children.Add(comConnectedLine)
        targetCanvas.Children.Add(connectedLine)
    End Sub
    ''' <summary>
    ''' Same geometry as DrawConnectLine, but for group two, using rbCommon2, the second set of
    ''' shape fields and Canvas1.
    ''' </summary>
    Private Sub DrawConnectLine2(ByVal ch As MultiportChannel2)
        Dim p1, p2 As Point
        Dim chBox, comPortBox As Control
        Dim connectedLine As Shapes.Line
        Dim targetCanvas As Canvas

        rbCommon2.IsChecked = True
        chBox = New Control

        comPortBox = rbCommon2
        connectedLine = m_connectedLine2
        targetCanvas = Canvas1

        Select Case ch
            Case MultiportChannel2.Channel21
                chBox = rbChannel21
            Case MultiportChannel2.Channel22
                chBox = rbChannel22
            Case MultiportChannel2.Channel23
                chBox = rbChannel23
            Case MultiportChannel2.Channel24
                chBox = rbChannel24
            Case MultiportChannel2.Channel25
                chBox = rbChannel25
            Case MultiportChannel2.Channel26
                chBox = rbChannel26
        End Select

        p1 = chBox.TranslatePoint(New Point(0, 0), targetCanvas)
        p2 = comPortBox.TranslatePoint(New Point(0, 0), targetCanvas)
        targetCanvas.Children.Remove(comConnectedLine2)
        targetCanvas.Children.Remove(comConnectedEllipse2)

        comConnectedLine2.Stroke = Windows.Media.Brushes.Black
        If (p1.Y = p2.Y) Then
            comConnectedLine2.Y1 = p2.Y + comPortBox.Height / 2
            comConnectedLine2.Y2 = comConnectedLine2.Y1
            If (p1.X > p2.X) Then
                comConnectedLine2.X1 = p2.X + comPortBox.Width - 2
                comConnectedLine2.X2 = comConnectedLine2.X1 + 17
            Else
                comConnectedLine2.X1 = p2.X
                comConnectedLine2.X2 = p2.X - 20
            End If
        Else
            If (p1.X > p2.X) Then
                comConnectedLine2.X1 = p2.X + comPortBox.Width / 2 - 2
                comConnectedLine2.X2 = comConnectedLine2.X1 + 2
            Else
                comConnectedLine2.X1 = p2.X + comPortBox.Width / 2 - 2
                comConnectedLine2.X2 = comConnectedLine2.X1
            End If
            If (p1.Y < p2.Y) Then
                comConnectedLine2.Y1 = p2.Y + 1
                comConnectedLine2.Y2 = comConnectedLine2.Y1 - 15
            Else
                comConnectedLine2.Y1 = p2.Y + comPortBox.Height - 2
                comConnectedLine2.Y2 = comConnectedLine2.Y1 + 15
            End If
        End If

        comConnectedEllipse2.Fill = Windows.Media.Brushes.Black
        comConnectedEllipse2.Width = 6
        comConnectedEllipse2.Height = 6
        comConnectedEllipse2.SetValue(Canvas.LeftProperty, comConnectedLine2.X2 - 3)
        comConnectedEllipse2.SetValue(Canvas.TopProperty, comConnectedLine2.Y2 - 3)

        p2.X = p2.X + comPortBox.Width / 2
        p1.Y = p1.Y + 10
        p2.Y = p2.Y + 8

        targetCanvas.Children.Add(comConnectedEllipse2)

        'Drawing a line between two components.
        'Their respective location are obtained from the above points calculated.

        targetCanvas.Children.Remove(connectedLine)
        connectedLine.Fill = Windows.Media.Brushes.Black
        connectedLine.Stroke = Windows.Media.Brushes.Black
        connectedLine.StrokeThickness = 2


        connectedLine.X1 = p1.X
        connectedLine.X2 = comConnectedLine2.X2
        connectedLine.Y1 = p1.Y
        connectedLine.Y2 = comConnectedLine2.Y2
        Grid.SetColumn(connectedLine, 2)
        Grid.SetRowSpan(connectedLine, 2)

        targetCanvas.Children.Add(comConnectedLine2)

        targetCanvas.Children.Add(connectedLine)

    End Sub

    ''' <summary>
    ''' Only the main line is removed; the stub and dot stay until the next draw replaces them.
    ''' </summary>
    Private Sub RemoveConnectionLine()
        canvasSwitch.Children.Remove(m_connectedLine)
    End Sub
    ''' <summary>
    ''' Group-two counterpart, acting on Canvas1.
    ''' </summary>
    Private Sub RemoveConnectionLine2()
        Canvas1.Children.Remove(m_connectedLine2)
    End Sub

End Class
