' Pulls Google Contacts through the GData contacts API into fixed-size string tables on the form,
' with one row per contact from row 1 and one column per field: e-mails, home and work addresses,
' phone kinds, name parts, organization, notes and group names. GetAllGmailContacts fills
' contactRows for the whole account. GetAllGmailContactsToIndexGrp fills gmailIndexRows, the
' parallel per-field arrays and gmailContacts, and can limit the fetch to the group chosen in
' ComboBox4 through groupIds. Both build a RequestSettings from the shared oauthParameters, keep
' the request and feed in Rs, cr and f, and leave the last filled row number in cnt. A failing
' contact is logged and its row is reused, while a failing request sets gmailFetchFailed.
Imports System.Security.AccessControl
Imports Google.GData.Client
Imports Google.GData.Extensions
Imports Google.GData.Extensions.MediaRss
Imports Google.Contacts
Imports Google.GData.Contacts

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both fetch methods build their RequestSettings from these parameters, so the parameters must
    ''' already hold usable credentials before either method runs.
    ''' </summary>
    Dim oauthParameters As New OAuth2Parameters
    Dim Rs As RequestSettings
    ''' <summary>
    ''' Holds rows 0 to 9999 and columns 0 to 42. The group fetch writes rows from 1 and uses
    ''' columns 0 to 34 as contactRows does, plus 37 profile link, 38 birthday, 39 anniversary, 40
    ''' company main phone, 41 spouse and 42 car phone. An index past 9999 throws
    ''' IndexOutOfRangeException, which the per-contact handler logs, so further contacts are not
    ''' stored.
    ''' </summary>
    Dim gmailIndexRows(9999, 42) As String
    ''' <summary>
    ''' This is the server's reported total for the last group fetch. It is not the number of rows
    ''' actually stored.
    ''' </summary>
    Dim gmailTotalResults As Integer
    Dim gmailFullNames(9999) As String
    ''' <summary>
    ''' Neither fetch method sets this flag back to False, so once it is True it stays True until
    ''' other code clears it.
    ''' </summary>
    Dim gmailFetchFailed As Boolean
    Dim gmailCompanies(9999) As String
    ''' <summary>
    ''' Filled outside these methods. Entry k belongs to ComboBox4 item k+1.
    ''' </summary>
    Dim groupIds(9999) As String
    ''' <summary>
    ''' Only reset to zero here, at the start of each group fetch.
    ''' </summary>
    Dim delcnt As Integer

    ''' <summary>
    ''' Reads every contact into contactRows, one row per contact from row 1, and sets
    ''' gmailFetchFailed when login, captcha, network or null-reference errors stop the fetch.
    ''' </summary>
    Public Sub GetAllGmailContacts()
        Try
            ' A new RequestSettings and ContactsRequest are made on every call, so changes to
            ' oauthParameters between calls take effect on the next fetch.
            Rs = New RequestSettings("Gmail Sync", oauthParameters)
            cr = New ContactsRequest(Rs)
            SetProxy()
            ' With AutoPaging on, enumerating f.Entries keeps fetching pages of 100 until every
            ' result has been read, so the loop below may make more network calls.
            Rs.PageSize = 100
            Rs.AutoPaging = True
            f = cr.GetContacts()
            ' i is the next row to write. It advances only after a contact is fully stored.
            Dim i As Integer = 1
            ClearContactRows()
            cnt = 0
            For Each contactItem As Contact In f.Entries
                Try
                    ' Clearing first matters because a contact that throws midway leaves a partly
                    ' filled row at i. Since i does not advance, the next contact clears and
                    ' overwrites that same row.
                    ClearRow(contactRows, i)
                    contactRows(i, 0) = contactItem.Name.FullName
                    ' The count shown is the row being filled, not the feed position. Skipped
                    ' contacts make it lag behind the server total.
                    Label4.Text = "Fetching Gmail Contact " & i.ToString & "/" & f.TotalResults.ToString
                    RefreshProgress()
                    If contactItem.Emails.Count > 0 Then
                        contactRows(i, 1) = contactItem.Emails(0).Address
                    End If
                    If contactItem.Emails.Count > 1 Then
                        contactRows(i, 2) = contactItem.Emails(1).Address
                    End If
                    If contactItem.Emails.Count > 2 Then
                        contactRows(i, 3) = contactItem.Emails(2).Address
                    End If
                    ' Only the first address with the home relation is stored in columns 4 to 10.
                    ' Later home addresses are ignored because of Exit For.
                    For Each PostalAddress As StructuredPostalAddress In contactItem.PostalAddresses

                        If PostalAddress.Rel = "http://schemas.google.com/g/2005#home" Then
                            contactRows(i, 4) = PostalAddress.Housename
                            contactRows(i, 5) = PostalAddress.Street
                            contactRows(i, 6) = PostalAddress.City
                            contactRows(i, 7) = PostalAddress.Postcode
                            contactRows(i, 8) = PostalAddress.Pobox
                            contactRows(i, 9) = PostalAddress.Region
                            contactRows(i, 10) = PostalAddress.Country
                            Exit For
                        End If

                    Next
                    ' This is a separate pass, so the work address in columns 11 to 17 is found
                    ' wherever it sits in the list, independent of the home search.
                    For Each PostalAddress As StructuredPostalAddress In contactItem.PostalAddresses

                        If PostalAddress.Rel = "http://schemas.google.com/g/2005#work" Then
                            contactRows(i, 11) = PostalAddress.Housename
                            contactRows(i, 12) = PostalAddress.Street
                            contactRows(i, 13) = PostalAddress.City
                            contactRows(i, 14) = PostalAddress.Postcode
                            contactRows(i, 15) = PostalAddress.Pobox
                            contactRows(i, 16) = PostalAddress.Region
                            contactRows(i, 17) = PostalAddress.Country
                            Exit For
                        End If
                    Next
                    ' The flags make each phone kind take its first match only, and let home and
                    ' work each take two numbers. Example: home A, work B, home C gives A in
                    ' column 19, B in 21 and C in 20. A third home number would be dropped.
                    Dim pchome As Boolean = False
                    Dim pchome1 As Boolean = False
                    Dim pcwork As Boolean = False
                    Dim pcwork1 As Boolean = False
                    Dim pcfx As Boolean = False
                    Dim pchomefx As Boolean = False
                    Dim pcmobile As Boolean = False
                    For Each ph As PhoneNumber In contactItem.Phonenumbers

                        If pcmobile = False And ph.Rel = "http://schemas.google.com/g/2005#mobile" Then
                            contactRows(i, 18) = ph.Value
                            pcmobile = True
                        End If
                        ' The Else branch is what routes the second home number to column 20. The
                        ' first match sets pchome, so later home numbers fall through to the
                        ' pchome1 test.
                        If pchome = False And ph.Rel = "http://schemas.google.com/g/2005#home" Then
                            contactRows(i, 19) = ph.Value
                            pchome = True
                        Else
                            If pchome1 = False And ph.Rel = "http://schemas.google.com/g/2005#home" Then
                                contactRows(i, 20) = ph.Value
                                pchome1 = True
                            End If
                        End If
                        If pcwork = False And ph.Rel = "http://schemas.google.com/g/2005#work" Then
                            contactRows(i, 21) = ph.Value
                            pcwork = True
                        Else
                            If pcwork1 = False And ph.Rel = "http://schemas.google.com/g/2005#work" Then
                                contactRows(i, 22) = ph.Value
                                pcwork1 = True
                            End If
                        End If
                        If pcfx = False And ph.Rel = "http://schemas.google.com/g/2005#work_fax" Then
                            contactRows(i, 23) = ph.Value
                            pcfx = True
                        End If
                        If pchomefx = False And ph.Rel = "http://schemas.google.com/g/2005#home_fax" Then
                            contactRows(i, 24) = ph.Value
                            pchomefx = True
                        End If
                    Next
                    ' The loop has no exit, so if several home-page entries exist the last one
                    ' wins column 25.
                    If contactItem.ContactEntry.Websites.Count > 0 Then
                        For j As Integer = 0 To contactItem.ContactEntry.Websites.Count - 1
                            If contactItem.ContactEntry.Websites(j).Rel = "home-page" Then
                                contactRows(i, 25) = contactItem.ContactEntry.Websites(j).Href
                            End If
                        Next
                    End If

                    contactRows(i, 26) = contactItem.Name.NamePrefix
                    contactRows(i, 27) = contactItem.Name.GivenName
                    contactRows(i, 28) = contactItem.Name.AdditionalName
                    contactRows(i, 29) = contactItem.Name.FamilyName
                    contactRows(i, 30) = contactItem.Name.NameSuffix

                    ' Only the first organization's title and name are kept, in columns 31 and 32.
                    If contactItem.ContactEntry.Organizations.Count > 0 Then
                        contactRows(i, 31) = contactItem.Organizations(0).Title
                        contactRows(i, 32) = contactItem.Organizations(0).Name
                    End If
                    contactRows(i, 33) = contactItem.Content

                    For j As Integer = 0 To contactItem.GroupMembership.Count - 1
                        If j <> 0 Then
                            contactRows(i, 34) = contactRows(i, 34) & "," & FindGrp(contactItem.GroupMembership(j).HRef.Replace("/base", "/full").Replace("http:", "https:"))
                        Else
                            contactRows(i, 34) = FindGrp(contactItem.GroupMembership(j).HRef.Replace("/base", "/full").Replace("http:", "https:"))
                        End If
                    Next
                    ' cnt always names the last successfully stored row, so rows 1 to cnt are the
                    ' fetched contacts.
                    cnt = i
                    i = i + 1
                Catch ex As IndexOutOfRangeException
                    WriteErrorLog("Fetch contact frm gmaiL1 excepTion" & ex.Message)
                Catch ex As SystemException
                    WriteErrorLog("Fetch contact frm gMAail1 exception" & ex.Message)
                End Try

            Next

        Catch Nfx As NullReferenceException
            gmailFetchFailed = True
        Catch CaR As CaptchaRequiredException
            MessageBox.Show("Check Gmail Username .. " & CaR.Message)
            gmailFetchFailed = True
        Catch ex As Google.GData.Client.InvalidCredentialsException
            MessageBox.Show("Check Username and Password. Save Settings. Try again " & ex.Message)
            gmailFetchFailed = True
        Catch Grex As GDataRequestException
            ' Disposes the default instance of the login form before the network error message is
            ' shown.
            My.Forms.Contact_Sync_Login.Dispose()
            MessageBox.Show("Check Firewall \\ Network Settings.Cannot Connect to Server.. " & Grex.Message)
            gmailFetchFailed = True
        End Try
    End Sub
    ''' <summary>
    ''' Like GetAllGmailContacts, but it fills gmailIndexRows and the parallel name arrays
    ''' and gmailContacts for the group picked in ComboBox4. It also reads profile, birthday,
    ''' anniversary, company, spouse and car fields.
    ''' </summary>
    Public Sub GetAllGmailContactsToIndexGrp()
        Try
            ' Clearing the shared objects first means a failure before reassignment leaves them as
            ' Nothing, not as the previous fetch's objects.
            Rs = Nothing
            cr = Nothing
            f = Nothing
            Rs = New RequestSettings("Gmail Sync", oauthParameters)
            cr = New ContactsRequest(Rs)
            SetProxy()
            Rs.PageSize = 100
            Rs.AutoPaging = True
            ' The query targets the signed-in account's own contacts. The group filter set below
            ' narrows it to one group's members.
            Dim query As New ContactsQuery(ContactsQuery.CreateContactsUri("default"))
            Try
                ' The combo index is one ahead of groupIds. If the shifted index falls outside
                ' groupIds, for example -1 when the first item is picked, the exception is ignored,
                ' no group filter is set and every contact is fetched.
                query.Group = groupIds(ComboBox4.SelectedIndex - 1)
            Catch ex As IndexOutOfRangeException
            End Try
            ' Unlike GetAllGmailContacts, this call goes through a query object, so only entries
            ' that match the optional group filter come back.
            f = cr.Get(Of Contact)(query)
            ' gmailTotalResults holds the server's total count, which can be larger than cnt when
            ' contacts are skipped.
            gmailTotalResults = f.TotalResults
            Dim i As Integer = 1
            cnt = 0
            ' Both counters restart for every fetch, so rows left past cnt by an earlier, larger
            ' fetch stay in the arrays but fall outside 1 to cnt.
            delcnt = 0
            ' Rows start at 1, and row i of gmailIndexRows, gmailFullNames to gmailCompanies and
            ' gmailContacts all describe the same contact.
            For Each contactItem As Contact In f.Entries
                Try
                    ClearRow(gmailIndexRows, i)
                    gmailIndexRows(i, 0) = contactItem.Name.FullName
                    Label4.Text = "Fetching Gmail Contact " & i.ToString & "/" & f.TotalResults.ToString
                    RefreshProgress()
                    ' gmailFullNames, gmailGivenNames, gmailAdditionalNames, gmailFamilyNames,
                    ' gmailFirstEmails to gmailThirdEmails and gmailCompanies copy the full, given,
                    ' additional and family names, up to three e-mails and the first organization
                    ' name.
                    gmailFullNames(i) = contactItem.Name.FullName
                    gmailGivenNames(i) = contactItem.Name.GivenName
                    gmailAdditionalNames(i) = contactItem.Name.AdditionalName
                    gmailFamilyNames(i) = contactItem.Name.FamilyName
                    ' The Contact object itself is kept at the same index as its row, so later
                    ' code can work on the live entry and not just its copied strings.
                    gmailContacts(i) = contactItem
                    If contactItem.Emails.Count > 0 Then
                        gmailIndexRows(i, 1) = contactItem.Emails(0).Address
                        gmailFirstEmails(i) = contactItem.Emails(0).Address

                    End If
                    If contactItem.Emails.Count > 1 Then
                        gmailIndexRows(i, 2) = contactItem.Emails(1).Address
                        gmailSecondEmails(i) = contactItem.Emails(1).Address
                    End If
                    If contactItem.Emails.Count > 2 Then
                        gmailIndexRows(i, 3) = contactItem.Emails(2).Address
                        gmailThirdEmails(i) = contactItem.Emails(2).Address
                    End If
                    For Each PostalAddress As StructuredPostalAddress In contactItem.PostalAddresses

                        If PostalAddress.Rel = "http://schemas.google.com/g/2005#home" Then
                            gmailIndexRows(i, 4) = PostalAddress.Housename
                            gmailIndexRows(i, 5) = PostalAddress.Street
                            gmailIndexRows(i, 6) = PostalAddress.City
                            gmailIndexRows(i, 7) = PostalAddress.Postcode
                            gmailIndexRows(i, 8) = PostalAddress.Pobox
                            gmailIndexRows(i, 9) = PostalAddress.Region
                            gmailIndexRows(i, 10) = PostalAddress.Country
                            Exit For
                        End If

                    Next
                    For Each PostalAddress As StructuredPostalAddress In contactItem.PostalAddresses

                        If PostalAddress.Rel = "http://schemas.google.com/g/2005#work" Then
                            gmailIndexRows(i, 11) = PostalAddress.Housename
                            gmailIndexRows(i, 12) = PostalAddress.Street
                            gmailIndexRows(i, 13) = PostalAddress.City
                            gmailIndexRows(i, 14) = PostalAddress.Postcode
                            gmailIndexRows(i, 15) = PostalAddress.Pobox
                            gmailIndexRows(i, 16) = PostalAddress.Region
                            gmailIndexRows(i, 17) = PostalAddress.Country
                            Exit For
                        End If
                    Next

                    ' Same first-match and two-slot scheme as in GetAllGmailContacts, with extra
                    ' single-slot flags for the company main number in column 40 and the car
                    ' number in column 42.
                    Dim pchome As Boolean = False
                    Dim pchome1 As Boolean = False
                    Dim pcwork As Boolean = False
                    Dim pcwork1 As Boolean = False
                    Dim pcfx As Boolean = False
                    Dim pchomefx As Boolean = False
                    Dim pcmobile As Boolean = False
                    Dim pccompany As Boolean = False
                    Dim pcother As Boolean = False
                    For Each ph As PhoneNumber In contactItem.Phonenumbers

                        If pcmobile = False And ph.Rel = "http://schemas.google.com/g/2005#mobile" Then
                            gmailIndexRows(i, 18) = ph.Value
                            pcmobile = True
                        End If
                        If pccompany = False And ph.Rel = "http://schemas.google.com/g/2005#company_main" Then
                            gmailIndexRows(i, 40) = ph.Value
                            pccompany = True
                        End If
                        If pcother = False And ph.Rel = "http://schemas.google.com/g/2005#car" Then
                            gmailIndexRows(i, 42) = ph.Value
                            pcother = True
                        End If
                        If pchome = False And ph.Rel = "http://schemas.google.com/g/2005#home" Then
                            gmailIndexRows(i, 19) = ph.Value
                            pchome = True
                        Else
                            If pchome1 = False And ph.Rel = "http://schemas.google.com/g/2005#home" Then
                                gmailIndexRows(i, 20) = ph.Value
                                pchome1 = True
                            End If
                        End If
                        If pcwork = False And ph.Rel = "http://schemas.google.com/g/2005#work" Then
                            gmailIndexRows(i, 21) = ph.Value
                            pcwork = True
                        Else
                            If pcwork1 = False And ph.Rel = "http://schemas.google.com/g/2005#work" Then
                                gmailIndexRows(i, 22) = ph.Value
                                pcwork1 = True
                            End If
                        End If
                        If pcfx = False And ph.Rel = "http://schemas.google.com/g/2005#work_fax" Then
                            gmailIndexRows(i, 23) = ph.Value
                            pcfx = True
                        End If
                        If pchomefx = False And ph.Rel = "http://schemas.google.com/g/2005#home_fax" Then
                            gmailIndexRows(i, 24) = ph.Value
                            pchomefx = True
                        End If
                    Next
                    ' The home page goes to column 25 and the profile link to column 37. In each
                    ' case the last matching website entry wins.
                    If contactItem.ContactEntry.Websites.Count > 0 Then
                        For j As Integer = 0 To contactItem.ContactEntry.Websites.Count - 1
                            If contactItem.ContactEntry.Websites(j).Rel = "home-page" Then
                                gmailIndexRows(i, 25) = contactItem.ContactEntry.Websites(j).Href
                            End If
                            If contactItem.ContactEntry.Websites(j).Rel = "profile" Then
                                gmailIndexRows(i, 37) = contactItem.ContactEntry.Websites(j).Href
                            End If
                        Next
                    End If
                    ' The birthday is stored as the raw string from the entry, with no date
                    ' reformatting.
                    If contactItem.ContactEntry.Birthday <> "" And contactItem.ContactEntry.Birthday IsNot Nothing Then
                        gmailIndexRows(i, 38) = contactItem.ContactEntry.Birthday
                    End If
                    ' The anniversary start time is formatted as yyyy-MM-dd, so a date of 3 June
                    ' 2010 is stored as 2010-06-03. The last anniversary event wins.
                    If contactItem.ContactEntry.Events.Count > 0 Then
                        For j As Integer = 0 To contactItem.ContactEntry.Events.Count - 1
                            If contactItem.ContactEntry.Events(j).Relation = "anniversary" Then
                                gmailIndexRows(i, 39) = contactItem.ContactEntry.Events(j).When.StartTime.ToString("yyyy-MM-dd")

                            End If
                        Next
                    End If
                    ' The last relation marked spouse wins column 41.
                    If contactItem.ContactEntry.Relations.Count > 0 Then
                        For j As Integer = 0 To contactItem.ContactEntry.Relations.Count - 1
                            If contactItem.ContactEntry.Relations(j).Rel = "spouse" Then
                                gmailIndexRows(i, 41) = contactItem.ContactEntry.Relations(j).Value

                            End If
                        Next
                    End If
                    gmailIndexRows(i, 26) = contactItem.Name.NamePrefix
                    gmailIndexRows(i, 27) = contactItem.Name.GivenName
                    gmailIndexRows(i, 28) = contactItem.Name.AdditionalName
                    gmailIndexRows(i, 29) = contactItem.Name.FamilyName
                    gmailIndexRows(i, 30) = contactItem.Name.NameSuffix

                    If contactItem.ContactEntry.Organizations.Count > 0 Then
                        gmailIndexRows(i, 31) = contactItem.Organizations(0).Title
                        gmailIndexRows(i, 32) = contactItem.Organizations(0).Name
                        ' gmailCompanies is set only when an organization exists. Otherwise the
                        ' slot keeps whatever an earlier fetch left there.
                        gmailCompanies(i) = contactItem.Organizations(0).Name
                    End If
                    gmailIndexRows(i, 33) = contactItem.Content

                    For j As Integer = 0 To contactItem.GroupMembership.Count - 1
                        If j <> 0 Then
                            gmailIndexRows(i, 34) = gmailIndexRows(i, 34) & "," & FindGrp(contactItem.GroupMembership(j).HRef.Replace("/base", "/full").Replace("http:", "https:"))
                        Else
                            gmailIndexRows(i, 34) = FindGrp(contactItem.GroupMembership(j).HRef.Replace("/base", "/full").Replace("http:", "https:"))
                        End If
                    Next
                    ' Same rule as GetAllGmailContacts: rows 1 to cnt are the stored contacts, and
                    ' a failed contact's row is overwritten by the next one.
                    cnt = i
                    i += 1
                Catch ex As IndexOutOfRangeException
                    WriteErrorLog("Fetch contact frm gmail GRp1 excepTion" & ex.Message)
                Catch ex As SystemException
                    WriteErrorLog("Fetch contact frm gmail grp1 exception" & ex.Message)
                End Try

            Next

        Catch Grex As GDataRequestException
            gmailFetchFailed = True
        End Try
    End Sub

End Class
