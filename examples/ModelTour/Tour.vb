Imports mvc

''' <summary>
''' A short tour of the library calls that the program does not make: it opens a small window
''' with views of its own and prints what each call returns.
''' </summary>
Module Tour
    ''' <summary>
    ''' The label is padded to 36 characters and left aligned, so every result starts in the same
    ''' column of the console.
    ''' </summary>
    Private Sub Show(what As String, result As Object)
        Console.WriteLine("{0,-36} {1}", what, result)
    End Sub

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment on the thread that creates the controls and
    ''' runs the message loop.
    ''' </summary>
    <STAThread>
    Sub Main()
        ' The model is started before any parameter is looked up or any view is made, and it is
        ' shut down only after Application.Run returns.
        Model.Start(0)
        ' The handler is attached before any change, so each flip of the pending state below
        ' prints as it happens.
        AddHandler Model.HasChanges, Sub(pending) Show("event HasChanges", pending)
        Dim form As New Form With {.Text = "Model tour", .ClientSize = New Size(420, 260)}

        ' A text box in decimal, a track bar, radio buttons and a view without a control.
        Dim vtrim As UInteger = Model.Parameter("Vtrim").Index
        Dim box As New TextBox With {.Parent = form, .Location = New Point(10, 10), .Width = 100}
        ' The text box shows Vtrim in decimal, and its text is printed again after a register is
        ' set directly.
        Dim boxView As New View(box, vtrim, Nothing, View.TextType.ttDecimal)
        Dim slider As New TrackBar With {.Parent = form, .Location = New Point(130, 10), .Width = 270}
        Dim sliderView As New View(slider, Model.Parameter("Vset").Index)
        Dim optMode As Parameter = Model.Parameter("optMode")
        ' There is one radio button per value of optMode, each 130 pixels right of the last: value
        ' 0 sits at x 10 and value 2 at x 270.
        For value As UInteger = 0 To optMode.ValueCount - 1
            Dim radio As New RadioButton With {.Parent = form, .Location = New Point(10 + 130 * CInt(value), 70)}
            Dim radioView As New View(radio, optMode.Index, value)
        Next
        ' This view has no control; its three events report what happens to Vtrim, the same
        ' parameter the text box shows.
        Dim silent As New View(vtrim)
        AddHandler silent.DataHasChanged, Sub(v) Show("event DataHasChanged", v.Parameter.Name & " = " & v.Parameter.Text)
        AddHandler silent.ReadabilityHasChanged, Sub(v, readable) Show("event ReadabilityHasChanged", readable)
        AddHandler silent.WritabilityHasChanged, Sub(v, writable) Show("event WritabilityHasChanged", writable)

        ' A led of two colours, inverted, that reports clicks.
        Dim lamp As New led With {.Parent = form, .Location = New Point(10, 110), .Size = New Size(22, 15),
                                  .Color = Color.Green, .Color2nd = Color.Red, .BiColor = True, .Invert = True}
        AddHandler lamp.OnInfoClick, Sub(sender, active) Show("event OnInfoClick, active", active)
        lamp.Checked = True
        lamp.Reset()
        Dim panel As Panel = Model.CreatePanel(form)
        panel.SetBounds(10, 140, 400, 40)
        Show("CreatePanel", panel.BorderStyle)

        ' The registers.
        Show("registerCount", Model.registerCount)
        Show("ReadRegister(&H10)", Model.ReadRegister(&H10))
        Show("IsRegisterReadable(&H17)", Model.IsRegisterReadable(&H17))
        Show("IsRegisterWritable(&H00)", Model.IsRegisterWritable(&H0))
        ' The register is set directly and read back, then the text box and the pending flag are
        ' printed before WriteRegister sends it.
        Model.RegisterValue(&H16) = 42
        Show("RegisterValue(&H16) after = 42", Model.RegisterValue(&H16))
        Show("text box, in decimal", box.Text)
        Show("HasUnwrittenChanges", Model.HasUnwrittenChanges)
        Show("WriteRegister(&H16)", Model.WriteRegister(&H16))
        Model.RegisterValue(&H15) = 2
        ' Last() is the radio button added last, the one for the highest value of optMode.
        Show("radio button of optMode 2", form.Controls.OfType(Of RadioButton)().Last().Checked)
        Model.ClearChangedFlags()
        Show("HasUnwrittenChanges after Clear", Model.HasUnwrittenChanges)
        Show("WriteAll", Model.WriteAll())
        ' The same parameter is set with notifications off and then on, and the track bar is
        ' printed after each, so the two lines can be compared.
        Model.NotificationsEnabled = False
        Model.Parameter("Vset").Value = 3
        Show("track bar with notifications off", slider.Value)
        Model.NotificationsEnabled = True
        Model.Parameter("Vset").Value = 4
        Show("track bar with notifications on", slider.Value)

        ' Looking things up.
        Show("Find(""voltage"")", String.Join(", ", Model.Find("voltage").Select(Function(v) v.Parameter.Name)))
        Show("View(box).Parameter", Model.View(box).Parameter.Name)
        ' A name lookup can match part of a name, but the library tests expect "ew" to give the
        ' parameter named ew itself.
        Show("Parameter(""ew"")", Model.Parameter("ew").Caption)
        Dim p As Parameter = Model.Parameter("Vset")
        Show("DisplayHint(Vset)", Model.DisplayHint(p.Index))
        Show("CategoryName, GroupName", Model.CategoryName(p.Category) & ", " & Model.GroupName(p.Group))
        Show("GroupLocation", Model.GroupLocation(p.Category, p.Group))

        ' Help and the program's Popup.
        AddHandler form.Shown,
            Sub()
                ' These steps run from Shown, so the Popup finds the form's controls placed and
                ' shows its tooltip over a visible form.
                Model.ShowInfo(IO.Path.Combine(Application.StartupPath, "info", "Vset.html"), New Point(0, 0))
                Dim tip As New Midevik.Popup(form, "A Popup of the program", {p})
                Show("Popup over", String.Join(", ", tip.Parameters.Select(Function(x) x.Name)))
                ' The timer hides the Popup about three seconds after the form appears.
                Dim hide As New Timer With {.Interval = 3000, .Enabled = True}
                AddHandler hide.Tick, Sub() tip.Hide()
            End Sub
        Application.Run(form)
        Model.Shutdown()
    End Sub
End Module
