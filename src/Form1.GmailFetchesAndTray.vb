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

    Dim nme1c(9999) As String
    Dim ecn3(9999) As Contact

    Public Sub GetAllGmailContactsGrp()


        Try

            Rs = Nothing
            cr = Nothing


            f = Nothing
            ' Each call builds fresh settings and a fresh request from the current O2PAram.
            Rs = New RequestSettings("Gmail Sync", O2PAram)
            cr = New ContactsRequest(Rs)
            SetProxy()

            ' With AutoPaging on, enumerating f.Entries fetches further pages of 100 as needed, so
            ' the loop covers all TotalResults contacts rather than just the first page.
            Rs.PageSize = 100
            Rs.AutoPaging = True


            Dim query As New ContactsQuery(ContactsQuery.CreateContactsUri("default"))


            Try
                ' When the first ComboBox4 entry (index 0) is selected, the lookup at -1 throws
                ' and is swallowed, so the query runs with no group filter and returns every
                ' contact. Entry j of grptid therefore matches ComboBox4 item j+1.
                query.Group = grptid(ComboBox4.SelectedIndex - 1)

            Catch ex1 As IndexOutOfRangeException

            End Try

            f = cr.Get(Of Contact)(query)

            ' ary and the progress text use the server's TotalResults, not the count of rows
            ' actually filled.
            ary = f.TotalResults
            Dim i As Integer = 1
            cnt = 0
            delcnt = 0
            Dim entry As Contact
            For Each entry In f.Entries
                Try
                    ClearRow(ouconta, i)

                    ' Rows start at 1, so row 0 of every table is never written by a fetch.
                    ouconta(i, 0) = entry.Name.FullName

                    Label4.Text = "Fetching Gmail Contact " & i.ToString & "/" & f.TotalResults.ToString

                    Refresh2()
                    nme(i) = entry.Name.FullName
                    nme1(i) = entry.Name.GivenName
                    nme1a(i) = entry.Name.AdditionalName
                    nme1b(i) = entry.Name.FamilyName


                    ' ecn2 keeps the Contact object for the same row index as the string tables.
                    ecn2(i) = entry

                    If entry.Emails.Count > 0 Then
                        ouconta(i, 1) = entry.Emails(0).Address
                        nme2(i) = entry.Emails(0).Address
                    End If

                    If entry.Emails.Count > 1 Then
                        ouconta(i, 2) = entry.Emails(1).Address

                        nme3(i) = entry.Emails(1).Address
                    End If

                    If entry.Emails.Count > 2 Then
                        ouconta(i, 3) = entry.Emails(2).Address

                        nme4(i) = entry.Emails(2).Address
                    End If


                    ' Only the first home address is kept (columns 4-10). Later home addresses are
                    ' ignored.
                    For Each item In entry.PostalAddresses
                        If item.Rel = ContactsRelationships.IsHome Then
                            ouconta(i, 4) = item.Housename
                            ouconta(i, 5) = item.Street
                            ouconta(i, 6) = item.City
                            ouconta(i, 7) = item.Postcode
                            ouconta(i, 8) = item.Pobox
                            ouconta(i, 9) = item.Region
                            ouconta(i, 10) = item.Country
                            Exit For
                        End If
                    Next
                    ' Only the first work address is kept (columns 11-17).
                    For Each item In entry.PostalAddresses
                        If item.Rel = ContactsRelationships.IsWork Then
                            ouconta(i, 11) = item.Housename
                            ouconta(i, 12) = item.Street
                            ouconta(i, 13) = item.City
                            ouconta(i, 14) = item.Postcode
                            ouconta(i, 15) = item.Pobox
                            ouconta(i, 16) = item.Region
                            ouconta(i, 17) = item.Country
                            Exit For
                        End If
                    Next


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
                        ' For each rel only the first number is kept. Home and work keep the first
                        ' two each, and later ones are ignored. Columns: 18 mobile, 19/20 home,
                        ' 21/22 work, 23 work fax, 24 home fax, 40 company main, 42 car.
                        If (bmobile = False And No.Rel = "http://schemas.google.com/g/2005#mobile") Then
                            ouconta(i, 18) = No.Value
                            bmobile = True
                        End If

                        If (bworg = False And No.Rel = "http://schemas.google.com/g/2005#company_main") Then
                            ouconta(i, 40) = No.Value
                            bworg = True

                        End If


                        If (bcar = False And No.Rel = "http://schemas.google.com/g/2005#car") Then
                            ouconta(i, 42) = No.Value
                            bcar = True

                        End If

                        If (bh1 = False And No.Rel = "http://schemas.google.com/g/2005#home") Then
                            ouconta(i, 19) = No.Value
                            bh1 = True
                        ElseIf (bh2 = False And No.Rel = "http://schemas.google.com/g/2005#home") Then

                            ouconta(i, 20) = No.Value
                            bh2 = True
                        End If

                        If (bw1 = False And No.Rel = "http://schemas.google.com/g/2005#work") Then
                            ouconta(i, 21) = No.Value
                            bw1 = True
                        ElseIf (bw2 = False And No.Rel = "http://schemas.google.com/g/2005#work") Then

                            ouconta(i, 22) = No.Value
                            bw2 = True
                        End If

                        If (bwf = False And No.Rel = "http://schemas.google.com/g/2005#work_fax") Then
                            ouconta(i, 23) = No.Value
                            bwf = True
                        End If

                        If (bhf = False And No.Rel = "http://schemas.google.com/g/2005#home_fax") Then
                            ouconta(i, 24) = No.Value
                            bhf = True
                        End If

                    Next

                    If entry.ContactEntry.Websites.Count > 0 Then
                        For k As Integer = 0 To entry.ContactEntry.Websites.Count - 1

                            ' No exit from the loop, so if several websites are tagged home-page,
                            ' the last one wins (column 25). Column 37 likewise takes the last
                            ' profile link.
                            If entry.ContactEntry.Websites(k).Rel = "home-page" Then
                                ouconta(i, 25) = entry.ContactEntry.Websites(k).Href


                            End If
                            If entry.ContactEntry.Websites(k).Rel = "profile" Then
                                ouconta(i, 37) = entry.ContactEntry.Websites(k).Href


                            End If
                        Next
                    End If

                    ' The birthday is copied only when it is non-empty. VB treats Nothing as equal
                    ' to "" in this comparison.
                    If (entry.ContactEntry.Birthday = "" = False And entry.ContactEntry.Birthday Is Nothing = False) Then
                        ouconta(i, 38) = entry.ContactEntry.Birthday

                    End If

                    If entry.ContactEntry.Events.Count > 0 Then
                        For k As Integer = 0 To entry.ContactEntry.Events.Count - 1


                            ' The last anniversary event wins. It is stored as yyyy-MM-dd text,
                            ' e.g. 2010-06-15.
                            If entry.ContactEntry.Events(k).Relation = "anniversary" Then
                                ouconta(i, 39) = entry.ContactEntry.Events(k).When.StartTime.ToString("yyyy-MM-dd")


                            End If

                        Next
                    End If

                    If (entry.ContactEntry.Relations.Count > 0) Then
                        For k As Integer = 0 To entry.ContactEntry.Relations.Count - 1

                            ' The last spouse relation wins (column 41).
                            If entry.ContactEntry.Relations(k).Rel = "spouse" Then
                                ouconta(i, 41) = entry.ContactEntry.Relations(k).Value


                            End If

                        Next
                    End If

                    ' Columns 26-30 hold the name parts: prefix, given, additional, family,
                    ' suffix.
                    ouconta(i, 26) = entry.Name.NamePrefix
                    ouconta(i, 27) = entry.Name.GivenName
                    ouconta(i, 28) = entry.Name.AdditionalName
                    ouconta(i, 29) = entry.Name.FamilyName
                    ouconta(i, 30) = entry.Name.NameSuffix

                    ' Only the first organisation is used: 31 title, 32 company name. The name is
                    ' also copied to nme5.
                    If entry.ContactEntry.Organizations.Count > 0 Then
                        ouconta(i, 31) = entry.Organizations(0).Title
                        ouconta(i, 32) = entry.Organizations(0).Name

                        nme5(i) = entry.Organizations(0).Name
                    End If


                    ' Column 33 holds the contact's notes text.
                    ouconta(i, 33) = entry.Content
                    For qw As Integer = 0 To entry.GroupMembership.Count - 1
                        If qw <> 0 Then
                            ' Each membership href is rewritten to the https "/full" form before
                            ' lookup. The names are comma-joined with no leading comma, e.g.
                            ' "Friends,Family".
                            ouconta(i, 34) += "," & FindGrp(entry.GroupMembership(qw).HRef.Replace("/base", "/full").Replace("http:", "https:"))
                        Else
                            ouconta(i, 34) = FindGrp(entry.GroupMembership(qw).HRef.Replace("/base", "/full").Replace("http:", "https:"))

                        End If

                    Next


                    ' cnt ends as the last filled row. A contact that throws never reaches the
                    ' increment, so the next contact is written into the same row and the rows
                    ' stay contiguous from 1.
                    cnt = i
                    i = i + 1

                Catch ex2 As IndexOutOfRangeException

                    WriteErrorLog("Fetch contact frm gmail GRp excepTion" & ex2.Message)


                Catch ext2 As NullReferenceException
                    WriteErrorLog("Fetch contact frm gmail GRp excepTion" & ext2.Message)
                Catch sysex2 As SystemException
                    WriteErrorLog("Fetch contact frm gmail grp exception" & sysex2.Message)
                End Try

            Next




        Catch exx1 As IndexOutOfRangeException
            gcf = True

        Catch exs2 As SystemException
            gcf = True

        Catch er As GDataRequestException
            gcf = True

        End Try
    End Sub

    Public Sub GetAllGmailContacts1()




        Try

            Rs = Nothing
            cr = Nothing


            f = Nothing
            Rs = New RequestSettings("Gmail Sync", O2PAram)
            cr = New ContactsRequest(Rs)
            SetProxy()

            Rs.PageSize = 100
            Rs.AutoPaging = True

            f = cr.GetContacts()

            ary = f.TotalResults
            Dim i As Integer = 1
            cnt = 0
            delcnt = 0
            Dim entry As Contact

            For Each entry In f.Entries
                Try
                    ClearRow(ouconta1, i)

                    ouconta1(i, 0) = entry.Name.FullName

                    Label4.Text = "Fetching Gmail Contact " & i.ToString & "/" & f.TotalResults.ToString

                    Refresh2()
                    nme(i) = entry.Name.FullName
                    nme1(i) = entry.Name.GivenName
                    nme1a(i) = entry.Name.AdditionalName
                    nme1b(i) = entry.Name.FamilyName

                    ecn2(i) = entry

                    If entry.Emails.Count > 0 Then
                        ouconta1(i, 1) = entry.Emails(0).Address
                        nme2(i) = entry.Emails(0).Address
                    End If

                    If entry.Emails.Count > 1 Then
                        ouconta1(i, 2) = entry.Emails(1).Address

                        nme3(i) = entry.Emails(1).Address
                    End If

                    If entry.Emails.Count > 2 Then
                        ouconta1(i, 3) = entry.Emails(2).Address

                        nme4(i) = entry.Emails(2).Address
                    End If


                    For Each item In entry.PostalAddresses
                        If item.Rel = ContactsRelationships.IsHome Then
                            ouconta1(i, 4) = item.Housename
                            ouconta1(i, 5) = item.Street
                            ouconta1(i, 6) = item.City
                            ouconta1(i, 7) = item.Postcode
                            ouconta1(i, 8) = item.Pobox
                            ouconta1(i, 9) = item.Region
                            ouconta1(i, 10) = item.Country
                            Exit For
                        End If
                    Next
                    For Each item In entry.PostalAddresses
                        If item.Rel = ContactsRelationships.IsWork Then
                            ouconta1(i, 11) = item.Housename
                            ouconta1(i, 12) = item.Street
                            ouconta1(i, 13) = item.City
                            ouconta1(i, 14) = item.Postcode
                            ouconta1(i, 15) = item.Pobox
                            ouconta1(i, 16) = item.Region
                            ouconta1(i, 17) = item.Country
                            Exit For
                        End If
                    Next


                    Dim bh1, bh2, bw1, bw2, bwf, bhf, bmobile As Boolean
                    bh1 = False
                    bh2 = False
                    bw1 = False
                    bw2 = False
                    bwf = False
                    bhf = False
                    bmobile = False

                    For Each No As PhoneNumber In entry.Phonenumbers
                        ' Same column layout as the group fetch, but company main (40) and car
                        ' (42) are not read here.
                        If (bmobile = False And No.Rel = "http://schemas.google.com/g/2005#mobile") Then
                            ouconta1(i, 18) = No.Value
                            bmobile = True
                        End If


                        If (bh1 = False And No.Rel = "http://schemas.google.com/g/2005#home") Then
                            ouconta1(i, 19) = No.Value
                            bh1 = True
                        ElseIf (bh2 = False And No.Rel = "http://schemas.google.com/g/2005#home") Then

                            ouconta1(i, 20) = No.Value
                            bh2 = True
                        End If

                        If (bw1 = False And No.Rel = "http://schemas.google.com/g/2005#work") Then
                            ouconta1(i, 21) = No.Value
                            bw1 = True
                        ElseIf (bw2 = False And No.Rel = "http://schemas.google.com/g/2005#work") Then

                            ouconta1(i, 22) = No.Value
                            bw2 = True
                        End If

                        If (bwf = False And No.Rel = "http://schemas.google.com/g/2005#work_fax") Then
                            ouconta1(i, 23) = No.Value
                            bwf = True
                        End If

                        If (bhf = False And No.Rel = "http://schemas.google.com/g/2005#home_fax") Then
                            ouconta1(i, 24) = No.Value
                            bhf = True
                        End If

                    Next

                    If entry.ContactEntry.Websites.Count > 0 Then
                        For k As Integer = 0 To entry.ContactEntry.Websites.Count - 1

                            If entry.ContactEntry.Websites(k).Rel = "home-page" Then
                                ouconta1(i, 25) = entry.ContactEntry.Websites(k).Href


                            End If

                        Next
                    End If

                    ouconta1(i, 26) = entry.Name.NamePrefix
                    ouconta1(i, 27) = entry.Name.GivenName
                    ouconta1(i, 28) = entry.Name.AdditionalName
                    ouconta1(i, 29) = entry.Name.FamilyName
                    ouconta1(i, 30) = entry.Name.NameSuffix

                    If entry.ContactEntry.Organizations.Count > 0 Then
                        ouconta1(i, 31) = entry.Organizations(0).Title
                        ouconta1(i, 32) = entry.Organizations(0).Name

                        nme5(i) = entry.Organizations(0).Name
                    End If


                    ouconta1(i, 33) = entry.Content
                    For qw As Integer = 0 To entry.GroupMembership.Count - 1
                        If qw <> 0 Then
                            ouconta1(i, 34) += "," & FindGrp(entry.GroupMembership(qw).HRef.Replace("/base", "/full").Replace("http:", "https:"))
                        Else
                            ouconta1(i, 34) = FindGrp(entry.GroupMembership(qw).HRef.Replace("/base", "/full").Replace("http:", "https:"))

                        End If

                    Next


                    cnt = i
                    i = i + 1
                Catch ex2 As IndexOutOfRangeException

                    WriteErrorLog("Fetch contact frm gmaiL excepTion" & ex2.Message)


                Catch sysex2 As SystemException
                    WriteErrorLog("Fetch contact frm gMAail exception" & sysex2.Message)
                End Try

            Next


        Catch ex As CaptchaRequiredException
            ' Sign-in and connection failures set gcf so callers can tell that this fetch failed.
            MessageBox.Show("Check Gmail Username .. " & ex.Message)
            gcf = True

        Catch exx As InvalidCredentialsException
            MessageBox.Show("Check Username and Password. Save Settings. Try again.. " & exx.Message)
            gcf = True

        Catch ee As GDataRequestException
            Contact_Sync_Login.Dispose()
            MessageBox.Show("Check Firewall \ Network Settings.Cannot Connect to Server.. " & ee.Message)
            gcf = True

        End Try
    End Sub


    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Opens the label's text with the shell's default handler for it, e.g. the browser for a
        ' URL.
        System.Diagnostics.Process.Start(LinkLabel1.Text)
    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        System.Diagnostics.Process.Start(LinkLabel2.Text)
    End Sub

    Private Sub RichTextBox1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles RichTextBox1.LinkClicked
        ' Opens the clicked link text with the shell's default handler.
        System.Diagnostics.Process.Start(e.LinkText)

    End Sub
    Private Sub Form1_LocationChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.LocationChanged


    End Sub

    Private Sub Form1_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize

        ' Recentres on the primary screen's working area after every resize. The Double result is
        ' rounded into Left. Example: width 1920, form 800 gives Left 560.
        Me.Left = (Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2
        Me.Top = (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2

        If Windows.Forms.FormWindowState.Minimized = Me.WindowState Then

            ' When minimised, the tray icon is shown and the form hidden, so the window leaves the
            ' taskbar and is restored from the tray.
            NotifyIcon1.Visible = True

            Me.Hide()

        End If

    End Sub

    Private Sub NotifyIcon1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NotifyIcon1.Click

    End Sub

    Private Sub NotifyIcon1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NotifyIcon1.DoubleClick


        Me.Show()
        Me.WindowState = FormWindowState.Normal

        ' The net position is unchanged. The two moves only make the group box lay itself out
        ' again after the restore.
        GroupBox2.Top = GroupBox2.Top - 1
        GroupBox2.Top = GroupBox2.Top + 1
    End Sub

    Private Sub NotifyIcon1_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseClick

        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Blocks the UI thread for 300 ms between two message pumps. A balloon appears only
            ' when Label4 holds progress text.
            System.Windows.Forms.Application.DoEvents()
            Thread.Sleep(300)
            System.Windows.Forms.Application.DoEvents()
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

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        ' The icon is hidden before End, because End stops the process without disposing the form,
        ' and the icon would otherwise stay in the tray until hovered.
        NotifyIcon1.Visible = False
        End

    End Sub

    Private Sub RestoreToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreToolStripMenuItem.Click
        GroupBox2.Top = GroupBox2.Top - 1
        GroupBox2.Top = GroupBox2.Top + 1
        Me.Refresh()
        Me.Show()
        Me.WindowState = FormWindowState.Normal
    End Sub
    Public Sub ClearArray()

        ' Assumes at least 10000 rows and 43 columns, and resets them all.
        For i As Integer = 0 To 9999
            For k As Integer = 0 To 42
                ouconta(i, k) = ""
            Next

        Next


    End Sub

    Public Sub ClearArray1()

        For i As Integer = 0 To 9999

            For k As Integer = 0 To 42
                ouconta1(i, k) = ""
            Next
            nme(i) = ""
            nme1(i) = ""
            nme1a(i) = ""
            nme1b(i) = ""
            nme1c(i) = ""
            nme2(i) = ""
            nme3(i) = ""
            nme4(i) = ""
            nme5(i) = ""

            nme6a(i) = ""
            nme6b(i) = ""
            nme6c(i) = ""
            ecn2(i) = Nothing
            ecn3(i) = Nothing
            ' ecn7 is kept when runtes is 2 and sfr still equals the ComboBox1 selection.
            ' Otherwise it is cleared with the rest.
            If Not (runtes = 2 And sfr = ComboBox1.SelectedIndex) Then
                ecn7(i) = Nothing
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
        nme2(i) = ""
        nme3(i) = ""
        nme4(i) = ""
        nme5(i) = ""
    End Sub


 End Class
