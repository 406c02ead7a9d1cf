''' <summary>
''' The library's example host: one window with a UserControl3, a UserControl2 and a status line
''' that tells what the host would now switch in hardware.
''' </summary>
Module Program

    Private ReadOnly statusLine As New TextBlock()

    <STAThread>
    Sub Main()
        Dim multiSwitch As New UserControl3()
        Dim switch2 As New UserControl2()
        multiSwitch.SerialNumber = "SN-30417"
        switch2.SerialNumber = "SN-20583"

        AddHandler multiSwitch.Path11, Switched(1, "channel 1")
        AddHandler multiSwitch.Path12, Switched(1, "channel 2")
        AddHandler multiSwitch.Path13, Switched(1, "channel 3")
        AddHandler multiSwitch.Path14, Switched(1, "channel 4")
        AddHandler multiSwitch.Path15, Switched(1, "channel 5")
        AddHandler multiSwitch.Path16, Switched(1, "channel 6")
        AddHandler multiSwitch.Path21, Switched(2, "channel 1")
        AddHandler multiSwitch.Path22, Switched(2, "channel 2")
        AddHandler multiSwitch.Path23, Switched(2, "channel 3")
        AddHandler multiSwitch.Path24, Switched(2, "channel 4")
        AddHandler multiSwitch.Path25, Switched(2, "channel 5")
        AddHandler multiSwitch.Path26, Switched(2, "channel 6")
        AddHandler multiSwitch.Disconnect1, Switched(1, "open")
        AddHandler multiSwitch.Disconnect2, Switched(2, "open")

        AddHandler switch2.Path11, Switched(1, "channel 1")
        AddHandler switch2.Path12, Switched(1, "channel 2")
        AddHandler switch2.Path13, Switched(1, "channel 3")
        AddHandler switch2.Path14, Switched(1, "channel 4")
        AddHandler switch2.Path15, Switched(1, "channel 5")
        AddHandler switch2.Path16, Switched(1, "channel 6")

        Dim panel As New StackPanel()
        panel.Children.Add(multiSwitch)
        panel.Children.Add(switch2)
        panel.Children.Add(statusLine)

        Dim window As New Window()
        window.Title = "SwitchesLayout example"
        window.SizeToContent = SizeToContent.WidthAndHeight
        window.Content = panel
        ' The controls place their links with TranslatePoint, which needs layout, so the state
        ' read back from the device is shown once the window has rendered. No Path event comes.
        AddHandler window.ContentRendered,
            Sub(sender, e)
                multiSwitch.Check13()
                multiSwitch.Check24()
            End Sub

        Dim app As New Application()
        app.Run(window)
    End Sub

    ''' <summary>
    ''' A handler that writes the sending control's serial number, the switch and the path to the
    ''' status line.
    ''' </summary>
    Private Function Switched(switchNumber As Integer, path As String) As EventHandler
        Return Sub(sender, e) statusLine.Text = String.Format("{0} switch {1}: {2}", sender.SerialNumber, switchNumber, path)
    End Function

End Module
