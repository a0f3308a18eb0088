''' <summary>
''' Drives the main form through its buttons and timers and checks what it then shows: panels that
''' collapse and expand, the categories box filled after a restart, the second profile's folder
''' lists, and the tray icon that blinks. Each test calls Reset before Start, so it gets its own
''' settings folder and Outlook store. The tests that read Outlook first write the fixed store from
''' OutlookTests, so the folders and categories they expect are known.
''' </summary>
Public Class FormTests

    <Fact>
    Public Sub PanelsCollapseAndExpand()
        Reset()
        Dim form = Start()
        Dim height = form.GroupBox1.Height
        Click(form.Button12)
        Assert.Equal(15, form.GroupBox1.Height)
        Assert.Equal("+", form.Button12.Text)
        ' A collapsed panel is 15 high and the next one sits 6 below it, so GroupBox2 moves up
        ' with GroupBox1.
        Assert.Equal(form.GroupBox1.Top + 15 + 6, form.GroupBox2.Top)
        Click(form.Button12)
        Assert.Equal(height, form.GroupBox1.Height)
        Assert.Equal("-", form.Button12.Text)
        Click(form.Button25)
        Assert.Equal(15, form.GroupBox10.Height)
        Assert.Equal("+", form.Button25.Text)
        Click(form.Button25)
        Assert.True(form.GroupBox10.Height > 15)
        Assert.Equal("-", form.Button25.Text)

        Click(form.Button22)
        For Each box In {form.GroupBox1, form.GroupBox2, form.GroupBox3, form.GroupBox4, form.GroupBox5, form.GroupBox9, form.GroupBox10}
            Assert.Equal(15, box.Height)
        Next
        Click(form.Button23)
        For Each box In {form.GroupBox1, form.GroupBox2, form.GroupBox3, form.GroupBox4, form.GroupBox5, form.GroupBox9, form.GroupBox10}
            Assert.True(box.Height > 15)
        Next
    End Sub

    <Fact>
    Public Sub SavedCategoriesBoxFillsTheCategoriesAtStart()
        Reset()
        OutlookTests.WriteStore()
        Dim form = Start()
        Click(form.Button1)
        form.CheckBox5.Checked = True
        ' Button8 saves the settings, so the next Start reads CheckBox5 back.
        Click(form.Button8)

        form = Start()
        Assert.True(form.CheckBox5.Checked)
        ' One tick of Timer3 fills the box from the store's categories, after an empty entry, and
        ' then stops the timer.
        Tick(form.Timer3)
        Assert.Equal({"", "Friends", "Work"}, form.ComboBox3.Items.Cast(Of String)())
        Assert.False(form.Timer3.Enabled)
    End Sub

    <Fact>
    Public Sub ProfileTwoFoldersFillInStep()
        Reset()
        OutlookTests.WriteStore()
        Dim form = Start()
        Click(form.Button26)
        Assert.Equal({"All Contacts", "Contacts in Personal Folders", "Shared Contacts"}, form.ComboBox5.Items.Cast(Of String)())
        Assert.Equal("P1,S1", form.ComboBox6.Text)
        form.ComboBox5.SelectedIndex = 2
        ' Each id reads EntryID,StoreID, and index 2 is the second store's top folder.
        Assert.Equal("Q0,S2", form.ComboBox6.Text)
    End Sub

    <Fact>
    Public Sub TrayIconBlinksDuringASync()
        Reset()
        Dim form = Start()
        Dim still = form.NotifyIcon1.Icon
        form.startAnimation()
        Assert.True(form.Timer2.Enabled)
        Tick(form.Timer2)
        Assert.NotSame(still, form.NotifyIcon1.Icon)
        form.StopAnimation()
        Assert.False(form.Timer2.Enabled)
    End Sub

End Class
