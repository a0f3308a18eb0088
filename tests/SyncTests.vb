Imports System.Xml.Linq
Imports Google.Contacts
Imports Google.GData.Extensions

''' <summary>
''' Integration tests for contact synchronization between an Outlook store and a Gmail account,
''' driven through the form's controls. Each test calls Reset, writes the Outlook side as an XML
''' file at the path in the OUTLOOK_STORE environment variable, seeds the Gmail account, and starts
''' the form. Synchronize then signs in, chooses the sync direction with the radio buttons and
''' clicks the sync button. Assertions read the result label and reload both sides afterwards.
''' Several tests synchronize a second time to show that a repeat run updates matching contacts
''' instead of adding duplicates.
''' </summary>
Public Class SyncTests

    ''' <summary>
    ''' Rel URI that GmailContact gives its single phone number, so it is seeded as a mobile number.
    ''' </summary>
    Const Mobile As String = "http://schemas.google.com/g/2005#mobile"
    ''' <summary>
    ''' Rel URI for home numbers, used to give a Gmail contact two home entries.
    ''' </summary>
    Const Home As String = "http://schemas.google.com/g/2005#home"

    ''' <summary>
    ''' Replaces the whole store each call, with the given contacts as the only children of the
    ''' default Contacts folder. The category element supplies the choice that
    ''' OptionsGroupCategoryAndFileAs selects.
    ''' </summary>
    Shared Sub WriteOutlook(ByVal ParamArray contacts As XElement())
        Dim store = <Outlook>
                        <Category>Lee's Friends</Category>
                        <Folder Name="Personal Folders" Type="0" EntryID="P0" StoreID="S1">
                            <Folder Name="Contacts" Type="2" EntryID="P1" Default="true"><%= contacts %></Folder>
                        </Folder>
                    </Outlook>
        store.Save(Environment.GetEnvironmentVariable("OUTLOOK_STORE"))
    End Sub

    ''' <summary>
    ''' Reloads the file from disk, so it reflects what the sync wrote rather than what WriteOutlook
    ''' built.
    ''' </summary>
    Shared Function OutlookContacts() As List(Of XElement)
        Return XDocument.Load(Environment.GetEnvironmentVariable("OUTLOOK_STORE")).Descendants("Contact").ToList()
    End Function

    Shared Function GmailContact(ByVal first As String, ByVal last As String, ByVal phone As String) As Contact
        Dim c As New Contact
        c.Name.FullName = first & " " & last
        c.Name.GivenName = first
        c.Name.FamilyName = last
        c.Phonenumbers.Add(New PhoneNumber With {.Value = phone, .Rel = Mobile})
        Return c
    End Function

    ''' <summary>Signs in, loads the default folders (Contacts is chosen) and synchronizes.</summary>
    Shared Function Synchronize(ByVal form As WindowsApplication1.Form1, ByVal outlookIsMaster As Boolean) As String
        ' An empty first combo box means the folders have not been loaded yet, so sign-in and
        ' loading run only on the first call and repeat syncs reuse the loaded state.
        If form.ComboBox1.Items.Count = 0 Then
            GoogleTests.SignIn(form, "ann@example.com")
            Click(form.Button1)
        End If
        ' Setting both buttons explicitly keeps the direction from depending on the previous run.
        form.RadioButton1.Checked = outlookIsMaster
        form.RadioButton2.Checked = Not outlookIsMaster
        Click(form.Button6)
        Return form.Label4.Text
    End Function

    <Fact>
    Public Sub OutlookIsMasterUpdatesAndAddsGmailContacts()
        Reset()
        WriteOutlook(<Contact EntryID="E1" FirstName="Ann" LastName="Lee" FullName="Ann Lee" MobileTelephoneNumber="555-2000"/>,
                     <Contact EntryID="E2" FirstName="Bob" LastName="Stone" FullName="Bob Stone" Email1Address="bob@example.com" HomeFaxNumber="555-7001" BusinessFaxNumber="555-7002"/>,
                     <Contact EntryID="E3" Email1Address="solo@example.com"/>,
                     <Contact EntryID="E4" CompanyName="Acme Ltd"/>)
        Dim gmail = GoogleTests.Account("ann@example.com")
        gmail.Insert(Nothing, GmailContact("Ann", "Lee", "555-1000"))
        Dim form = Start()

        ' Four Outlook contacts meet one Gmail contact with the same name. That one is updated and
        ' three are added, leaving four.
        Assert.Contains("4 contacts synchronized", Synchronize(form, True))

        Dim all = gmail.GetContacts().Entries
        Assert.Equal(4, all.Count)
        Assert.Equal("555-2000", all.Single(Function(c) c.Name.GivenName = "Ann").Phonenumbers.Single().Value)
        Dim bob = all.Single(Function(c) c.Name.GivenName = "Bob")
        Assert.Equal("bob@example.com", bob.Emails(0).Address)
        ' The Outlook home and business fax fields must land as separate numbers, told apart by
        ' the rel suffix.
        Assert.Equal("555-7001", bob.Phonenumbers.Single(Function(p) p.Rel.EndsWith("#home_fax")).Value)
        Assert.Equal("555-7002", bob.Phonenumbers.Single(Function(p) p.Rel.EndsWith("#work_fax")).Value)
        ' An email-only contact and a company-only contact still sync, though neither has a name.
        Assert.Contains(all, Function(c) c.Emails.Count = 1 AndAlso c.Emails(0).Address = "solo@example.com")
        Assert.Contains(all, Function(c) c.Organizations.Count = 1 AndAlso c.Organizations(0).Name = "Acme Ltd")

        ' A second run must match every contact it created, keeping the count at four.
        Synchronize(form, True)
        Assert.Equal(4, gmail.GetContacts().Entries.Count)
    End Sub

    <Fact>
    Public Sub AnEmptyHomeOneLeavesOneCopyOfHomeTwo()
        Reset()
        WriteOutlook(<Contact EntryID="E1" FirstName="Ann" LastName="Lee" FullName="Ann Lee" Home2TelephoneNumber="555-2002"/>,
                     <Contact EntryID="E2" Email1Address="solo@example.com" Home2TelephoneNumber="555-3002"/>)
        Dim gmail = GoogleTests.Account("ann@example.com")
        ' A Gmail contact with a name but no full name, and a nameless one, each with two home numbers.
        Dim ann = GmailContact("Ann", "Lee", "555-2001")
        ' Clearing the full name leaves only the given and family names for the match.
        ann.Name.FullName = Nothing
        Dim solo = New Contact
        solo.Emails.Add(New EMail("solo@example.com"))
        solo.Phonenumbers.Add(New PhoneNumber With {.Value = "555-3001", .Rel = Home})
        For Each c In {ann, solo}
            ' The first number was added with the mobile rel, so it is switched to home. The
            ' nameless contact's number is already home.
            c.Phonenumbers(0).Rel = Home
            c.Phonenumbers.Add(New PhoneNumber With {.Value = If(c Is ann, "555-2002", "555-3002"), .Rel = Home})
            gmail.Insert(Nothing, c)
        Next
        Dim form = Start()

        ' Outlook holds only the second home number, so each Gmail contact keeps exactly that one.
        ' Running twice shows the result is stable.
        For run = 1 To 2
            Assert.Contains("2 contacts synchronized", Synchronize(form, True))
            Dim all = gmail.GetContacts().Entries
            Assert.Equal("Ann Lee", all(0).Name.FullName)
            Assert.Equal({"555-2002"}, all(0).Phonenumbers.Select(Function(p) p.Value))
            Assert.Equal({"555-3002"}, all(1).Phonenumbers.Select(Function(p) p.Value))
        Next
    End Sub

    <Fact>
    Public Sub GmailIsMasterUpdatesAndAddsOutlookContacts()
        Reset()
        WriteOutlook(<Contact EntryID="E1" FirstName="Ann" LastName="Lee" FullName="Ann Lee" MobileTelephoneNumber="555-1000"/>)
        Dim gmail = GoogleTests.Account("ann@example.com")
        gmail.Insert(Nothing, GmailContact("Ann", "Lee", "555-2000"))
        gmail.Insert(Nothing, GmailContact("Carl", "Moss", "555-3000"))
        Dim form = Start()

        Assert.Contains("2 contacts synchronized", Synchronize(form, False))

        Dim all = OutlookContacts()
        Assert.Equal(2, all.Count)
        ' Gmail is master, so the existing Outlook mobile number 555-1000 is overwritten and the
        ' unmatched Gmail contact is added.
        Assert.Equal("555-2000", all.Single(Function(c) c.@FirstName = "Ann").@MobileTelephoneNumber)
        Assert.Equal("555-3000", all.Single(Function(c) c.@FirstName = "Carl").@MobileTelephoneNumber)

        Synchronize(form, False)
        Assert.Equal(2, OutlookContacts().Count)
    End Sub

    <Fact>
    Public Sub OptionsGroupCategoryAndFileAs()
        Reset()
        WriteOutlook(<Contact EntryID="E1" FirstName="Ann" LastName="Lee" FullName="Ann Lee" FileAs="Lee, Ann" Categories="Lee's Friends"/>,
                     <Contact EntryID="E2" FirstName="Bob" LastName="Stone" FullName="Bob Stone" FileAs="Stone, Bob" Categories="Work"/>)
        Dim gmail = GoogleTests.Account("ann@example.com")
        gmail.Insert(Nothing, New Group With {.Title = "Family"})
        Dim form = Start()
        GoogleTests.SignIn(form, "ann@example.com")
        Click(form.Button1)
        ' Groups are loaded so the group combo box can offer the seeded group.
        form.GetGroups()
        Click(form.Button10)
        ' These settings set a target group, restrict the sync to one category, and take the full
        ' name from FileAs.
        form.CheckBox2.Checked = True
        form.ComboBox4.SelectedIndex = form.ComboBox4.Items.IndexOf("Family")
        form.CheckBox5.Checked = True
        form.ComboBox3.SelectedIndex = form.ComboBox3.Items.IndexOf("Lee's Friends")
        form.CheckBox4.Checked = True

        Synchronize(form, True)

        ' The second contact is in another category, so only one contact reaches Gmail. Its full
        ' name is the FileAs text, and it joins the single group.
        Dim ann = gmail.GetContacts().Entries.Single()
        Assert.Equal("Lee, Ann", ann.Name.FullName)
        Assert.Equal(gmail.GetGroups().Entries.Single().Id, ann.GroupMembership.Single().HRef)

        ' A checked box with nothing chosen is refused.
        form.ComboBox3.SelectedIndex = 0
        ' Index 0 counts as no choice, so the click is refused with a message instead of syncing.
        Assert.Contains(Click(form.Button6), Function(m) m.Contains("Select a Outlook Category"))
    End Sub

    <Fact>
    Public Sub CountdownReachingZeroRunsAScheduledSync()
        Reset()
        WriteOutlook(<Contact EntryID="E1" FirstName="Ann" LastName="Lee" FullName="Ann Lee"/>)
        Dim form = Start()
        GoogleTests.SignIn(form, "ann@example.com")
        Click(form.Button1)
        form.RadioButton1.Checked = True
        form.CheckBox1.Checked = True
        form.TextBox3.Text = "1"
        Click(form.Button5)
        ' A one-minute interval shows as 1:00.
        Assert.Equal("1:00", form.Label11.Text)

        ' Setting the label to one second left makes the next tick reach zero without waiting.
        form.Label11.Text = "00:01"
        Tick(form.Timer1)
        Assert.Equal("00:00", form.Label11.Text)
        ' The tick at zero runs the sync and resets the countdown to the interval.
        Tick(form.Timer1)

        Assert.Equal("Ann Lee", GoogleTests.Account("ann@example.com").GetContacts().Entries.Single().Name.FullName)
        Assert.Contains("1 contacts synchronized", form.Label4.Text)
        Assert.Equal("1:00", form.Label11.Text)

        ' Turning the schedule off stops the countdown.
        form.CheckBox1.Checked = False
        ' Unchecking the schedule box must disable the timer.
        Assert.False(form.Timer1.Enabled)
    End Sub

End Class
