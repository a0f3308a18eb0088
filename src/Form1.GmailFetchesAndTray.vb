' Reads the signed-in user's Google contacts through the GData contacts API into row-indexed
' string tables on the form, and handles the tray icon, the link labels and restoring the window.
' GetAllGmailContactsGrp fills contactRows, optionally filtered by the group chosen in ComboBox4.
' GetAllGmailContactsToIndex fills gmailIndexRows with every contact and fewer columns. Both write
' parallel per-row arrays (names, e-mails, companies, Contact objects) at the same index i,
' starting at 1, and leave cnt at the last filled row. ClearContactRows and ClearIndexes reset the
' tables before a new run, while ClearRow empties one row before it is refilled.
Imports System.Security
Imports System.Security.Cryptography
Imports Microsoft.Office.Interop.Outlook
Imports System.Threading
Imports Google.GData.Client
Imports Google.GData.Extensions
Imports Google.GData.Contacts
Imports Google.Contacts

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel

    ''' <summary>
    ''' Cleared together with the other per-row tables in ClearIndexes. The slots are indexed 0 to
    ''' 9999, matching the loop bounds used there.
    ''' </summary>
    Dim nme1c(9999) As String
    Dim ecn3(9999) As Contact

    ''' <summary>
    ''' Fetches contacts into contactRows, using columns 0 to 42 of each row. A failure on one
    ''' contact is logged and skipped. A failure while building the request or running the query
    ''' sets gmailFetchFailed without showing any message.
    ''' </summary>
    Public Sub GetAllGmailContactsGrp()


        Try

            ' The previous settings, request and feed are released before new ones are built, so a
            ' failure partway through never leaves an old feed in f.
            Rs = Nothing
            cr = Nothing


            f = Nothing
            ' Each call builds fresh settings and a fresh request from the current oauthParameters.
            Rs = New RequestSettings("Gmail Sync", oauthParameters)
            cr = New ContactsRequest(Rs)
            SetProxy()

            ' With AutoPaging on, enumerating f.Entries requests further pages of 100 as needed,
            ' so the loop below sees every matching contact, not just the first page.
            Rs.PageSize = 100
            Rs.AutoPaging = True


            ' "default" addresses the contacts of the account whose oauthParameters were supplied.
            Dim query As New ContactsQuery(ContactsQuery.CreateContactsUri("default"))


            Try
                ' When the first ComboBox4 entry (index 0) is selected, the lookup at -1 throws
                ' and is swallowed, so the query runs with no group filter and returns every
                ' contact. Entry j of groupIds therefore matches ComboBox4 item j+1.
                query.Group = groupIds(ComboBox4.SelectedIndex - 1)

            Catch ex1 As IndexOutOfRangeException

            End Try

            f = cr.Get(Of Contact)(query)

            ' gmailTotalResults and the progress text use the server's TotalResults, not the count
            ' of rows actually filled.
            gmailTotalResults = f.TotalResults
            ' Rows start at 1, so the fetch never writes row 0. The variable i advances only when
            ' a contact is fully copied. If contact 3 throws, row 3 is cleared and reused by
            ' contact 4, and cnt stays at 2 until that succeeds.
            Dim i As Integer = 1
            cnt = 0
            delcnt = 0
            Dim entry As Contact
            For Each entry In f.Entries
                Try
                    ' The row is emptied first, so a row left half written by a contact that
                    ' failed does not keep stale fields.
                    ClearRow(contactRows, i)

                    contactRows(i, 0) = entry.Name.FullName

                    ' Shown as, for example, "Fetching Gmail Contact 5/240". The same text later
                    ' feeds the tray balloon in NotifyIcon1_MouseClick.
                    Label4.Text = "Fetching Gmail Contact " & i.ToString & "/" & f.TotalResults.ToString

                    RefreshProgress()
                    gmailFullNames(i) = entry.Name.FullName
                    gmailGivenNames(i) = entry.Name.GivenName
                    gmailAdditionalNames(i) = entry.Name.AdditionalName
                    gmailFamilyNames(i) = entry.Name.FamilyName


                    ' gmailContacts keeps the Contact object for the same row index as the string
                    ' tables.
                    gmailContacts(i) = entry

                    ' Only the first three addresses are kept, in columns 1 to 3 and the three
                    ' e-mail arrays. Any further addresses are dropped.
                    If entry.Emails.Count > 0 Then
                        contactRows(i, 1) = entry.Emails(0).Address
                        gmailFirstEmails(i) = entry.Emails(0).Address
                    End If

                    If entry.Emails.Count > 1 Then
                        contactRows(i, 2) = entry.Emails(1).Address

                        gmailSecondEmails(i) = entry.Emails(1).Address
                    End If

                    If entry.Emails.Count > 2 Then
                        contactRows(i, 3) = entry.Emails(2).Address

                        gmailThirdEmails(i) = entry.Emails(2).Address
                    End If


                    ' Only the first home address is copied, to columns 4 to 10. Exit For stops at
                    ' it, so a later home address is ignored.
                    For Each item In entry.PostalAddresses
                        If item.Rel = ContactsRelationships.IsHome Then
                            contactRows(i, 4) = item.Housename
                            contactRows(i, 5) = item.Street
                            contactRows(i, 6) = item.City
                            contactRows(i, 7) = item.Postcode
                            contactRows(i, 8) = item.Pobox
                            contactRows(i, 9) = item.Region
                            contactRows(i, 10) = item.Country
                            Exit For
                        End If
                    Next
                    ' Only the first work address is copied, to columns 11 to 17. A contact with
                    ' no work address leaves these columns as ClearRow set them.
                    For Each item In entry.PostalAddresses
                        If item.Rel = ContactsRelationships.IsWork Then
                            contactRows(i, 11) = item.Housename
                            contactRows(i, 12) = item.Street
                            contactRows(i, 13) = item.City
                            contactRows(i, 14) = item.Postcode
                            contactRows(i, 15) = item.Pobox
                            contactRows(i, 16) = item.Region
                            contactRows(i, 17) = item.Country
                            Exit For
                        End If
                    Next


                    ' One flag per column makes each column take only the first number of its
                    ' kind. Home and work numbers get two columns each: a first home number goes
                    ' to 19, a second to 20, and a third is ignored.
                    Dim bmobile, bh1, bh2, bw1, bw2, bwf, bhf, bworg, bcar As Boolean
                    bh1 = False
                    bh2 = False
                    bw1 = False
                    bw2 = False
                    bcar = False
                    bwf = False
                    bhf = False
                    bmobile = False
                    bworg = False

                    For Each No As PhoneNumber In entry.Phonenumbers
                        If (bmobile = False And No.Rel = "http://schemas.google.com/g/2005#mobile") Then
                            contactRows(i, 18) = No.Value
                            bmobile = True
                        End If

                        ' The company-main (40) and car (42) numbers are read only in this method.
                        ' GetAllGmailContactsToIndex leaves those columns empty.
                        If (bworg = False And No.Rel = "http://schemas.google.com/g/2005#company_main") Then
                            contactRows(i, 40) = No.Value
                            bworg = True

                        End If


                        If (bcar = False And No.Rel = "http://schemas.google.com/g/2005#car") Then
                            contactRows(i, 42) = No.Value
                            bcar = True

                        End If

                        ' The ElseIf means a single home number fills only column 19. Column 20 is
                        ' filled only when a second home number appears.
                        If (bh1 = False And No.Rel = "http://schemas.google.com/g/2005#home") Then
                            contactRows(i, 19) = No.Value
                            bh1 = True
                        ElseIf (bh2 = False And No.Rel = "http://schemas.google.com/g/2005#home") Then

                            contactRows(i, 20) = No.Value
                            bh2 = True
                        End If

                        If (bw1 = False And No.Rel = "http://schemas.google.com/g/2005#work") Then
                            contactRows(i, 21) = No.Value
                            bw1 = True
                        ElseIf (bw2 = False And No.Rel = "http://schemas.google.com/g/2005#work") Then

                            contactRows(i, 22) = No.Value
                            bw2 = True
                        End If

                        If (bwf = False And No.Rel = "http://schemas.google.com/g/2005#work_fax") Then
                            contactRows(i, 23) = No.Value
                            bwf = True
                        End If

                        If (bhf = False And No.Rel = "http://schemas.google.com/g/2005#home_fax") Then
                            contactRows(i, 24) = No.Value
                            bhf = True
                        End If

                    Next

                    ' There is no Exit For, so the last matching website wins. With two
                    ' "home-page" entries, column 25 holds the second one. Profile links go to
                    ' column 37.
                    If entry.ContactEntry.Websites.Count > 0 Then
                        For k As Integer = 0 To entry.ContactEntry.Websites.Count - 1

                            If entry.ContactEntry.Websites(k).Rel = "home-page" Then
                                contactRows(i, 25) = entry.ContactEntry.Websites(k).Href


                            End If
                            If entry.ContactEntry.Websites(k).Rel = "profile" Then
                                contactRows(i, 37) = entry.ContactEntry.Websites(k).Href


                            End If
                        Next
                    End If

                    ' A birthday that is Nothing or empty leaves column 38 empty. Otherwise the
                    ' stored text is copied unchanged.
                    If (entry.ContactEntry.Birthday = "" = False And entry.ContactEntry.Birthday Is Nothing = False) Then
                        contactRows(i, 38) = entry.ContactEntry.Birthday

                    End If

                    If entry.ContactEntry.Events.Count > 0 Then
                        For k As Integer = 0 To entry.ContactEntry.Events.Count - 1


                            ' Anniversaries are written to column 39 as yyyy-MM-dd using the
                            ' event's start time. If there are several, the last one is kept.
                            If entry.ContactEntry.Events(k).Relation = "anniversary" Then
                                contactRows(i, 39) = entry.ContactEntry.Events(k).When.StartTime.ToString("yyyy-MM-dd")


                            End If

                        Next
                    End If

                    If (entry.ContactEntry.Relations.Count > 0) Then
                        For k As Integer = 0 To entry.ContactEntry.Relations.Count - 1

                            ' The spouse relation goes to column 41. As with websites, the last
                            ' matching relation overwrites any earlier one.
                            If entry.ContactEntry.Relations(k).Rel = "spouse" Then
                                contactRows(i, 41) = entry.ContactEntry.Relations(k).Value


                            End If

                        Next
                    End If

                    contactRows(i, 26) = entry.Name.NamePrefix
                    contactRows(i, 27) = entry.Name.GivenName
                    contactRows(i, 28) = entry.Name.AdditionalName
                    contactRows(i, 29) = entry.Name.FamilyName
                    contactRows(i, 30) = entry.Name.NameSuffix

                    ' Only the first organisation is used: 31 title, 32 company name. The name is
                    ' also copied to gmailCompanies.
                    If entry.ContactEntry.Organizations.Count > 0 Then
                        contactRows(i, 31) = entry.Organizations(0).Title
                        contactRows(i, 32) = entry.Organizations(0).Name

                        gmailCompanies(i) = entry.Organizations(0).Name
                    End If


                    ' Column 33 holds the entry's Content text. Column 34 collects group names.
                    contactRows(i, 33) = entry.Content
                    ' Each membership href is rewritten from /base to /full and from http: to
                    ' https: before the FindGrp lookup. Results are joined with commas, so two
                    ' groups yield "A,B". With no memberships, column 34 stays empty.
                    For qw As Integer = 0 To entry.GroupMembership.Count - 1
                        If qw <> 0 Then
                            contactRows(i, 34) += "," & FindGrp(entry.GroupMembership(qw).HRef.Replace("/base", "/full").Replace("http:", "https:"))
                        Else
                            contactRows(i, 34) = FindGrp(entry.GroupMembership(qw).HRef.Replace("/base", "/full").Replace("http:", "https:"))

                        End If

                    Next


                    ' cnt is set only after the whole row is written, so it always names the last
                    ' fully copied row.
                    cnt = i
                    i = i + 1

                Catch ex2 As IndexOutOfRangeException

                    ' The exception is logged and the loop moves to the next entry with the same
                    ' i, so the failed contact's row is overwritten.
                    WriteErrorLog("Fetch contact frm gmail GRp excepTion" & ex2.Message)


                Catch ext2 As NullReferenceException
                    WriteErrorLog("Fetch contact frm gmail GRp excepTion" & ext2.Message)
                Catch sysex2 As SystemException
                    WriteErrorLog("Fetch contact frm gmail grp exception" & sysex2.Message)
                End Try

            Next




        Catch exx1 As IndexOutOfRangeException
            ' Any of these outer failures ends the fetch. Rows already written stay in
            ' contactRows, and cnt reflects them.
            gmailFetchFailed = True

        Catch exs2 As SystemException
            gmailFetchFailed = True

        Catch er As GDataRequestException
            gmailFetchFailed = True

        End Try
    End Sub

    ''' <summary>
    ''' Fetches every contact, with no group filter, into gmailIndexRows. Columns 37 to 42 are never
    ''' filled, because profile links, birthday, anniversary, spouse, company-main and car numbers
    ''' are not read. Unlike the group fetch, sign-in and connection failures also show a message
    ''' box.
    ''' </summary>
    Public Sub GetAllGmailContactsToIndex()




        Try

            Rs = Nothing
            cr = Nothing


            f = Nothing
            Rs = New RequestSettings("Gmail Sync", oauthParameters)
            cr = New ContactsRequest(Rs)
            SetProxy()

            Rs.PageSize = 100
            Rs.AutoPaging = True

            ' GetContacts reads the default contact feed, with the same paging settings as above.
            f = cr.GetContacts()

            gmailTotalResults = f.TotalResults
            Dim i As Integer = 1
            cnt = 0
            delcnt = 0
            Dim entry As Contact

            For Each entry In f.Entries
                Try
                    ' ClearRow also empties the shared e-mail and company arrays for row i. Those
                    ' arrays are therefore shared between this method and GetAllGmailContactsGrp,
                    ' and whichever runs last owns them.
                    ClearRow(gmailIndexRows, i)

                    gmailIndexRows(i, 0) = entry.Name.FullName

                    Label4.Text = "Fetching Gmail Contact " & i.ToString & "/" & f.TotalResults.ToString

                    RefreshProgress()
                    gmailFullNames(i) = entry.Name.FullName
                    gmailGivenNames(i) = entry.Name.GivenName
                    gmailAdditionalNames(i) = entry.Name.AdditionalName
                    gmailFamilyNames(i) = entry.Name.FamilyName

                    gmailContacts(i) = entry

                    If entry.Emails.Count > 0 Then
                        gmailIndexRows(i, 1) = entry.Emails(0).Address
                        gmailFirstEmails(i) = entry.Emails(0).Address
                    End If

                    If entry.Emails.Count > 1 Then
                        gmailIndexRows(i, 2) = entry.Emails(1).Address

                        gmailSecondEmails(i) = entry.Emails(1).Address
                    End If

                    If entry.Emails.Count > 2 Then
                        gmailIndexRows(i, 3) = entry.Emails(2).Address

                        gmailThirdEmails(i) = entry.Emails(2).Address
                    End If


                    For Each item In entry.PostalAddresses
                        If item.Rel = ContactsRelationships.IsHome Then
                            gmailIndexRows(i, 4) = item.Housename
                            gmailIndexRows(i, 5) = item.Street
                            gmailIndexRows(i, 6) = item.City
                            gmailIndexRows(i, 7) = item.Postcode
                            gmailIndexRows(i, 8) = item.Pobox
                            gmailIndexRows(i, 9) = item.Region
                            gmailIndexRows(i, 10) = item.Country
                            Exit For
                        End If
                    Next
                    For Each item In entry.PostalAddresses
                        If item.Rel = ContactsRelationships.IsWork Then
                            gmailIndexRows(i, 11) = item.Housename
                            gmailIndexRows(i, 12) = item.Street
                            gmailIndexRows(i, 13) = item.City
                            gmailIndexRows(i, 14) = item.Postcode
                            gmailIndexRows(i, 15) = item.Pobox
                            gmailIndexRows(i, 16) = item.Region
                            gmailIndexRows(i, 17) = item.Country
                            Exit For
                        End If
                    Next


                    ' The flags work as in GetAllGmailContactsGrp: the first match of each type
                    ' wins, and home and work take two numbers each in columns 19–20 and 21–22.
                    Dim bh1, bh2, bw1, bw2, bwf, bhf, bmobile As Boolean
                    bh1 = False
                    bh2 = False
                    bw1 = False
                    bw2 = False
                    bwf = False
                    bhf = False
                    bmobile = False

                    For Each No As PhoneNumber In entry.Phonenumbers
                        If (bmobile = False And No.Rel = "http://schemas.google.com/g/2005#mobile") Then
                            gmailIndexRows(i, 18) = No.Value
                            bmobile = True
                        End If


                        If (bh1 = False And No.Rel = "http://schemas.google.com/g/2005#home") Then
                            gmailIndexRows(i, 19) = No.Value
                            bh1 = True
                        ElseIf (bh2 = False And No.Rel = "http://schemas.google.com/g/2005#home") Then

                            gmailIndexRows(i, 20) = No.Value
                            bh2 = True
                        End If

                        If (bw1 = False And No.Rel = "http://schemas.google.com/g/2005#work") Then
                            gmailIndexRows(i, 21) = No.Value
                            bw1 = True
                        ElseIf (bw2 = False And No.Rel = "http://schemas.google.com/g/2005#work") Then

                            gmailIndexRows(i, 22) = No.Value
                            bw2 = True
                        End If

                        If (bwf = False And No.Rel = "http://schemas.google.com/g/2005#work_fax") Then
                            gmailIndexRows(i, 23) = No.Value
                            bwf = True
                        End If

                        If (bhf = False And No.Rel = "http://schemas.google.com/g/2005#home_fax") Then
                            gmailIndexRows(i, 24) = No.Value
                            bhf = True
                        End If

                    Next

                    ' The last "home-page" link wins in column 25.
                    If entry.ContactEntry.Websites.Count > 0 Then
                        For k As Integer = 0 To entry.ContactEntry.Websites.Count - 1

                            If entry.ContactEntry.Websites(k).Rel = "home-page" Then
                                gmailIndexRows(i, 25) = entry.ContactEntry.Websites(k).Href


                            End If

                        Next
                    End If

                    gmailIndexRows(i, 26) = entry.Name.NamePrefix
                    gmailIndexRows(i, 27) = entry.Name.GivenName
                    gmailIndexRows(i, 28) = entry.Name.AdditionalName
                    gmailIndexRows(i, 29) = entry.Name.FamilyName
                    gmailIndexRows(i, 30) = entry.Name.NameSuffix

                    If entry.ContactEntry.Organizations.Count > 0 Then
                        gmailIndexRows(i, 31) = entry.Organizations(0).Title
                        gmailIndexRows(i, 32) = entry.Organizations(0).Name

                        gmailCompanies(i) = entry.Organizations(0).Name
                    End If


                    gmailIndexRows(i, 33) = entry.Content
                    For qw As Integer = 0 To entry.GroupMembership.Count - 1
                        If qw <> 0 Then
                            gmailIndexRows(i, 34) += "," & FindGrp(entry.GroupMembership(qw).HRef.Replace("/base", "/full").Replace("http:", "https:"))
                        Else
                            gmailIndexRows(i, 34) = FindGrp(entry.GroupMembership(qw).HRef.Replace("/base", "/full").Replace("http:", "https:"))

                        End If

                    Next


                    ' As in the group fetch, i advances only on success, so a failing contact's
                    ' row is reused by the next one.
                    cnt = i
                    i = i + 1
                Catch ex2 As IndexOutOfRangeException

                    ' Per-contact failures are only logged. They do not set gmailFetchFailed.
                    WriteErrorLog("Fetch contact frm gmaiL excepTion" & ex2.Message)


                Catch sysex2 As SystemException
                    WriteErrorLog("Fetch contact frm gMAail exception" & sysex2.Message)
                End Try

            Next


        Catch ex As CaptchaRequiredException
            ' Sign-in and connection failures set gmailFetchFailed so callers can tell that this
            ' fetch failed.
            MessageBox.Show("Check Gmail Username .. " & ex.Message)
            gmailFetchFailed = True

        Catch exx As InvalidCredentialsException
            MessageBox.Show("Check Username and Password. Save Settings. Try again.. " & exx.Message)
            gmailFetchFailed = True

        Catch ee As GDataRequestException
            ' On a request failure, Contact_Sync_Login is disposed before the network message
            ' appears.
            Contact_Sync_Login.Dispose()
            MessageBox.Show("Check Firewall \ Network Settings.Cannot Connect to Server.. " & ee.Message)
            gmailFetchFailed = True

        End Try
    End Sub


    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Process.Start with the link text opens it with the shell's default handler, usually the
        ' browser for a URL.
        System.Diagnostics.Process.Start(LinkLabel1.Text)
    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        System.Diagnostics.Process.Start(LinkLabel2.Text)
    End Sub

    ''' <summary>
    ''' The clicked link text from the rich text box is passed to the shell in the same way.
    ''' </summary>
    Private Sub RichTextBox1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles RichTextBox1.LinkClicked
        System.Diagnostics.Process.Start(e.LinkText)

    End Sub
    Private Sub Form1_LocationChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.LocationChanged


    End Sub

    ''' <summary>
    ''' The form is re-centred on the primary screen's working area on every resize. For example, a
    ''' 1920-pixel working area and an 800-pixel form give Left = 560. An odd difference such as
    ''' 1119/2 = 559.5 is rounded to even when converted to Integer, giving 560.
    ''' </summary>
    Private Sub Form1_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize

        Me.Left = (Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2
        Me.Top = (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2

        If Windows.Forms.FormWindowState.Minimized = Me.WindowState Then

            ' The tray icon is made visible before the form is hidden, so the user still has a way
            ' to bring it back.
            NotifyIcon1.Visible = True

            Me.Hide()

        End If

    End Sub

    Private Sub NotifyIcon1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NotifyIcon1.Click

    End Sub

    ''' <summary>
    ''' The form is shown before its state is set to Normal, so a minimised and hidden form returns
    ''' visible. MouseDoubleClick also restores it, and both handlers run on a double click.
    ''' </summary>
    Private Sub NotifyIcon1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NotifyIcon1.DoubleClick


        Me.Show()
        Me.WindowState = FormWindowState.Normal

        ' GroupBox2 is moved one pixel up and then back, so its final position is unchanged.
        GroupBox2.Top = GroupBox2.Top - 1
        GroupBox2.Top = GroupBox2.Top + 1
    End Sub

    Private Sub NotifyIcon1_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseClick

        ' Only a left click shows the balloon. Pending messages are processed before and after a
        ' 300 ms pause on the UI thread, and then Label4's current text is read.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            System.Windows.Forms.Application.DoEvents()
            Thread.Sleep(300)
            System.Windows.Forms.Application.DoEvents()
            ' A missing or empty Label4 text shows no balloon, because ShowBalloonTip needs
            ' non-empty text.
            If (Label4.Text Is Nothing = False And Label4.Text = "" = False) Then
                NotifyIcon1.BalloonTipText = Label4.Text
                NotifyIcon1.ShowBalloonTip(100)
            End If

        End If

    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        Me.Show()
        Me.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' The tray icon is hidden before End. End stops the process at once, without running form
    ''' closing handlers, and an icon left visible could linger in the tray.
    ''' </summary>
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        NotifyIcon1.Visible = False
        End

    End Sub

    ''' <summary>
    ''' Restores the form from the tray menu. The GroupBox2 nudge and the Refresh happen before
    ''' Show, so the form is repainted as it reappears.
    ''' </summary>
    Private Sub RestoreToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreToolStripMenuItem.Click
        GroupBox2.Top = GroupBox2.Top - 1
        GroupBox2.Top = GroupBox2.Top + 1
        Me.Refresh()
        Me.Show()
        Me.WindowState = FormWindowState.Normal
    End Sub
    ''' <summary>
    ''' Called before a fresh fill of contactRows. It resets every column, including 34 to 42, which
    ''' the fetch loops set only when matching data exists.
    ''' </summary>
    Public Sub ClearContactRows()

        ' Assumes at least 10000 rows and 43 columns, and resets them all.
        For i As Integer = 0 To 9999
            For k As Integer = 0 To 42
                contactRows(i, k) = ""
            Next

        Next


    End Sub

    ''' <summary>
    ''' Resets all per-row Gmail and Outlook name tables, the e-mail and company arrays, and the
    ''' stored Contact objects for indexes 0 to 9999. Row 0 is included, even though the fetch loops
    ''' start at 1.
    ''' </summary>
    Public Sub ClearIndexes()

        For i As Integer = 0 To 9999

            For k As Integer = 0 To 42
                gmailIndexRows(i, k) = ""
            Next
            gmailFullNames(i) = ""
            gmailGivenNames(i) = ""
            gmailAdditionalNames(i) = ""
            gmailFamilyNames(i) = ""
            nme1c(i) = ""
            gmailFirstEmails(i) = ""
            gmailSecondEmails(i) = ""
            gmailThirdEmails(i) = ""
            gmailCompanies(i) = ""

            outlookFirstNames(i) = ""
            outlookMiddleNames(i) = ""
            outlookLastNames(i) = ""
            ' Setting these to Nothing drops the Contact objects kept from the previous fetch.
            gmailContacts(i) = Nothing
            ecn3(i) = Nothing
            ' outlookEntryIds is kept when currentProfile is 2 and savedFolderIndex still equals the
            ' ComboBox1 selection. Otherwise it is cleared with the rest.
            If Not (currentProfile = 2 And savedFolderIndex = ComboBox1.SelectedIndex) Then
                outlookEntryIds(i) = Nothing
            End If

        Next


    End Sub

    ''' <summary>
    ''' Empties row i of a contact table and of the e-mail and company lookups, so that a row which
    ''' a contact failing partway left half written is reused empty.
    ''' </summary>
    Sub ClearRow(ByVal table(,) As String, ByVal i As Integer)
        For k As Integer = 0 To 42
            table(i, k) = ""
        Next
        ' Name arrays and gmailContacts are not cleared here. The fetch loops assign them for row
        ' i straight after this call.
        gmailFirstEmails(i) = ""
        gmailSecondEmails(i) = ""
        gmailThirdEmails(i) = ""
        gmailCompanies(i) = ""
    End Sub


 End Class
