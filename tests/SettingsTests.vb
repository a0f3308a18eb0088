Imports System.Xml.Linq

Public Class SettingsTests

    <Fact>
    Public Sub StartLoadsTheSavedSettings()
        Reset()
        Dim form = Start()
        ' The program's own encoding of the password.
        Dim password = form.Encrypt("secret")
        form.Dispose()
        Reset()
        ' Profile 2's password as the program saved it before it protected passwords.
        Dim oldPassword = New String("secret is the encrypted text".Select(Function(c, k) ChrW(AscW(c) + 5 + k)).ToArray())
        ' UserName and Password belong to profile 1, shown in TextBox1 and TextBox2. UserName1 and
        ' Password1 belong to profile 2, whose password shows in TextBox7.
        Dim gmail As New XElement("Gmailinfo", New XElement("UserName", "ann@example.com"), New XElement("Password", password), New XElement("UserName1", "bob@example.com"), New XElement("Password1", oldPassword))
        gmail.Save(SettingsFile("GmailInfo.xml"))
        ' SyncType GmailToContacts selects RadioButton2, and Interval 2 fills TextBox3 and sets
        ' the countdown to 2:00. outlookFlders and Foldersid are lists joined by an escaped <br/>,
        ' with names and ids in the same order.
        XDocument.Parse("<Schedinfo><EnableSchedule>True</EnableSchedule><Interval>2</Interval><SyncType>GmailToContacts</SyncType><OutlookFolder>Contacts in Personal Folders</OutlookFolder><OutlookFolderid>A,B</OutlookFolderid>" &
            "<EnableBaloonTip>False</EnableBaloonTip><OutlookCateg>False</OutlookCateg><GoogleGrps>False</GoogleGrps><Filas>False</Filas><Gog></Gog><Ouc></Ouc><OutlookFolder2></OutlookFolder2><OutlookFolderid2></OutlookFolderid2>" &
            "<outlookFlders>All Contacts&lt;br/&gt;Contacts in Personal Folders</outlookFlders><Foldersid>All Contacts&lt;br/&gt;A,B</Foldersid><outlookFlders1></outlookFlders1><Foldersid1></Foldersid1><ClientSecret>s</ClientSecret><Clientid>i</Clientid></Schedinfo>").Save(SettingsFile("SchedInfo.xml"))
        XDocument.Parse("<Proxyinfo><Proxy_server>proxy.local:8080</Proxy_server><upxy>False</upxy><UN_v></UN_v><PW_d></PW_d><DF_p>False</DF_p><EN_P>True</EN_P></Proxyinfo>").Save(SettingsFile("ProxyInfo.xml"))

        form = Start()

        Assert.Equal(5, form.TabControl1.TabPages.Count)
        Assert.Equal("ann@example.com", form.TextBox1.Text)
        Assert.Equal("secret", form.TextBox2.Text)
        Assert.Equal("secret", form.TextBox7.Text)
        Assert.True(form.RadioButton2.Checked)
        Assert.Equal("2", form.TextBox3.Text)
        Assert.Equal("2:00", form.Label11.Text)
        Assert.Equal("Contacts in Personal Folders", form.ComboBox1.Text)
        Assert.Equal("proxy.local:8080", form.TextBox5.Text)
    End Sub

    <Fact>
    Public Sub SaveAllSettingsComesBackAfterARestart()
        Reset()
        Dim form = Start()
        form.TextBox1.Text = "ann@example.com"
        form.TextBox2.Text = "secret"
        ' The boxes are filled by hand, names and ids in the same order, so no Outlook store is
        ' needed. Index 1 picks the real folder.
        form.ComboBox1.Items.AddRange({"All Contacts", "Contacts in Personal Folders"})
        form.ComboBox2.Items.AddRange({"All Contacts", "A,B"})
        form.ComboBox1.SelectedIndex = 1
        form.RadioButton2.Checked = True
        form.CheckBox1.Checked = True
        form.TextBox3.Text = "3"
        ' Button8 writes the settings files and reports in a message box, whose text Click
        ' returns.
        Assert.Contains("Settings Saved", Click(form.Button8)(0))
        ' The saved password is protected with the user's key.
        Dim stored = XDocument.Load(SettingsFile("GmailInfo.xml")).Root.Element("Password").Value
        ' Unprotect throws unless the bytes were protected with this user's key, so passing this
        ' check shows the stored value is not the plain password.
        Assert.NotEmpty(Security.Cryptography.ProtectedData.Unprotect(Convert.FromBase64String(stored), Nothing, Security.Cryptography.DataProtectionScope.CurrentUser))

        form = Start()
        Assert.Equal("ann@example.com", form.TextBox1.Text)
        Assert.Equal("secret", form.TextBox2.Text)
        Assert.Equal("Contacts in Personal Folders", form.ComboBox1.Text)
        Assert.True(form.RadioButton2.Checked)
        Assert.True(form.CheckBox1.Checked)
        Assert.Equal("3", form.TextBox3.Text)

        ' "All Contacts" may not be saved: SchedInfo.xml stays as it was.
        Dim before = IO.File.ReadAllText(SettingsFile("SchedInfo.xml"))
        ' Index 0 is All Contacts, which Button8 refuses. Changing the interval to 9 would show up
        ' in the file if anything were written.
        form.ComboBox1.SelectedIndex = 0
        form.TextBox3.Text = "9"
        Dim shown = Click(form.Button8)
        Assert.Contains(shown, Function(s) s.Contains("All Contacts folder is not allowed"))
        Assert.Equal(before, IO.File.ReadAllText(SettingsFile("SchedInfo.xml")))
    End Sub

    <Fact>
    Public Sub CountdownTakesOneMinute()
        Reset()
        Dim form = Start()
        form.Label11.Text = "01:00"
        ' ChangeTime takes one from the right-hand part and borrows from the left when that is
        ' zero, so 01:00 becomes 00:59, with both parts kept two digits wide.
        form.ChangeTime()
        Assert.Equal("00:59", form.Label11.Text)
        form.Label11.Text = "10:05"
        ' Without a borrow only the right-hand part changes: 10:05 becomes 10:04.
        form.ChangeTime()
        Assert.Equal("10:04", form.Label11.Text)
    End Sub

    <Fact>
    Public Sub ProxySettingsAreSavedLoadedAndEnableTheirPanels()
        Reset()
        Dim form = Start()
        form.CheckBox11.Checked = True
        form.CheckBox7.Checked = False
        form.CheckBox6.Checked = True
        form.TextBox5.Text = "http://proxy.local:8080"
        form.TextBox6.Text = "user"
        form.TextBox4.Text = "pass"
        ' Button9 saves the proxy settings. After the restart the checks and texts come back, and
        ' they enable GroupBox5, GroupBox6 and GroupBox7.
        Click(form.Button9)

        form = Start()
        Assert.Equal("http://proxy.local:8080", form.TextBox5.Text)
        Assert.Equal("user", form.TextBox6.Text)
        Assert.Equal("pass", form.TextBox4.Text)
        Assert.True(form.CheckBox11.Checked)
        Assert.True(form.CheckBox6.Checked)
        Assert.False(form.CheckBox7.Checked)
        Assert.True(form.GroupBox5.Enabled)
        Assert.True(form.GroupBox6.Enabled)
        Assert.True(form.GroupBox7.Enabled)
    End Sub

End Class
